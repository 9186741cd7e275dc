''' <summary>
''' Enforces the application's license at startup, either through a hardware dongle or through a key
''' tied to the C drive volume serial, and separately gates a CCTV feature with its own key.
''' Check_License reads the chosen license type from the settings INI, asks the user once if none is
''' stored, and then validates that mode. The CCTV check follows the same key, date and prompt
''' pattern under different INI entries. Keys and activation dates are stored encrypted in the INI
''' section named by ModVariable.sSection_Name and are decrypted before checking, and results are
''' published through the module flags, ModVariable.ServerStatus and
''' ModVariable.Is_CCTV_License_Enable.
''' </summary>
Public Module ModLicense
    ''' <summary>
    ''' Filled by Check_License in dongle mode from the slash-separated dongle string and indexed
    ''' with Arr_Dongle_License_Type, so the field order in the string must match that enum
    ''' (Active_Date is index 0, Active_Unmanned is index 10).
    ''' </summary>
    Public Arr_Dongle_License() As String
    Public IsLiecenceExpire As Boolean = False
    ''' <summary>
    ''' Set True on each failing exit from Check_License and cleared only when that method reaches
    ''' its success step.
    ''' </summary>
    Public IsLiecence_Problem As Boolean = False
    ''' <summary>
    ''' Only a starting value; Check_License overwrites it from the INI License_Type entry before
    ''' using it.
    ''' </summary>
    Public iLicense_Type As Short = License_Type.Serial_Key
    Enum License_Type
        Not_Set = 0
        Serial_Key
        Dongle_Key
    End Enum
    Enum Arr_Dongle_License_Type
        Active_Date
        License_Type
        Ajent_Name
        Customer_Name
        Location
        Active_CCTV
        Active_SMS
        Active_Email
        Dongle_No
        Active_Report_View
        Active_Unmanned
    End Enum

    ''' <summary>
    ''' Probes the dongle by reading 100 characters from offset 0. A nonzero return code counts as
    ''' no dongle: it shows a message, clears ServerStatus, exits the application and returns False.
    ''' Exceptions are swallowed, and the result stays False.
    ''' </summary>
    Public Function Check_Dongle_Connected() As Boolean
        Try
            Dim li_rc As Short
            Dim ls_Data As String
            Check_Dongle_Connected = False

            ' The read fills a preallocated buffer, so it is sized to the 100 characters
            ' requested.
            ls_Data = Space(100)
            li_rc = DogRead_Str(100, 0, ls_Data)
            If (li_rc <> 0) Then
                MsgBox("Please Connect Dongle to Computer..", MsgBoxStyle.Information, "Soldetro Solution")
                ModVariable.ServerStatus = False
                Windows.Forms.Application.Exit()
                Exit Function
            Else
                Check_Dongle_Connected = True
            End If
        Catch ex As Exception
        End Try
    End Function

    Public Function Check_License() As Boolean
        Try
            Dim clsreg As New UsrRegister.Register
            Dim Sett As New clsApplicationSetting
            Dim StrTemp As String = String.Empty
            Dim strDriveLbl As String = String.Empty, strInputLic As String = String.Empty
            Dim strSttngFl As String = Sett.Setting_Folder_Path & "\" & Sett.Setting_File_Path
            Check_License = False
            Dim dsTemp As DataSet
            ' The INI is re-read on each pass, so the type the user picks and writes takes effect
            ' on the next iteration. A form result of Not_Set exits instead of looping again.
            Do
                iLicense_Type = Val(Sett.INIRead("", ModVariable.sSection_Name, "License_Type", "0"))
                If iLicense_Type = License_Type.Not_Set Then
                    Dim oFrmLcTp As New FrmLicense_Type()
                    oFrmLcTp.ShowDialog()
                    Dim shLicenseTypes As Short
                    shLicenseTypes = oFrmLcTp.iType
                    oFrmLcTp = Nothing
                    ' This is written even when it is Not_Set, so the same prompt appears again on
                    ' the next start.
                    Sett.INIWrite("", ModVariable.sSection_Name, "License_Type", shLicenseTypes)
                    If shLicenseTypes = License_Type.Not_Set Then
                        IsLiecence_Problem = True
                        Windows.Forms.Application.Exit()
                        GoTo Exit_Check
                    End If
                End If
            Loop Until iLicense_Type <> License_Type.Not_Set

            If iLicense_Type = License_Type.Dongle_Key Then

                Dim ls_Data As String
                Dim shDonRead As Short
                Dim dtDongDate As Date
                Dim sDongleType As String

                ls_Data = Space(100)
                shDonRead = DogRead_Str(100, 0, ls_Data)
                If Not shDonRead = 0 Then
                    MsgBox("Please Connect Dongle to Computer..", MsgBoxStyle.Information, ModVariable.sMSG_Title)
                    ModVariable.ServerStatus = False
                    IsLiecence_Problem = True
                    Windows.Forms.Application.Exit()
                    GoTo Exit_Check
                End If

                ' The probe above only confirms that the dongle answers; the license content is
                ' read here as one string.
                ls_Data = Read_Dongle_String()
                ' Each slash-separated field becomes one element. A string with fewer than two
                ' fields makes the indexing below throw, and the catch logs it, leaving the result
                ' False.
                Arr_Dongle_License = Split(ls_Data, "/")
                ' This is an implicit String-to-Date conversion; a field that is not a date throws
                ' into the catch handler.
                dtDongDate = Arr_Dongle_License(Arr_Dongle_License_Type.Active_Date)
                sDongleType = Arr_Dongle_License(Arr_Dongle_License_Type.License_Type)
                ' A type field equal to 1004 skips the validity check. Any other value must
                ' convert to Short and is checked together with the dongle date.
                If sDongleType = 1004 Then
                Else
                    If clsreg.CheckLicence_On_Dongle(CShort(sDongleType), dtDongDate, ModVariable.sSection_Name, "WB_Lie_Key_11") = False Then
                        MsgBox("License Validity Expire, Please Contect To Vendor, Version 5.15 ", MsgBoxStyle.Information, ModVariable.sMSG_Title)
                        IsLiecenceExpire = True
                        dsTemp = Nothing
                        IsLiecence_Problem = True
                        Windows.Forms.Application.Exit()
                        GoTo Exit_Check
                    End If
                End If

            ElseIf iLicense_Type = License_Type.Serial_Key Then
                ' The volume serial ties the key to this machine. When it comes back empty, a
                ' fixed fallback id is used so validation still has an input.
                strDriveLbl = UCase(clsreg.GetVolumeSerialNumber("C"))
                If strDriveLbl = "" Then strDriveLbl = "04F357BA"

                strInputLic = Sett.INIRead("", ModVariable.sSection_Name, "WB_Lie_Key_11", "")
                strInputLic = clsreg.Decrypt_License(strInputLic, "Key")

                StrTemp = Sett.INIRead("", ModVariable.sSection_Name, "WB_Lie_Date_11", "")
                Dim datActDat As Date
                StrTemp = clsreg.Decrypt_License(StrTemp, "Dt")
                ' A missing or undecryptable date falls back to today.
                If Not StrTemp = "" And IsDate(StrTemp) Then
                    datActDat = StrTemp
                Else
                    datActDat = Now.Date
                End If
                If clsreg.CheckLicence_On_HDNo(strDriveLbl, strInputLic, datActDat, ModVariable.sSection_Name, "WB_Lie_Key_11") = False Then
                    ' This repeats until a valid key or an empty entry is given. A rejected key is
                    ' still saved encrypted, so it becomes the stored key on the next start.
                    Do
                        ' The prompt shows the numeric form of the id. Because that overwrites
                        ' strDriveLbl, the raw serial is read again below before verifying.
                        strDriveLbl = clsreg.get_Numeric_MAC_ID(strDriveLbl)
                        Dim StrKey As String
                        StrKey = InputBox("License Require, Please Contect To Vendor, Version 5.15 " & vbNewLine & "Serial Number is :-  " & strDriveLbl, " License Require")
                        If StrKey = "" Then
                            IsLiecenceExpire = True
                            dsTemp = Nothing
                            ModVariable.ServerStatus = False
                            IsLiecence_Problem = True
                            Windows.Forms.Application.Exit()
                            GoTo Exit_Check
                        End If

                        strDriveLbl = UCase(clsreg.GetVolumeSerialNumber("C"))
                        If strDriveLbl = "" Then strDriveLbl = "04F357BA"

                        If clsreg.CheckLicence_On_HDNo(strDriveLbl, StrKey, Now.Date, ModVariable.sSection_Name, "WB_Lie_Key_11") = True Then
                            ' WB_Core_Val keeps the key unencrypted as eight date digits, then
                            ' "A", then the key.
                            Sett.INIWrite("", ModVariable.sSection_Name, "WB_Core_Val", Format(Now.Date, "yyyyMMdd") & "A" & StrKey)
                            Sett.INIWrite("", ModVariable.sSection_Name, "WB_Lie_Key_11", clsreg.Encrypt_License(StrKey, "Key"))
                            Sett.INIWrite("", ModVariable.sSection_Name, "WB_Lie_Date_11", clsreg.Encrypt_License(Format(Now.Date, "yyyy/MM/dd"), "Dt"))
                            MsgBox("License Actived Successfully.", MsgBoxStyle.Information, ModVariable.sMSG_Title)
                            Exit Do
                        Else
                            Sett.INIWrite("", ModVariable.sSection_Name, "WB_Lie_Key_11", clsreg.Encrypt_License(StrKey, "Key"))
                            MsgBox("Enter Valid License Key.", MsgBoxStyle.Critical, ModVariable.sMSG_Title)
                        End If
                    Loop
                    ' This is also reached after a successful activation, so the application still
                    ' exits and the method returns False; the saved key is validated by the next
                    ' Check_License run.
                    IsLiecence_Problem = True
                    Windows.Forms.Application.Exit()
                    GoTo Exit_Check
                End If
            End If
            Check_License = True
            IsLiecence_Problem = False
