' Keeps application settings in an INI file under a fixed folder. The constructor creates the
' folder and an empty file if they are missing. The methods read, write and delete entries through
' the kernel32 private-profile functions. Every public method treats an empty INIPath as the
' default folder and file name. The shorter INIRead overloads pass Nothing for the key or section
' to the four-argument overload, which makes the only read call.
Imports System.IO

Public Class clsApplicationSetting
    ''' <summary>
    ''' Joined as Setting_Folder_Path &amp; "\" &amp; Setting_File_Path to form the default file
    ''' path that every method falls back to.
    ''' </summary>
    Public Setting_Folder_Path As String = "C:\Windows\system32\Application Setting"
    Public Setting_File_Path As String = "Application_Info.ini"

    '取得寫入系統設定檔(INI)的API
    Private Declare Unicode Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringW" (ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String,
               <MarshalAs(UnmanagedType.LPTStr)> ByVal lpString As String, ByVal lpFileName As String) As Integer

    '取得讀取系統設定檔(INI)的API
    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringW" (<MarshalAs(UnmanagedType.LPTStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String,
           ByVal lpDefault As String, ByVal lpReturnedString As String,
           ByVal nSize As Integer, ByVal lpFileName As String) As Integer

Public Sub New()
    Try
        '確認設定檔路徑是否有存在
        If Directory.Exists(Me.Setting_Folder_Path) = False Then
            Directory.CreateDirectory(Me.Setting_Folder_Path)
        End If
        '確認設定檔是否有存在
        If File.Exists(Me.Setting_Folder_Path & "\" & Me.Setting_File_Path) = False Then
            ' CreateNew throws if the file already exists; that exception is caught below. Closing
            ' at once releases the handle so the profile API can open the file later.
            Dim fs As New FileStream(Me.Setting_Folder_Path & "\" & Me.Setting_File_Path, FileMode.CreateNew)
            fs.Close()
        End If
    Catch ex As Exception
        ' Errors are shown to the user but not rethrown, so the object is still constructed even
        ' when the folder or file could not be created.
        MsgBox(ex.Message)
    End Try
End Sub

    '--讀取INI值
    Public Function INIRead(ByVal INIPath As String,
                         ByVal SectionName As String,
                            ByVal KeyName As String,
                         ByVal DefaultValue As String) As String

        '若未給予路徑，則預設為本資料夾內之Aplication_Info.ini
        If INIPath = "" Then INIPath = Setting_Folder_Path & "\" & Setting_File_Path

        Dim rtn As Integer
        ' Fixed 1024-character buffer that the API fills. Longer results are cut to fit the
        ' buffer.
        Dim str As String = Space(1024)
        ' rtn is the count of characters copied, not counting the terminating null. For a stored
        ' value "abc", rtn is 3, and Substring(0, 3) returns "abc". A missing key copies
        ' DefaultValue instead.
        rtn = GetPrivateProfileString(SectionName, KeyName, DefaultValue, str, str.Length, INIPath)
        If rtn > 0 Then
            Return str.Substring(0, rtn)
        Else
            Return ""
        End If
    End Function

    '--讀取INI值
    Public Function INIRead(ByVal INIPath As String,
                         ByVal SectionName As String,
                            ByVal KeyName As String) As String
        '若未給予路徑，則預設為本資料夾內之Aplication_Info.ini
        If INIPath = "" Then INIPath = Setting_Folder_Path & "\" & Setting_File_Path

        Dim rtn As String = INIRead(INIPath, SectionName, KeyName, "")
        Return rtn
    End Function


    '--讀取INI值
    Public Function INIRead(ByVal INIPath As String,
                         ByVal SectionName As String) As String
        '若未給予路徑，則預設為本資料夾內之Aplication_Info.ini
        If INIPath = "" Then INIPath = Setting_Folder_Path & "\" & Setting_File_Path

        ' With a Nothing key the API returns every key name in the section, each ending in a null
        ' character, so the result holds embedded nulls.
        Dim rtn As String = INIRead(INIPath, SectionName, Nothing, "")
        Return rtn
    End Function


    '--讀取INI群組
    Public Function INIRead(ByVal INIPath As String) As String
        '若未給予路徑，則預設為本資料夾內之Aplication_Info.ini
        If INIPath = "" Then INIPath = Setting_Folder_Path & "\" & Setting_File_Path

        ' With a Nothing section the API returns every section name, separated by null characters.
        Dim rtn As String = INIRead(INIPath, Nothing, Nothing, "")
        Return rtn
    End Function

    '--改寫INI
    Public Sub INIWrite(ByVal INIPath As String,
                         ByVal SectionName As String,
                            ByVal KeyName As String, ByVal TheValue As String)

        '若未給予路徑，則預設為本資料夾內之Aplication_Info.ini
        If INIPath = "" Then INIPath = Setting_Folder_Path & "\" & Setting_File_Path

        ' The API adds the section and key when they are absent.
        WritePrivateProfileString(SectionName, KeyName, TheValue, INIPath)

    End Sub

    '--刪除INI中之Key
    Public Sub INIDelete(ByVal INIPath As String,
                         ByVal SectionName As String,
                            ByVal KeyName As String)

        '若未給予路徑，則預設為本資料夾內之Aplication_Info.ini
        If INIPath = "" Then INIPath = Setting_Folder_Path & "\" & Setting_File_Path

        ' A Nothing value makes the API remove this key.
        WritePrivateProfileString(SectionName, KeyName, Nothing, INIPath)
    End Sub

    '--刪除INI中之Section
    Public Sub INIDelete(ByVal INIPath As String,
                         ByVal SectionName As String)
        '若未給予路徑，則預設為本資料夾內之Aplication_Info.ini
        If INIPath = "" Then INIPath = Setting_Folder_Path & "\" & Setting_File_Path

        ' A Nothing key makes the API remove the whole section with all of its keys.
        WritePrivateProfileString(SectionName, Nothing, Nothing, INIPath)
    End Sub

End Class
