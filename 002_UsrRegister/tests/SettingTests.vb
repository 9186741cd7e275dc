Imports UsrRegister

Public Class SettingTests
    <Fact>
    Public Sub WrittenKeyIsReadBack()
        Dim oSett As New clsApplicationSetting
        oSett.INIWrite("", "Tests_Setting", "Weighbridge_Name", "wb7")
        Assert.Equal("wb7", oSett.INIRead("", "Tests_Setting", "Weighbridge_Name", "wb1"))
        Assert.Equal("wb1", oSett.INIRead("", "Tests_Setting", "Missing_Key", "wb1"))
    End Sub
End Class
