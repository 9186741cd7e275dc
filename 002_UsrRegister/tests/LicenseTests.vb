Imports System.IO
Imports Microsoft.Win32
Imports UsrRegister

''' <summary>
''' The licence jobs, begun behind the checks: no key is made or stored, so every check refuses;
''' the tests read the refusals and the rules that the checks rest on. The settings of each test go
''' to a section of their own in the settings INI file, cleared before the test.
''' </summary>
Public Class LicenseTests
    Implements IDisposable

    Private Const sSection As String = "Tests_License"
    Private ReadOnly oSett As New clsApplicationSetting
    Private ReadOnly oReg As New Register

    Public Sub New()
        ModVariable.sSection_Name = sSection
        IsLiecence_Problem = False
        oSett.INIDelete("", sSection)
    End Sub

    ''' <summary>A refusing check calls Application.Exit, which ends the program by posting a quit
    ''' message; the test host lives on, so the message is taken here before it can close the next
    ''' test's first dialog.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ModVariable.sSection_Name = ""
        Application.DoEvents()
    End Sub

    ''' <summary>With nothing stored, the type picker opens; the serial choice leads to the key
    ''' prompt, whose blank answer refuses.</summary>
    <Fact>
    Public Sub CheckLicense_NothingStored_PicksTypeThenRefusesBlankKey()
        oSett.INIWrite("", sSection, "Weighbridge_Name", "wb7")
        Using oAns As New DialogAnswerer("")
            oAns.OnForm = Sub(oForm) CType(oForm, FrmLicense_Type).btnOk.PerformClick()
            Assert.False(Check_License())
            Assert.Equal("License Type", oAns.Seen(0))
            ' The hardware can't be read here, so the serial comes from the code's fallback label.
            Assert.True(oAns.Showed("License Require, Please Contect To Vendor, Version 5.15 " & vbNewLine & "Serial Number is :-  4942"))
        End Using
        Assert.True(IsLiecence_Problem)
        Assert.Equal("1", oSett.INIRead("", sSection, "License_Type", "0"))
        Assert.Equal("wb7", ModVariable.sWb_ID)
    End Sub

    ''' <summary>The dongle choice: the dongle stand-in answers that none is connected.</summary>
    <Fact>
    Public Sub CheckLicense_DongleType_RefusedWithoutDongle()
        Using oAns As New DialogAnswerer
            oAns.OnForm = Sub(oForm)
                              CType(oForm, FrmLicense_Type).opsDongle_Key_Licnese.Checked = True
                              CType(oForm, FrmLicense_Type).btnOk.PerformClick()
                          End Sub
            Assert.False(Check_License())
            Assert.True(oAns.Showed("Please Connect Dongle to Computer.."))
        End Using
        Assert.True(IsLiecence_Problem)
        Assert.Equal("2", oSett.INIRead("", sSection, "License_Type", "0"))
    End Sub

    ''' <summary>The picker closed with no choice stores Not_Set and ends the check; a wrong key is
    ''' refused and still stored, so the next start asks again.</summary>
    <Fact>
    Public Sub CheckLicense_Branches()
        Using oAns As New DialogAnswerer
            Assert.False(Check_License())
            Assert.Equal({"License Type"}, oAns.Seen)
        End Using
        Assert.True(IsLiecence_Problem)
        Assert.Equal("0", oSett.INIRead("", sSection, "License_Type", ""))
        Application.DoEvents()

        oSett.INIWrite("", sSection, "License_Type", "1")
        Using oAns As New DialogAnswerer("1", "")
            Assert.False(Check_License())
            Assert.True(oAns.Showed("Enter Valid License Key."))
            Assert.Equal(3, oAns.Seen.Count)
        End Using
        Assert.Equal("1", oReg.Decrypt_License(oSett.INIRead("", sSection, "WB_Lie_Key_11", ""), "Key"))
    End Sub

    <Fact>
    Public Sub CctvCheck_NoStoredKey_Refused()
        ModVariable.Is_CCTV_License_Enable = True
        Assert.False(CCTV_License_Checking_3_12("Check"))
        Assert.False(ModVariable.Is_CCTV_License_Enable)
    End Sub

    ''' <summary>Activate asks for the key until a blank answer; a wrong key is refused.</summary>
    <Fact>
    Public Sub CctvActivate_NoStoredKey_RefusesWrongThenBlankKey()
        IsLiecenceExpire = False
        Using oAns As New DialogAnswerer("1", "")
            Assert.False(CCTV_License_Checking_3_12("Activate"))
            Assert.True(oAns.Showed("CCTV Serial No Is :-4938"))
            Assert.True(oAns.Showed("Enter Valid CCTV License Key."))
        End Using
        Assert.True(IsLiecenceExpire)
        Assert.False(ModVariable.Is_CCTV_License_Enable)
    End Sub

    ''' <summary>The dongle choice shows the driver buttons, which show the driver stand-in's
    ''' failure codes; Ok keeps the choice in iType.</summary>
    <Fact>
    Public Sub LicenseType_DriverButtons_ShowFailureCodes()
        Using oForm As New FrmLicense_Type, oAns As New DialogAnswerer
            oForm.Show()
            Assert.False(oForm.PnlInstall_Driver.Visible)
            oForm.opsDongle_Key_Licnese.Checked = True
            Assert.True(oForm.PnlInstall_Driver.Visible)
            oForm.btnInstall_Driver.PerformClick()
            oForm.btnUnInstall_Driver.PerformClick()
            Assert.True(oAns.Showed("Unknown operating system." & vbNewLine & " The driver's installation failed. Error code:  3005"))
            Assert.True(oAns.Showed("Uninstall driver failed, none of this type driver is installed." & vbNewLine & " The driver's uninstallation failed. Error code:  3007"))
            oForm.btnOk.PerformClick()
            Assert.Equal(CShort(License_Type.Dongle_Key), oForm.iType)
        End Using
    End Sub

    ''' <summary>The info form fills its fields (the serial from the caller's label, as the hardware
    ''' can't be read), Browse picks the file and Export writes it.</summary>
    <Fact>
    Public Sub LicenseInfo_FillsFields_AndExportsChosenFile()
        oSett.INIWrite("", sSection, "WB_Lie_Key_11", oReg.Encrypt_License("not-a-key", "Key"))
        oSett.INIWrite("", sSection, "WB_Lie_Date_11", oReg.Encrypt_License("2024/03/15", "Dt"))
        Dim sFile As String = Path.Combine(Environment.CurrentDirectory, "License_Info_Test.txt")
        File.Delete(sFile)
        Using oForm As New FrmLicense_Info With {.sHdNo = "04F357BA", .sWb_Key = sSection, .sWb_Lie_Key = "WB_Lie_Key_11", .sWb_Lie_Date = "WB_Lie_Date_11", .clsComp = New clsCompanyVariable With {.pCompNm = "Test Co"}},
              oAns As New DialogAnswerer
            ' The save dialog: the file name typed in, then Save.
            oAns.OnForm = Sub(oDialog)
                              oDialog.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = sFile
                              CType(oDialog.AcceptButton, Button).PerformClick()
                          End Sub
            oForm.Show()
            Assert.Equal("Test Co", oForm.txtCompany_Name.Text)
            Assert.Equal("4942", oForm.txtSerial_Key.Text)
            Assert.Equal("not-a-key", oForm.txtLicense_Key.Text)
            Assert.Equal("2024/03/15", oForm.txtDate.Text)
            Assert.Equal("C:\License_Info.txt", oForm.txtPath.Text)
            oForm.Button1.PerformClick()
            Assert.Equal(sFile, oForm.txtPath.Text)
            oForm.btnBrowse.PerformClick()
            Assert.True(oAns.Showed("License File Export Sucessfully."))
        End Using
        Dim sText As String = File.ReadAllText(sFile)
        Assert.Contains("Company Name:- Test Co" & vbCrLf & "Database Type:- Ms SQL" & vbCrLf, sText)
        Assert.Contains("Serial Key :- 4942" & vbCrLf & "License Key :- not-a-key" & vbCrLf & "Active Date :- 2024/03/15" & vbCrLf, sText)
    End Sub

    ''' <summary>The stored values' coding and the serial number shown to the user.</summary>
    <Fact>
    Public Sub Register_LicenceCodingAndSerial()
        Dim sStored As String = oReg.Encrypt_License("12345", "Key")
        Assert.Matches("^" & Now.Year & "12345[0-9]{2}$", sStored)
        Assert.Equal("12345", oReg.Decrypt_License(sStored, "Key"))
        Assert.Equal("2024/03/15", oReg.Decrypt_License(oReg.Encrypt_License("2024/03/15", "Dt"), "Dt"))
        Assert.Equal("", oReg.Decrypt_License("", "Key"))
        Assert.Equal("", oReg.Decrypt_License("99999999", "Dt"))
        Assert.Equal("4942", oReg.get_Numeric_MAC_ID("04F357BA"))
        Assert.Equal("2266", oReg.get_Numeric_MAC_ID("AAAA"))
    End Sub

    ''' <summary>Each dongle licence period counts from the activation date; near its end a renewal
    ''' is asked for; an unknown period is refused.</summary>
    <Fact>
    Public Sub Register_DonglePeriods()
        Dim dToday As Date = Now.Date
        Assert.True(oReg.CheckLicence_On_Dongle(1001, dToday.AddDays(-20)))
        Assert.False(oReg.CheckLicence_On_Dongle(1001, dToday.AddDays(-40)))
        Using oAns As New DialogAnswerer
            Assert.True(oReg.CheckLicence_On_Dongle(1002, dToday.AddMonths(-12).AddDays(10)))
            Assert.True(oAns.Showed("Please Renew You Software License"))
        End Using
        Assert.False(oReg.CheckLicence_On_Dongle(1002, dToday.AddMonths(-12).AddDays(-5)))
        Assert.True(oReg.CheckLicence_On_Dongle(1003, dToday.AddYears(-1)))
        Assert.False(oReg.CheckLicence_On_Dongle(1003, dToday.AddYears(-2).AddDays(-5)))
        Assert.True(oReg.CheckLicence_On_Dongle(1004, dToday.AddYears(-9)))
        Assert.False(oReg.CheckLicence_On_Dongle(1004, dToday.AddYears(-10).AddDays(-5)))
        Assert.False(oReg.CheckLicence_On_Dongle(1005, dToday))
    End Sub

    ''' <summary>A wrong key is refused, and the stored key is deleted once ClsExpire says the
    ''' version has expired (31/12/2021); a blank key is refused before that rule.</summary>
    <Fact>
    Public Sub Register_WrongKeyRefused_StoredKeyDeletedOnceExpired()
        Assert.True(New ClsExpire().Expire_Check())
        oSett.INIWrite("", sSection, "WB_Lie_Key_11", "x")
        Assert.False(oReg.CheckLicence_On_HDNo("", "", Now.Date, sSection, "WB_Lie_Key_11"))
        Assert.Equal("x", oSett.INIRead("", sSection, "WB_Lie_Key_11", ""))
        Assert.False(oReg.CheckLicence_On_HDNo("04F357BA", "1", Now.Date, sSection, "WB_Lie_Key_11"))
        Assert.Equal("", oSett.INIRead("", sSection, "WB_Lie_Key_11", ""))
        oSett.INIWrite("", sSection, "CCTV_Lie_Key_3_12", "x")
        Assert.False(oReg.CheckLicence_On_HDNo_CCTV("587D63ER", "1", Now.Date, sSection, "CCTV_Lie_Key_3_12"))
        Assert.Equal("", oSett.INIRead("", sSection, "CCTV_Lie_Key_3_12", ""))
    End Sub

    ''' <summary>DeleteRegistryKey removes Software\SampleApp from Mono's own registry, and says so
    ''' only when the key was there.</summary>
    <Fact>
    Public Sub Register_DeleteRegistryKey()
        Registry.LocalMachine.CreateSubKey("Software\SampleApp").Close()
        Using oAns As New DialogAnswerer
            oReg.DeleteRegistryKey()
            Assert.Null(Registry.LocalMachine.OpenSubKey("Software\SampleApp"))
            oReg.DeleteRegistryKey()
            Assert.Equal({"Registry Key Deleted..."}, oAns.Seen)
        End Using
    End Sub

    ''' <summary>The dongle stand-in refuses reads and writes; the dongle string's coding.</summary>
    <Fact>
    Public Sub Dog_ReadAndWriteRefused_StringCoding()
        Assert.Equal("No USB dog device is found.", clsDog.Dongle_Error(CShort(clsDog.Read_Dongle_String())))
        Assert.Equal("No USB dog device is found.", clsDog.Dongle_Error(CShort(clsDog.Write_Dongle_String("abc"))))
        Assert.Equal("bcd", clsDog.Enrypt_Dongle_String(1, " abc "))
        Assert.Equal("abc", clsDog.Enrypt_Dongle_String(2, "bcd"))
    End Sub
End Class
