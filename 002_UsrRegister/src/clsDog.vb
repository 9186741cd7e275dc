Option Explicit On
Imports System.Data.SqlClient
Imports System
Imports System.Runtime.InteropServices

''' <summary>
''' Reads and writes a string in a USB or parallel-port dongle through native DogRead and DogWrite
''' exports, picking Win64dll in a 64-bit process and Win32dll otherwise. Data passes through
''' Enrypt_Dongle_String on the way in (type 1) and out (type 2), so what is stored is the shifted
''' form. Read and write both use the region at address 0, up to 100 bytes, and return either their
''' result or the numeric driver code as text, which Dongle_Error turns into a message.
''' </summary>
Public Class clsDog
    Public DogBytes As Integer = 0
    Public DogAddr As Integer = 1
    Public DogSN As Integer = 0

    ' Call DLL Funtions for read from Dongle
    Declare Function DogRead_Str Lib "Win32dll" Alias "DogRead" (ByVal DogBytes As Integer, ByVal DogAddr As Integer, ByVal DogData As String) As Integer
    ''' <summary>
    ''' These declarations bind one native export, DogRead, under several names, each passing the
    ''' data argument as a different type; a ByVal String is handed over as a buffer the library
    ''' fills.
    ''' </summary>
    Declare Function DogRead_Long Lib "Win32dll" Alias "DogRead" (ByVal DogBytes As Integer, ByVal DogAddr As Integer, ByRef DogData As Integer) As Integer
    Declare Function DogRead_Double Lib "Win32dll" Alias "DogRead" (ByVal DogBytes As Integer, ByVal DogAddr As Integer, ByRef DogData As Double) As Integer

    ' Call DLL Funtions for write into Dongle
    Declare Function DogWrite_Str Lib "Win32dll" Alias "DogWrite" (ByVal DogBytes As Integer, ByVal DogAddr As Integer, ByVal DogData As String) As Integer
    Declare Function DogWrite_Long Lib "Win32dll" Alias "DogWrite" (ByVal DogBytes As Integer, ByVal DogAddr As Integer, ByRef DogData As Integer) As Integer
    Declare Function DogWrite_Double Lib "Win32dll" Alias "DogWrite" (ByVal DogBytes As Integer, ByVal DogAddr As Integer, ByRef DogData As Double) As Integer

    ''' <summary>
    ''' Same signature as DogRead_Long, so it reads an Integer from the given address.
    ''' </summary>
    Declare Function DogRead_SN Lib "Win32dll" Alias "DogRead" (ByVal DogBytes As Integer, ByVal DogAddr As Integer, ByRef DogData As Integer) As Integer

    ''' <summary>
    ''' Only the string read and write have 64-bit bindings.
    ''' </summary>
    Declare Function DogRead_Str_64 Lib "Win64dll" Alias "DogRead" (ByVal DogBytes As Integer, ByVal DogAddr As Integer, ByVal DogData As String) As Integer
    Declare Function DogWrite_Str_64 Lib "Win64dll" Alias "DogWrite" (ByVal DogBytes As Integer, ByVal DogAddr As Integer, ByVal DogData As String) As Integer

    Public Shared Function Read_Dongle_String() As String
        Dim retcode As Short
        Dim DogData As String
        Dim sData As String = ""
        Try
            ' The buffer must be as long as the 100 bytes requested.
            DogData = Space(100)
            If IntPtr.Size = 8 Then
                retcode = DogRead_Str_64(100, 0, DogData)
            Else
                ' call DLL function. return value is save in retcode
                retcode = DogRead_Str(100, 0, DogData)
            End If
            ' The padding spaces written by Write_Dongle_String are trimmed before shifting, so
            ' they are not turned into other characters; any nonzero code is returned as its
            ' number in text, for Dongle_Error.
            If retcode = 0 Then sData = Enrypt_Dongle_String(2, DogData)
            If retcode <> 0 Then sData = retcode
        Catch ex As Exception
        End Try

        Read_Dongle_String = sData
    End Function

    Public Shared Function Write_Dongle_String(ByVal DogDataStr As String) As String
        Dim retcode As Integer
        Dim DogData As String
        Dim sData As String = "OK"

        Try
            DogData = Enrypt_Dongle_String(1, DogDataStr)
            If IntPtr.Size = 8 Then
                ' Blanking all 100 bytes first leaves no trailing characters from a longer earlier
                ' value; the encoded text is then written at address 0 with its own length, and
                ' only this second call's code decides the result.
                retcode = DogWrite_Str_64(100, 0, Space(100))
                retcode = DogWrite_Str_64(Len(DogData), 0, DogData)
            Else
                retcode = DogWrite_Str(100, 0, Space(100))
                retcode = DogWrite_Str(Len(DogData), 0, DogData)
            End If

            If retcode = 0 Then sData = "OK"
            If retcode <> 0 Then sData = retcode
        Catch ex As Exception
        End Try

        Write_Dongle_String = sData
    End Function

    ''' <summary>
    ''' Type 1 raises each character code by one and type 2 lowers it by one, after trimming
    ''' surrounding spaces; any other iType yields an empty string. Example: "AB" is stored as "BC"
    ''' and read back as "AB". Leading or trailing spaces in the original value do not survive the
    ''' round trip.
    ''' </summary>
    Public Shared Function Enrypt_Dongle_String(ByVal iType As Short, ByVal sData As String) As String
        Dim sEncryData As String = ""
        Dim ch As Char

        Dim i As Integer, j As Integer
        If iType = 1 Then
            Dim sTmp As String = Trim(sData)
            For i = 0 To sTmp.Length - 1
                ch = sTmp(i)
                sEncryData = sEncryData & "" & Chr(Asc(ch) + 1)
            Next
        ElseIf iType = 2 Then
            Dim sTmp As String = Trim(sData)
            For j = 0 To sTmp.Length - 1
                ch = sTmp(j)
                sEncryData = sEncryData & "" & Chr(Asc(ch) - 1)
            Next
        End If

        Enrypt_Dongle_String = sEncryData

    End Function

    ''' <summary>
    ''' Maps the driver codes &amp;HBB9 through &amp;HBC9 to messages; any other code gives an empty
    ''' string.
    ''' </summary>
    Public Shared Function Dongle_Error(ByVal iError_Code As Short) As String
        Dim errstring As String = ""

        Select Case iError_Code
            Case &HBB9
                errstring = "Open driver service failed."
            Case &HBBA
                errstring = "Start driver service failed."
            Case &HBBB
                errstring = "Copy file failed."
            Case &HBBC
                errstring = "Operate registry failed."
            Case &HBBD
                errstring = "Unknown operating system."
            Case &HBBE
                errstring = "Stop driver failed."
            Case &HBBF
                errstring = "Uninstall driver failed, none of this type driver is installed."
            Case &HBC0
                errstring = "You are not administrator. Please Login with Administrator right."
            Case &HBC1
                errstring = "Invalid service."
            Case &HBC2
                errstring = "Error in mapping system library function."
            Case &HBC3
                errstring = "Error in loading system library."
            Case &HBC4
                errstring = "No USB dog device is found."
            Case &HBC5
                errstring = "Update USB dog driver failed."
            Case &HBC6
                errstring = "Remove file failed ."
            Case &HBC7
                errstring = "Another driver installing process is running."
            Case &HBC8
                errstring = "Another driver uninstalling process is running."
            Case &HBC9
                errstring = "There is no Parallel Port or Parallel Port is disabled."
        End Select

        Dongle_Error = errstring
    End Function

End Class
