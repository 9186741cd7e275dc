Imports System
Imports System.Management
Imports System.Management.ConnectionOptions
Imports System.Management.ManagementScope
Imports System.Management.ObjectQuery
Imports System.Management.ManagementObjectSearcher
Imports System.Management.ManagementObjectCollection
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.FileSystem
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
''' <summary>
''' Hardware identifiers and license checks share this class: the WMI lookups supply machine
''' numbers, and the CheckLicence_* methods compare registration keys derived from those numbers.
''' Methods report problems through message boxes and return False or empty strings rather than
''' throwing.
''' </summary>
Public Class Register

    ''' <summary>
    ''' One ClsExpire instance serves every HD-number check; its Expire_Check result decides whether
    ''' the stored license entry is removed from the settings INI file.
    ''' </summary>
    Dim clsExp As New ClsExpire

    Public Sub New()
        Try

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Takes a bare drive letter such as "C", because ":" is appended in the query. If the volume
    ''' serial is empty or the query finds nothing, it falls back to the motherboard serial and then
    ''' to the MAC address. It returns "" when every source fails, because exceptions are swallowed.
    ''' </summary>
    Public Function GetVolumeSerialNumber(ByVal driveletter As String) As String
        Dim volumeSerial As String = ""
        Try
            ' Backslashes and single quotes are escaped so the letter stays inside the WQL string
            ' literal. For example, "C" becomes Name = 'C:'.
            For Each MngObj As ManagementObject In New ManagementObjectSearcher("SELECT * FROM Win32_LogicalDisk WHERE Name = '" & Replace(Replace(driveletter, "\", "\\"), "'", "\'") & ":'").Get()
                volumeSerial = MngObj("VolumeSerialNumber").ToString
                Exit For
            Next

            ' An exception inside the loop skips this fallback, because control jumps straight to
            ' the Catch and returns whatever volumeSerial held.
            If volumeSerial = "" Then
                volumeSerial = GetMotherBoardID()
                If volumeSerial = "" Then volumeSerial = GetMACAddress()
            End If

        Catch ex As Exception

        End Try
        Return volumeSerial
    End Function
   
    ''' <summary>
    ''' Returns the MacAddress of the first adapter whose IPEnabled is true, with colons removed, so
    ''' "00:1A:2B:3C:4D:5E" becomes "001A2B3C4D5E". It returns "" if no adapter qualifies or the
    ''' query fails.
    ''' </summary>
    Public Function GetMACAddress() As String
        Dim MACAddress As String = ""
        Try
            Dim mc As ManagementClass = New ManagementClass("Win32_NetworkAdapterConfiguration")
            Dim moc As ManagementObjectCollection = mc.GetInstances()
            Dim MAC As String = String.Empty
            For Each mo As ManagementObject In moc
                ' Once a MAC is found, later adapters are not inspected, but the loop still runs
                ' to the end and re-applies the Replace, which leaves the value unchanged.
                If MAC.Equals(String.Empty) Then
                    If CBool(mo("IPEnabled")) Then MAC = mo("MacAddress").ToString()
                    mo.Dispose()
                End If
                MAC = MAC.Replace(":", String.Empty)
            Next
            MACAddress = MAC
        Catch ex As Exception

        End Try
        Return MACAddress
    End Function

    ''' <summary>
    ''' Reads SerialNumber from the first Win32_BaseBoard row through the scope built below. Any
    ''' connection or query failure is caught and yields "".
    ''' </summary>
    Public Function GetMotherBoardID() As String
        Dim motherBoard As String = ""
        Try
            Dim _ConnectionOptions As New ConnectionOptions
            _ConnectionOptions.Username = ""
            _ConnectionOptions.Password = ""
            Dim _ManagementScope As New ManagementScope("\\machineID")
            Dim _ObjectQuery As ObjectQuery = New ObjectQuery("select SerialNumber from Win32_BaseBoard")
            Dim _ManagementObjectSearcher As New ManagementObjectSearcher(_ManagementScope, _ObjectQuery)
            Dim _ManagementObjectCollection As ManagementObjectCollection = _ManagementObjectSearcher.Get()
            For Each _ManagementObject As ManagementObject In _ManagementObjectCollection
                motherBoard = _ManagementObject("SerialNumber").ToString()
                Exit For
            Next _ManagementObject
        Catch ex As Exception

        End Try
        Return motherBoard
    End Function


    ''' <summary>
    ''' Returns ProcessorId of the first Win32_Processor instance. With no Try block, a WMI failure
    ''' or a missing ProcessorId (ToString on Nothing) throws to the caller, unlike the other
    ''' lookups here.
    ''' </summary>
    Function Get_CPU_Info() As String
        Dim vProc As String = ""
        Dim softCPU As String
        softCPU = String.Empty
        Dim mosCPU As ManagementClass = New ManagementClass("Win32_Processor")
        Dim monCPU As ManagementObjectCollection = mosCPU.GetInstances
        Dim strCPUName As String = String.Empty
        Dim moCPU As ManagementObject
        For Each moCPU In monCPU
            If softCPU = String.Empty Then
                softCPU = moCPU.Properties("ProcessorId").Value.ToString()
                vProc = softCPU
                Exit For
            End If
        Next
        Return vProc
    End Function

    ''' <summary>
    ''' Returns the Model string of the first Win32_DiskDrive row, or "" if the query fails or finds
    ''' no disk.
    ''' </summary>
    Public Function GetHDDPhysicalID() As String
        Dim HDD_PHY_ID As String = ""
        'You can display all info on Win32_DiskDrive to see the HDD info you need to use.
        Try
            Dim model As String = ""
            Dim type As String = ""
            Dim searcher As New Management.ManagementObjectSearcher("SELECT * FROM Win32_DiskDrive")

            'This gets the valid info from the Win32_DiskDrive and sends it to the appropriate Var.
            For Each mo As Management.ManagementObject In searcher.Get
                model = mo("Model").ToString
                type = mo("InterfaceType").ToString
                Exit For
            Next
            HDD_PHY_ID = model
        Catch ex As Exception
        End Try
        Return HDD_PHY_ID
    End Function

    ''' <summary>
    ''' Opens HKLM\Software for writing, so it needs rights to write there; if opening fails, the
    ''' resulting exception is caught silently and no message appears.
    ''' </summary>
    Public Function DeleteRegistryKey() As Boolean
        Try
            Dim objRK As RegistryKey
            'Open the Registry Key
            objRK = My.Computer.Registry.LocalMachine.OpenSubKey("Software", True)
            ' The second argument makes a missing SampleApp key throw, which the Catch absorbs, so
            ' the confirmation box appears only after a real deletion.
            objRK.DeleteSubKey("SampleApp", True)
            'Close the Registry Key
            objRK.Close()
            MsgBox("Registry Key Deleted...")

        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Compares trimmed physical-media serials, then the C: volume serial, against fixed values and
    ''' returns at the first match. The two Try blocks are independent, so a failure in the first
    ''' query still lets the second run.
    ''' </summary>
    Private Sub CheckHDSN()
        Try
            Dim moSearcher1 As New ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_PhysicalMedia")
            Dim moReturn As ManagementObject
            Dim moCollection As ManagementObjectCollection = moSearcher1.Get
            For Each moReturn In moCollection
                If moReturn("SerialNumber").ToString.Trim = "Y2S0RKFE" Then Exit Sub
            Next
        Catch ex As Exception
        End Try
        Try
            Dim moSearcher As New ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_LogicalDisk WHERE DeviceID = 'C:'")
            Dim moReturn As ManagementObject
            Dim moCollection As ManagementObjectCollection = moSearcher.Get
            For Each moReturn In moCollection
                If moReturn("VolumeSerialNumber").ToString.Trim = "226C1A0B" Then Exit Sub
            Next
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Test()

    End Sub

    ''' <summary>
    ''' Returns True only when the company segment of the registration key matches and the embedded
    ''' expiry date, if present, has not been reached. Inputs are cut to fixed widths of 16, 8, 3
    ''' and 8 characters and encrypted, giving the 35-character layout that GetVersion also reads.
    ''' </summary>
    Public Function CheckLicence_On_Companny_Name(ByVal sCoName As String, ByVal HdNo As String, ByVal sNoOfUsr As String, ByVal sDate As String, ByVal sRegKey As String) As Boolean
        CheckLicence_On_Companny_Name = False
        Try
            Dim sDate1 As String
            Dim sExpDate As String
            Dim ExpDate As Date
            Dim sConstruct As String
            Dim sConstruct_Lic As String

            sCoName = EnCrypt(Mid(sCoName, 1, 16))
            HdNo = EnCrypt(Mid(HdNo, 1, 8))
            sNoOfUsr = EnCrypt(Mid(sNoOfUsr, 1, 3))
            sDate1 = EnCrypt(Mid(sDate, 1, 8))
            sConstruct = sCoName & HdNo & sNoOfUsr & sDate1
            ' The key stores its five 7-character blocks out of order; taking characters 8-14,
            ' 22-28, 15-21, 29-35 and then 1-7 rebuilds the encrypted 35-character string.
            sConstruct_Lic = Mid(sRegKey, 8, 7) & Mid(sRegKey, 22, 7) & Mid(sRegKey, 15, 7) & Mid(sRegKey, 29, 7) & Mid(sRegKey, 1, 7)
            ' Only the first 16 characters are compared. When the company name is shorter than 16,
            ' the hardware-number characters that follow it fall inside the compared span.
            If Mid(sConstruct, 1, 16) <> Mid(sConstruct_Lic, 1, 16) Then
                MsgBox(" Company Not Registered, Please Register Company...  :-")
                Exit Function
            End If
            ' DeCrypt undoes EnCrypt's +1 shift, so characters 28-35 become the plain DDMMYYYY
            ' digits.
            sConstruct_Lic = DeCrypt(sConstruct_Lic)
            sExpDate = Mid(sConstruct_Lic, 28, 8)
            ' A key too short to reach position 28 leaves sExpDate empty, and then no expiry is
            ' enforced.
            If Not sExpDate = "" Then
                ' DDMMYYYY is turned into DD/MM/YYYY and parsed by CDate under the current
                ' culture. An unparseable value throws, and the Catch returns False.
                sExpDate = Mid(sExpDate, 1, 2) & "/" & Mid(sExpDate, 3, 2) & "/" & Mid(sExpDate, 5, 8)
                ExpDate = CDate(sExpDate)
                ' The expiry day itself already counts as expired.
                If Now.Date >= ExpDate Then
                    MsgBox("Liecence Expire, Please Contect Office :-" + UCase(GetVolumeSerialNumber("C")))
                    Exit Function
                End If
            End If
            CheckLicence_On_Companny_Name = True
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Builds a four-digit machine number from any identifier string. Zeros are removed and each
    ''' character is replaced by its ASCII code. The distinct digits 1-9 that occur are then
    ''' collected in ascending order, padded with 6s to four digits, and multiplied by 4; the first
    ''' four characters are kept. For example, "AB" gives "6566", then "56", then "5666", then
    ''' 22664, then "2266".
    ''' </summary>
    Public Function get_Numeric_MAC_ID(ByVal sHdNo As String) As String
        get_Numeric_MAC_ID = ""
        Try
            sHdNo = Replace(sHdNo, "0", "")
            Dim sMatchIn As String = ""
            For cnt As Short = 1 To Len(sHdNo)
                sMatchIn &= Asc(Mid(sHdNo, cnt, 1))
            Next

            Dim sNo, sReturn As String
            sReturn = ""
            sNo = sMatchIn

            ' The order of discovery does not matter, because digits are always appended in
            ' ascending order 1 to 9, so "6566" and "5665" both give "56".
            For iCnt As Short = 1 To 9
                If InStr(1, sNo, iCnt & "") > 0 Then
                    sReturn = sReturn & iCnt
                    sNo = Replace(sNo, iCnt, "")
                End If
            Next
            ' An empty or all-zero input gives "" here, so the result is "6666" × 4 = 26664 and
            ' the returned value is "2666".
            If Len(sReturn) = 0 Then sReturn = "6666"
            If Len(sReturn) = 1 Then sReturn = sReturn & "666"
            If Len(sReturn) = 2 Then sReturn = sReturn & "66"
            If Len(sReturn) = 3 Then sReturn = sReturn & "6"
            ' Up to nine distinct digits can reach this multiplication ("123456789" × 4 =
            ' 493827156), so only the first four characters are returned.
            sReturn = Math.Round(sReturn * 4, 0)
            get_Numeric_MAC_ID = Mid(sReturn, 1, 4)
        Catch ex As Exception
            ' Unlike the other methods, a failure here is shown to the user; the function then
            ' returns "".
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Computes four candidate keys from the four-digit machine number, the day of month of Dt, and
    ''' the factors 1001 to 1004. The tier whose value equals sRegKey sets how long after Dt the
    ''' license is valid: 1 month, 12 months, 2 years or 10 years. A non-numeric sRegKey makes the
    ''' comparison throw, and the result stays False.
    ''' </summary>
    Public Function CheckLicence_On_HDNo(ByVal HdNo As String, ByVal sRegKey As String, ByVal Dt As Date, Optional ByVal sApp_Name As String = "", Optional ByVal sLic_Key As String = "") As Boolean
        CheckLicence_On_HDNo = False
        Try
            Dim iPeriod As Integer
            Dim iOneMonth As Integer
            Dim iSixMonth As Integer
            Dim iOneYear As Integer
            Dim iTwoYear As Integer
            Dim iTenYear As Integer

            HdNo = get_Numeric_MAC_ID(HdNo)
            HdNo = Mid(HdNo, 1, 4)
            If sRegKey = "" Then Exit Function
            iPeriod = 1

            ' An unset Date equals Date.MinValue, so a missing issue date is treated as today.
            If Dt = Nothing Then Dt = Now.Date

            ' Only the day of month (1-31) of Dt enters the formula, so the same key value is tied
            ' to that day number.
            iPeriod = Microsoft.VisualBasic.DateAndTime.Day(CDate(Dt))
            Dim sHD_Mul = HdNo
            ' Assigning the Double to an Integer rounds it. For example, with "2266" and day 10,
            ' 2266 × 999 / 1972 × 10 × 1001 ≈ 11490860.68, which gives 11490861.
            iOneMonth = (sHD_Mul * 999 / 1972 * iPeriod * 1001)
            iSixMonth = (sHD_Mul * 999 / 1972 * iPeriod * 1002)
            iOneYear = (sHD_Mul * 999 / 1972 * iPeriod * 1003)
            iTwoYear = (sHD_Mul * 999 / 1972 * iPeriod * 1004)

            If iOneMonth = sRegKey Then
                If Now.Date <= DateAdd(DateInterval.Month, 1, Dt) Then
                    CheckLicence_On_HDNo = True
                Else
                    CheckLicence_On_HDNo = False
                End If
            ElseIf iSixMonth = sRegKey Then

                If Now.Date <= DateAdd(DateInterval.Month, 12, Dt) Then
                    CheckLicence_On_HDNo = True
                    ' A reminder appears when 15 or fewer days remain before the 12-month limit;
                    ' the displayed date is Dt plus one year.
                    If DateDiff(DateInterval.Day, Now.Date, DateAdd(DateInterval.Month, 12, Dt)) <= 15 Then
                        MsgBox(" Please Renew You Software License, its has expire on " & Format(DateAdd(DateInterval.Year, 1, Dt), "dd/MM/yyyy"))
                    End If
                Else
                    CheckLicence_On_HDNo = False
                End If
            ElseIf iOneYear = sRegKey Then
                If Now.Date <= DateAdd(DateInterval.Year, 2, Dt) Then
                    CheckLicence_On_HDNo = True
                    If DateDiff(DateInterval.Day, Now.Date, DateAdd(DateInterval.Year, 2, Dt)) <= 15 Then
                        MsgBox(" Please Renew You Software License, its has expire on " & Format(DateAdd(DateInterval.Year, 2, Dt), "dd/MM/yyyy"))
                    End If
                Else
                    CheckLicence_On_HDNo = False
                End If
            ElseIf iTwoYear = sRegKey Then
                If Now.Date <= DateAdd(DateInterval.Year, 10, Dt) Then
                    CheckLicence_On_HDNo = True
                    If DateDiff(DateInterval.Day, Now.Date, DateAdd(DateInterval.Year, 10, Dt)) <= 15 Then
                        MsgBox(" Please Renew You Software License, its has expire on " & Format(DateAdd(DateInterval.Year, 10, Dt), "dd/MM/yyyy"))
                    End If
                Else
                    CheckLicence_On_HDNo = False
                End If
            End If

            ' Runs after the tier check whatever its outcome. When Expire_Check is true and both
            ' names are supplied, the license entry is deleted from the settings INI file.
            If clsExp.Expire_Check Then
                If sApp_Name <> "" And sLic_Key <> "" Then
                    Dim clsAppset As New clsApplicationSetting
                    clsAppset.INIDelete(clsAppset.Setting_Folder_Path & "\" & clsAppset.Setting_File_Path, sApp_Name, sLic_Key)
                End If
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Validates a single-tier key with no expiry window; Dt only supplies the day of month. For
    ''' example, with "2266" and day 10, (2266 × 3110 + 11982) / 41 × 10 ≈ 1721766.34, which rounds
    ''' to 1721766.
    ''' </summary>
    Public Function CheckLicence_On_HDNo_SMS(ByVal HdNo As String, ByVal sRegKey As String, ByVal Dt As Date, Optional ByVal sApp_Name As String = "", Optional ByVal sLic_Key As String = "") As Boolean
        CheckLicence_On_HDNo_SMS = False
        Try
            Dim iPeriod As Integer
            Dim iOneMonth As Integer
            HdNo = get_Numeric_MAC_ID(HdNo)
            HdNo = Mid(HdNo, 1, 4)

            If sRegKey = "" Then Exit Function
            iPeriod = 1
            If Dt = Nothing Then Dt = Now.Date

            iPeriod = Microsoft.VisualBasic.DateAndTime.Day(CDate(Dt))
            Dim s1 As String = HdNo
            iOneMonth = Math.Round(((s1 * 3110 + 11982) / 41) * iPeriod, 0)
            ' sRegKey is compared numerically after conversion, so a non-numeric key throws and
            ' the function returns False.
            If iOneMonth = sRegKey Then
                CheckLicence_On_HDNo_SMS = True
            Else
                CheckLicence_On_HDNo_SMS = False
            End If

            If clsExp.Expire_Check Then
                If sApp_Name <> "" And sLic_Key <> "" Then
                    Dim clsAppset As New clsApplicationSetting
                    clsAppset.INIDelete(clsAppset.Setting_Folder_Path & "\" & clsAppset.Setting_File_Path, sApp_Name, sLic_Key)
                End If
            End If
        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Same flow as the SMS check with the factors 5210, 55982 and 87.
    ''' </summary>
    Public Function CheckLicence_On_HDNo_EMail(ByVal HdNo As String, ByVal sRegKey As String, ByVal Dt As Date, Optional ByVal sApp_Name As String = "", Optional ByVal sLic_Key As String = "") As Boolean
        CheckLicence_On_HDNo_EMail = False
        Try
            Dim iPeriod As Integer
            Dim iOneMonth As Integer
            HdNo = get_Numeric_MAC_ID(HdNo)
            HdNo = Mid(HdNo, 1, 4)

            If sRegKey = "" Then Exit Function
            iPeriod = 1
            If Dt = Nothing Then Dt = Now.Date

            iPeriod = Microsoft.VisualBasic.DateAndTime.Day(CDate(Dt))
            Dim s1 As String = HdNo
            iOneMonth = Math.Round(((s1 * 5210 + 55982) / 87) * iPeriod, 0)
            If iOneMonth = sRegKey Then
                CheckLicence_On_HDNo_EMail = True
            Else
                CheckLicence_On_HDNo_EMail = False
            End If

            If clsExp.Expire_Check Then
                If sApp_Name <> "" And sLic_Key <> "" Then
                    Dim clsAppset As New clsApplicationSetting
                    clsAppset.INIDelete(clsAppset.Setting_Folder_Path & "\" & clsAppset.Setting_File_Path, sApp_Name, sLic_Key)
                End If
            End If
        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Uses exactly the same formula as the e-mail check, so one key value passes both.
    ''' </summary>
    Public Function CheckLicence_On_HDNo_CCTV(ByVal HdNo As String, ByVal sRegKey As String, ByVal Dt As Date, Optional ByVal sApp_Name As String = "", Optional ByVal sLic_Key As String = "") As Boolean
        CheckLicence_On_HDNo_CCTV = False
        Try
            Dim iPeriod As Integer
            Dim iOneMonth As Integer
            HdNo = get_Numeric_MAC_ID(HdNo)
            HdNo = Mid(HdNo, 1, 4)

            If sRegKey = "" Then Exit Function
            iPeriod = 1
            If Dt = Nothing Then Dt = Now.Date

            iPeriod = Microsoft.VisualBasic.DateAndTime.Day(CDate(Dt))
            Dim s1 As String = HdNo
            iOneMonth = Math.Round(((s1 * 5210 + 55982) / 87) * iPeriod, 0)
            If iOneMonth = sRegKey Then
                CheckLicence_On_HDNo_CCTV = True
            Else
                CheckLicence_On_HDNo_CCTV = False
            End If

            If clsExp.Expire_Check Then
                If sApp_Name <> "" And sLic_Key <> "" Then
                    Dim clsAppset As New clsApplicationSetting
                    clsAppset.INIDelete(clsAppset.Setting_Folder_Path & "\" & clsAppset.Setting_File_Path, sApp_Name, sLic_Key)
                End If
            End If
        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Same flow as the SMS check, using the scaled formula below. Intermediate values stay in
    ''' Double until Math.Round and the Integer assignment.
    ''' </summary>
    Public Function CheckLicence_On_Reg_Key(ByVal HdNo As String, ByVal sRegKey As String, ByVal Dt As Date, Optional ByVal sApp_Name As String = "", Optional ByVal sLic_Key As String = "") As Boolean
        CheckLicence_On_Reg_Key = False
        Try
            Dim iPeriod As Integer
            Dim iOneMonth As Integer
            HdNo = get_Numeric_MAC_ID(HdNo)
            HdNo = Mid(HdNo, 1, 4)

            If sRegKey = "" Then Exit Function
            iPeriod = 1
            If Dt = Nothing Then Dt = Now.Date

            iPeriod = Microsoft.VisualBasic.DateAndTime.Day(CDate(Dt))
            Dim s1 As String = HdNo
            iOneMonth = Math.Round(((s1 * 159914 / 2011213) * 4352 + 5643) * iPeriod, 0)
            If iOneMonth = sRegKey Then
                CheckLicence_On_Reg_Key = True
            Else
                CheckLicence_On_Reg_Key = False
            End If

            If clsExp.Expire_Check Then
                If sApp_Name <> "" And sLic_Key <> "" Then
                    Dim clsAppset As New clsApplicationSetting
                    clsAppset.INIDelete(clsAppset.Setting_Folder_Path & "\" & clsAppset.Setting_File_Path, sApp_Name, sLic_Key)
                End If
            End If
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' iPeriod carries the tier code directly: 1001 to 1004 give the same windows as
    ''' CheckLicence_On_HDNo. Any other code returns False. Unlike the HD-number checks, it never
    ''' touches the INI file.
    ''' </summary>
    Public Function CheckLicence_On_Dongle(ByVal iPeriod As Short, ByVal Dt As Date, Optional ByVal sApp_Name As String = "", Optional ByVal sLic_Key As String = "") As Boolean
        CheckLicence_On_Dongle = False
        Try

            If iPeriod = 1001 Then
                If Now.Date <= DateAdd(DateInterval.Month, 1, Dt) Then
                    CheckLicence_On_Dongle = True
                Else
                    CheckLicence_On_Dongle = False
                End If
            ElseIf iPeriod = 1002 Then

                If Now.Date <= DateAdd(DateInterval.Month, 12, Dt) Then
                    CheckLicence_On_Dongle = True
                    ' The warning fires at 15 or fewer days before the 12-month limit, and the
                    ' message shows Dt plus one year.
                    If DateDiff(DateInterval.Day, Now.Date, DateAdd(DateInterval.Month, 12, Dt)) <= 15 Then
                        MsgBox(" Please Renew You Software License, its has expire on " & Format(DateAdd(DateInterval.Year, 1, Dt), "dd/MM/yyyy"))
                    End If
                Else
                    CheckLicence_On_Dongle = False
                End If
            ElseIf iPeriod = 1003 Then
                If Now.Date <= DateAdd(DateInterval.Year, 2, Dt) Then
                    CheckLicence_On_Dongle = True
                    If DateDiff(DateInterval.Day, Now.Date, DateAdd(DateInterval.Year, 2, Dt)) <= 15 Then
                        MsgBox(" Please Renew You Software License, its has expire on " & Format(DateAdd(DateInterval.Year, 2, Dt), "dd/MM/yyyy"))
                    End If
                Else
                    CheckLicence_On_Dongle = False
                End If
            ElseIf iPeriod = 1004 Then
                If Now.Date <= DateAdd(DateInterval.Year, 10, Dt) Then
                    CheckLicence_On_Dongle = True
                    If DateDiff(DateInterval.Day, Now.Date, DateAdd(DateInterval.Year, 10, Dt)) <= 15 Then
                        MsgBox(" Please Renew You Software License, its has expire on " & Format(DateAdd(DateInterval.Year, 10, Dt), "dd/MM/yyyy"))
                    End If
                Else
                    CheckLicence_On_Dongle = False
                End If
            End If

           
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' "Key" wraps pVal as current year + pVal + a random number from 10 to 98. "Dt" turns YYYYMMDD
    ''' into MM, last two year digits, first two year digits, DD. Any other pType returns "".
    ''' </summary>
    Public Function Encrypt_License(ByVal pVal As String, ByVal pType As String) As String
        Encrypt_License = ""
        Dim Str_lic As String = ""
        Try
            If pType = "Key" Then
                Dim rndnumber As New Random
                ' Random.Next excludes its upper bound, so the suffix is always exactly two
                ' digits, which Decrypt_License relies on when it strips two characters.
                Dim sNumber As Integer = rndnumber.Next(10, 99)
                Str_lic = Now.Year & pVal & sNumber
            ElseIf pType = "Dt" Then
                Str_lic = Format(CDate(pVal), "yyyyMMdd")
                Str_lic = Mid(Str_lic, 5, 2) & Mid(Str_lic, 3, 2) & Mid(Str_lic, 1, 2) & Mid(Str_lic, 7, 2)
            End If
            Encrypt_License = Str_lic
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Reverses Encrypt_License: "Key" drops the four-character year prefix and the two-digit
    ''' suffix, and "Dt" restores YYYY/MM/DD. Empty input or an unknown pType gives "".
    ''' </summary>
    Public Function Decrypt_License(ByVal pVal As String, ByVal pType As String) As String
        Decrypt_License = ""
        If pVal = "" Then Exit Function
        Dim Str_lic As String = ""
        Try
            If pType = "Key" Then
                Str_lic = Mid(pVal, 5)
                ' An input shorter than six characters makes the length negative, so Mid throws
                ' and the Catch leaves the result "".
                Str_lic = Mid(Str_lic, 1, Len(Str_lic) - 2)
            ElseIf pType = "Dt" Then
                ' Swaps the blocks back: characters 5-6 and 3-4 rebuild the year, 1-2 give the
                ' month and 7-8 give the day.
                Str_lic = Mid(pVal, 5, 2) & Mid(pVal, 3, 2) & Mid(pVal, 1, 2) & Mid(pVal, 7, 2)
                Str_lic = Mid(Str_lic, 1, 4) & "/" & Mid(Str_lic, 5, 2) & "/" & Mid(Str_lic, 7, 2)
                ' Strings that do not parse as a date return "" rather than a malformed value.
                If Not Str_lic = "" And IsDate(Str_lic) Then
                    Str_lic = Str_lic
                Else
                    Str_lic = ""
                End If
            End If
            Decrypt_License = Str_lic
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds and decrypts the key exactly as CheckLicence_On_Companny_Name does. It returns
    ''' characters 1-16 for "COMP", 17-24 for "VER", 25-27 for "USER" and 28-35 for "DATE", and ""
    ''' for any other ReturnType.
    ''' </summary>
    Public Function GetVersion(ByVal sRegKey As String, ByVal ReturnType As String) As String
        GetVersion = ""
        Dim sVer As String

        Try

            sVer = Mid(sRegKey, 8, 7) & Mid(sRegKey, 22, 7) & Mid(sRegKey, 15, 7) & Mid(sRegKey, 29, 7) & Mid(sRegKey, 1, 7)
            sVer = DeCrypt(sVer)
            If ReturnType = "VER" Then
                GetVersion = Mid(sVer, 17, 8)
                Exit Function
            End If
            If ReturnType = "COMP" Then
                GetVersion = Mid(sVer, 1, 16)
                Exit Function
            End If
            If ReturnType = "USER" Then
                GetVersion = Mid(sVer, 25, 3)
                Exit Function
            End If
            If ReturnType = "DATE" Then
                GetVersion = Mid(sVer, 28, 8)
            End If

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Upper-cases the text, then shifts A-Y and 0-9 up by one code. Every other character,
    ''' including Z, becomes a space, so "AZ9-" gives B, space, colon, space. The length never
    ''' changes.
    ''' </summary>
    Function EnCrypt(ByVal sText As String) As String
        EnCrypt = ""
        Dim sresult As String
        Dim iAsc, iCount As Integer
        Try
            sresult = ""
            sText = UCase(sText)

            For iCount = 1 To Len(sText)
                iAsc = Asc(Mid(sText, iCount, 1))
                ' The lowercase ranges cannot match after UCase.
                If (iAsc >= 65 And iAsc <= 89) Or (iAsc >= 97 And iAsc <= 121) Or (iAsc >= 48 And iAsc <= 57) Then
                    sresult = iAsc + 1
                Else
                    sresult = 32
                End If
                ' The Mid statement overwrites the character in place, so positions stay aligned
                ' with the fixed field offsets the callers use.
                Mid(sText, iCount, 1) = Chr(sresult)

            Next
            EnCrypt = sText
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Shifts A-Z and the range from 0 to the colon down by one, reversing EnCrypt for A-Y and
    ''' digits. Characters that EnCrypt turned into spaces stay spaces, and an A decrypts to @.
    ''' </summary>
    Function DeCrypt(ByVal sText As String) As String
        DeCrypt = ""
        Dim sresult As String
        Dim iAsc, iCount As Integer
        Try
            sresult = ""
            sText = UCase(sText)

            For iCount = 1 To Len(sText)
                iAsc = Asc(Mid(sText, iCount, 1))
                If (iAsc >= 65 And iAsc <= 90) Or (iAsc >= 97 And iAsc <= 122) Or (iAsc >= 48 And iAsc <= 58) Then
                    sresult = iAsc - 1
                Else
                    sresult = 32
                End If
                Mid(sText, iCount, 1) = Chr(sresult)
            Next
            DeCrypt = sText
        Catch ex As Exception

        End Try

    End Function

End Class
