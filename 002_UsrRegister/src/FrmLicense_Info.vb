' Shows the machine's license and hardware identity details and can export them to a text file. On
' load it fills the text boxes with the company name from clsComp, a serial key derived from the C
' drive volume serial, and a license key and activation date read from an INI entry and decrypted.
' The caller must set the public fields and clsComp before the form loads, because the load
' handler reads them. Button1 only picks the target path; btnBrowse writes the report to that
' path.
Option Explicit On

Imports System.IO

Public Class FrmLicense_Info

    ''' <summary>
    ''' Used only when the C drive volume serial comes back empty.
    ''' </summary>
    Public sHdNo As String = ""
    Public sWb_Key As String = ""
    Public sWb_Lie_Key As String = ""
    Public sWb_Lie_Date As String = ""
    Dim clsDLL As New Register
    Dim clsApp As New clsApplicationSetting
    ''' <summary>
    ''' Late-bound, so a missing pCompNm member fails only when it is read at load.
    ''' </summary>
    Public clsComp

    Private Sub FrmLicense_Info_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            clsDLL = Nothing
            clsApp = Nothing
            clsComp = Nothing
        Catch ex As Exception

        End Try

    End Sub

    Private Sub FrmSys_Info_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim sHDSerial As String = ""

            ' Has its own Try, so an unset clsComp leaves the company name blank without stopping
            ' the rest of the load.
            Try
                txtCompany_Name.Text = clsComp.pCompNm
            Catch ex As Exception

            End Try

            ' The serial key is built from this uppercased value, while the HDD box further down
            ' shows the value as returned.
            sHDSerial = UCase(clsDLL.GetVolumeSerialNumber("C"))

            If sHDSerial = "" Then
                sHDSerial = sHdNo
            End If
            txtSerial_Key.Text = clsDLL.get_Numeric_MAC_ID(sHDSerial)


            Dim sActDt As String = ""



            ' The section comes from sWb_Key and the entry from sWb_Lie_Key, with an empty default
            ' when the entry is absent.
            txtLicense_Key.Text = clsApp.INIRead("", sWb_Key, sWb_Lie_Key, "")
            txtLicense_Key.Text = clsDLL.Decrypt_License(txtLicense_Key.Text, "Key")

            sActDt = clsApp.INIRead("", sWb_Key, sWb_Lie_Date, "")
            txtDate.Text = clsDLL.Decrypt_License(sActDt, "Dt")

            ' Each hardware lookup has its own Try, so one failure blanks only its own box.
            Try
                txtHDD_No.Text = clsDLL.GetVolumeSerialNumber("C")
            Catch ex As Exception

            End Try

            Try
                txtMac_Add.Text = clsDLL.GetMACAddress
            Catch ex As Exception

            End Try

            Try
                txtCPU_Id.Text = clsDLL.Get_CPU_Info
            Catch ex As Exception

            End Try

            Try
                txtMotherbord_Id.Text = clsDLL.GetMotherBoardID
            Catch ex As Exception

            End Try

            ' Default export target until Button1 picks another file.
            txtPath.Text = "C:\License_Info.txt"
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnBrowse_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Try
            If txtPath.Text = "" Then
                MsgBox("Please Select File Name")
                Exit Sub
            End If
            Dim sPath As String = txtPath.Text

            Dim sText As String = ""
            Dim sSplitText As String = vbCrLf
            Dim oFileStream As FileStream = Nothing
            ' Creates the file only if it is missing; the StreamWriter opened with append set to
            ' False overwrites any existing content anyway.
            If Not File.Exists(sPath) Then
                oFileStream = File.Create(sPath)
                oFileStream.Flush()
                oFileStream.Close()
            End If
            oFileStream = Nothing

            Using writer As StreamWriter = New StreamWriter(sPath, False)

                sText = sText & "======================================= =======================================" & sSplitText
                sText = sText & "Date:- " & Format(Now.Date, "dd/MM/yyyy") & sSplitText
                sText = sText & "Company Name:- " & txtCompany_Name.Text & sSplitText

                ' A pDataBase_Type of 1 gives Access, and any other value, including 0, gives Ms
                ' SQL.
                sText = sText & "Database Type:- " & IIf(pDataBase_Type = 1, "Access", "Ms SQL") & sSplitText

                sText = sText & "HDD No :- " & txtHDD_No.Text & sSplitText
                sText = sText & "MAC Address :- " & txtMac_Add.Text & sSplitText
                sText = sText & "Motherbord ID :- " & txtMotherbord_Id.Text & sSplitText
                sText = sText & "CPU ID :- " & txtCPU_Id.Text & sSplitText
                sText = sText & "Serial Key :- " & txtSerial_Key.Text & sSplitText
                sText = sText & "License Key :- " & txtLicense_Key.Text & sSplitText
                sText = sText & "Active Date :- " & txtDate.Text & sSplitText
                sText = sText & "======================================= =======================================" & sSplitText
                ' The extra line break leaves a blank line after the closing separator.
                writer.Write(sText & vbCrLf)
                writer.Flush()
                writer.Close()

            End Using

            MsgBox("License File Export Sucessfully.")

        Catch ex As Exception
            MsgBox(ex.Message)

        End Try


    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim oBrowse As New SaveFileDialog
        oBrowse.Filter = "TEXT Files(*.txt)|*.txt"

        ' Cancelling the dialog keeps the current path.
        If oBrowse.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtPath.Text = oBrowse.FileName
        End If
    End Sub
End Class
