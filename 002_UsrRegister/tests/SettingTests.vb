Imports System.IO
Imports UsrRegister

''' <summary>clsApplicationSetting's INI settings, which the licence, the CCTV and the DVR code read
''' and write.</summary>
Public Class SettingTests
    <Fact>
    Public Sub WrittenKeyIsReadBack()
        Dim oSett As New clsApplicationSetting
        oSett.INIWrite("", "Tests_Setting", "Weighbridge_Name", "wb7")
        oSett.INIWrite("", "Tests_Setting", "Company_Name", "Pune पुणे")
        oSett.INIWrite("", "Tests_Setting", "Weighbridge_Name", "wb8")
        Assert.Equal("wb8", oSett.INIRead("", "Tests_Setting", "Weighbridge_Name", "wb1"))
        Assert.Equal("Pune पुणे", oSett.INIRead("", "Tests_Setting", "Company_Name"))
        Assert.Equal("wb1", oSett.INIRead("", "Tests_Setting", "Missing_Key", "wb1"))
    End Sub

    ''' <summary>In a file of its own, in a folder made for it: the section and key lists come
    ''' null-separated; a key is deleted, then a section with its keys.</summary>
    <Fact>
    Public Sub KeysAndSectionsAreListedAndDeleted()
        If Directory.Exists("Tests_Setting") Then Directory.Delete("Tests_Setting", True)
        Dim sFile As String = "Tests_Setting\Lists.ini"
        Dim oSett As New clsApplicationSetting
        oSett.INIWrite(sFile, "Tests_A", "Weighbridge_Name", "wb7")
        oSett.INIWrite(sFile, "Tests_A", "License_Type", "1")
        oSett.INIWrite(sFile, "Tests_B", "License_Type", "2")
        Assert.Equal("Tests_A" & vbNullChar & "Tests_B" & vbNullChar, oSett.INIRead(sFile))
        Assert.Equal("Weighbridge_Name" & vbNullChar & "License_Type" & vbNullChar, oSett.INIRead(sFile, "Tests_A"))

        oSett.INIDelete(sFile, "Tests_A", "Weighbridge_Name")
        Assert.Equal("License_Type" & vbNullChar, oSett.INIRead(sFile, "Tests_A"))
        Assert.Equal("wb1", oSett.INIRead(sFile, "Tests_A", "Weighbridge_Name", "wb1"))

        oSett.INIDelete(sFile, "Tests_A")
        Assert.Equal("Tests_B" & vbNullChar, oSett.INIRead(sFile))
        Assert.Equal("0", oSett.INIRead(sFile, "Tests_A", "License_Type", "0"))
        Assert.Equal("2", oSett.INIRead(sFile, "Tests_B", "License_Type", "0"))
    End Sub
End Class