' Both the failing and succeeding paths pass here, so the weighbridge id is loaded either way,
' with "wb1" as the default; only a caught exception skips it.
Exit_Check:
            ModVariable.sWb_ID = Sett.INIRead("", ModVariable.sSection_Name, "Weighbridge_Name", "wb1")
            clsreg = Nothing
            Sett = Nothing
        Catch ex As Exception
            ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex.Message, ex.Source, BtMsgType.BtError, True)
        End Try
    End Function

    ''' <summary>
    ''' With pType "Activate" it validates the stored key and prompts for a new one on failure. With
    ''' "Check" it only validates silently. Any other value returns False. The result is mirrored
    ''' into Is_CCTV_License_Enable.
    ''' </summary>
    Public Function CCTV_License_Checking_3_12(ByVal pType As String) As Boolean
        Try
            Dim clsreg As New UsrRegister.Register
            Dim Sett As New clsApplicationSetting
            Dim StrTemp As String = String.Empty
            Dim strDriveLbl As String = String.Empty, strInputLic As String = String.Empty
            Dim strSttngFl As String = Sett.Setting_Folder_Path & "\" & Sett.Setting_File_Path
            CCTV_License_Checking_3_12 = False
            strDriveLbl = UCase(clsreg.GetVolumeSerialNumber("C"))
            If strDriveLbl = "" Then strDriveLbl = "587D63ER"

            strInputLic = Sett.INIRead("", ModVariable.sSection_Name, "CCTV_Lie_Key_3_12", "")
            strInputLic = clsreg.Decrypt_License(strInputLic, "Key")

            StrTemp = Sett.INIRead("", ModVariable.sSection_Name, "CCTV_Lie_Key_Date_3_12", "")
            Dim datActDat As Date
            StrTemp = clsreg.Decrypt_License(StrTemp, "Dt")
            If Not StrTemp = "" And IsDate(StrTemp) Then
                datActDat = StrTemp
            Else
                datActDat = Now.Date
            End If
            If pType = "Activate" Then
                ' The stored key is tested with CheckLicence_On_HDNo, while keys entered at the
                ' prompt are tested with CheckLicence_On_HDNo_CCTV.
                If clsreg.CheckLicence_On_HDNo(strDriveLbl, strInputLic, datActDat, ModVariable.sSection_Name, "CCTV_Lie_Key_3_12") = False Then
                    Do
                        strDriveLbl = clsreg.get_Numeric_MAC_ID(strDriveLbl)
                        Dim StrKey As String
                        StrKey = InputBox("CCTV Feature License Not Active, " & vbNewLine & "Please Contact To Vendor." & vbNewLine & " CCTV Serial No Is :-" & strDriveLbl, "License Not Actived")
                        ' An empty entry abandons activation without closing the application; only
                        ' IsLiecenceExpire is set.
                        If StrKey = "" Then
                            IsLiecenceExpire = True
                            GoTo Exit_Check
                        End If

                        strDriveLbl = UCase(clsreg.GetVolumeSerialNumber("C"))
                        If strDriveLbl = "" Then strDriveLbl = "587D63ER"

                        If clsreg.CheckLicence_On_HDNo_CCTV(strDriveLbl, StrKey, Now.Date, ModVariable.sSection_Name, "CCTV_Lie_Key_3_12") = True Then
                            Sett.INIWrite("", ModVariable.sSection_Name, "CCTV_Lie_Key_3_12", clsreg.Encrypt_License(StrKey, "Key"))
                            Sett.INIWrite("", ModVariable.sSection_Name, "CCTV_Lie_Key_Date_3_12", clsreg.Encrypt_License(Format(Now.Date, "yyyy/MM/dd"), "Dt"))
                            MsgBox("CCTV License Successfully Actived.")
                            ' A successful prompt leaves the return value False; Activate returns
                            ' True only when the stored key passes the first check.
                            Exit Do
                        Else
                            Sett.INIWrite("", ModVariable.sSection_Name, "CCTV_Lie_Key_3_12", clsreg.Encrypt_License(StrKey, "Key"))
                            MsgBox("Enter Valid CCTV License Key.")
                        End If
                    Loop
                Else
                    CCTV_License_Checking_3_12 = True
                End If
            ElseIf pType = "Check" Then
                If clsreg.CheckLicence_On_HDNo_CCTV(strDriveLbl, strInputLic, datActDat, ModVariable.sSection_Name, "CCTV_Lie_Key_3_12") = True Then
                    CCTV_License_Checking_3_12 = True
                End If
            End If
Exit_Check:
            clsreg = Nothing
            Sett = Nothing
            ' This is skipped when an exception is caught, so the flag then keeps its previous
            ' value.
            If CCTV_License_Checking_3_12 = True Then
                ModVariable.Is_CCTV_License_Enable = True
            Else
                ModVariable.Is_CCTV_License_Enable = False
            End If
        Catch ex As Exception
            ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex.Message, ex.Source, BtMsgType.BtError, True)
        End Try
    End Function
End Module
