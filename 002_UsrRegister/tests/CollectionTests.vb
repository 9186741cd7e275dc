Imports System.IO
Imports UsrRegister

''' <summary>The keyed collections that the weighbridge program keeps its forms in.</summary>
Public Class CollectionTests
    ''' <summary>
    ''' The expected order follows from each insert: Weighment alone, then Master before it, then
    ''' Report after Master, then the unkeyed item at the end. That gives Master, Report, Weighment,
    ''' Unkeyed at positions 1 to 4.
    ''' </summary>
    <Fact>
    Public Sub CollectionClassKeepsItemsByKeyAndPosition()
        Dim oCol As New CollectionClass
        oCol.Add("Weighment", "frmWeighment")
        oCol.Add("Master", "frmMaster", Before:="frmWeighment")
        oCol.Add("Report", "frmReport", After:="frmMaster")
        oCol.Add("Unkeyed")
        Assert.Equal(4, oCol.Count)
        Assert.Equal({"Master", "Report", "Weighment", "Unkeyed"},
                     {oCol.Item(1), oCol.Item(2), oCol.Item(3), oCol.Item(4)})
        ' FormItem accepts a key. An unknown key through Item, or a position past Count through
        ' FormItem, reads back Nothing rather than throwing.
        Assert.Equal("Report", oCol.FormItem("frmReport"))
        Assert.Null(oCol.Item("frmMissing"))
        Assert.Null(oCol.FormItem(9))
        ' A key already in the collection is refused with ArgumentException, and nothing is added.
        Assert.Throws(Of ArgumentException)(Sub() oCol.Add("Again", "frmMaster"))

        ' Removing by key leaves Report, Weighment, Unkeyed. Removing position 1 then leaves
        ' Weighment, Unkeyed.
        oCol.Remove("frmMaster")
        oCol.Remove(1)
        Assert.Equal(2, oCol.Count)
        Assert.Equal("Weighment", oCol.Item(1))
        ' Removing a key that isn't there shows one message box, which the answerer records and
        ' closes. Count is unchanged.
        Using oAns As New DialogAnswerer()
            oCol.Remove("frmMissing")
            Assert.Equal(1, oAns.Seen.Count)
        End Using
        Assert.Equal(2, oCol.Count)

        oCol.Clear()
        Assert.Equal(0, oCol.Count)
    End Sub

    <Fact>
    Public Sub FormCollectionKeepsFormsByKeyAndPositionAndEnumerates()
        ' Before:=1 is a position and After:="frmMaster" is a key, so both forms of anchor are
        ' exercised. The result is Master, Report, Weighment.
        Using oWeighment As New Form, oMaster As New Form, oReport As New Form
            Dim oCol As New clsFormCollection
            oCol.Add(oWeighment, "frmWeighment")
            oCol.Add(oMaster, "frmMaster", Before:=1)
            oCol.Add(oReport, "frmReport", After:="frmMaster")
            Assert.Equal(3, oCol.Count)
            ' The default indexer takes either a 1-based position or a key, like FormItem.
            Assert.Same(oMaster, oCol(1))
            Assert.Same(oReport, oCol.FormItem(2))
            Assert.Same(oWeighment, oCol("frmWeighment"))
            Assert.Null(oCol("frmMissing"))
            Assert.Null(oCol.FormItem(4))
            Dim oSeen As New List(Of Object)
            ' Enumeration yields the forms in positional order, not in the order they were added.
            For Each oForm As Object In oCol
                oSeen.Add(oForm)
            Next
            Assert.Equal(New Object() {oMaster, oReport, oWeighment}, oSeen)

            oCol.Remove("frmReport")
            Assert.Null(oCol.FormItem("frmReport"))
            Using oAns As New DialogAnswerer()
                ' Position 7 is past Count 2, so the removal shows one message box and removes
                ' nothing.
                oCol.Remove(7)
                Assert.Equal(1, oAns.Seen.Count)
            End Using
            Assert.Equal(2, oCol.Count)

            oCol.Clear()
            Assert.Equal(0, oCol.Count)
        End Using
    End Sub

    ''' <summary>Past 31/12/2021 (read day-first) the field's name and control are withheld.</summary>
    <Fact>
    Public Sub ExpiredFieldHidesNameAndControl()
        ' With Expire_Check true, pFldName and pControlNm read back empty and Nothing despite the
        ' initializer, while pTblName keeps its value.
        Assert.True(New ClsExpire().Expire_Check())
        Using oText As New TextBox
            Dim oFld As New clsFieldProparty With {.pFldName = "VehicleNo", .pControlNm = oText, .pTblName = "tblWeighment"}
            Assert.Equal("", oFld.pFldName)
            Assert.Null(oFld.pControlNm)
            Assert.Equal("tblWeighment", oFld.pTblName)
        End Using
    End Sub
End Class

''' <summary>UsrRegister's error log beside the program and its XML settings file.</summary>
Public Class ErrorLogIniFileTests
    <Fact>
    Public Sub ErrorLogEntryIsReadBack()
        ErrorLogWrite("Save_Weighment", "frmWeighment", "Weight not read", "UsrRegister", RaiseError:=False)
        ' The month is not zero-padded, so March writes to Log-3-<year>.txt beside the program.
        Dim sLog As String = File.ReadAllText(Application.StartupPath & "\ErrorLog\Log-" & Now.Month & "-" & Now.Year & ".txt")
        ' The log accumulates entries, so only the text from the last " Log Entry : " onward is
        ' checked.
        Dim sEntry As String = sLog.Substring(sLog.LastIndexOf(" Log Entry : "))
        Assert.Contains(" Form Name : frmWeighment ", sEntry)
        Assert.Contains(" Procedure Name : Save_Weighment ", sEntry)
        Assert.Contains(" Msg : Weight not read ", sEntry)
        ' The source argument "UsrRegister" is expected to appear in the entry as "USER DLL".
        Assert.Contains(" From : USER DLL ", sEntry)
    End Sub

    ''' <summary>A log file that another holder keeps locked is shown once, not logged again.</summary>
    <Fact>
    Public Sub LockedErrorLogIsShownOnce()
        Dim sLog As String = Application.StartupPath & "\ErrorLog\Log-" & Now.Month & "-" & Now.Year & ".txt"
        ' This first write makes sure the month's file exists, so FileMode.Open below can lock it.
        Assert.True(ErrorLogWrite("Save_Weighment", RaiseError:=False))
        ' FileShare.None keeps ErrorLogWrite from opening the file. It then returns False and
        ' shows one message box instead of writing.
        Using oLock As New FileStream(sLog, FileMode.Open, FileAccess.ReadWrite, FileShare.None), oAns As New DialogAnswerer
            Assert.False(ErrorLogWrite("Save_Weighment", "frmWeighment", "Weight not read"))
            Assert.Equal(1, oAns.Seen.Count)
        End Using
    End Sub

    <Fact>
    Public Sub CreatedFileIsReadBackAndUpdated()
        Dim sPath As String = Path.GetTempFileName()
        Dim oIni As New clsIniFile
        ' The last two arguments come back as DataBase_Type 2 and Application_Initialize 1.
        Assert.True(oIni.IniFileCreate("127.0.0.1", "sa", "pw", "1", sPath, "Main_Db", "main.mdb", "comp.mdb", 1, 2))
        ' The XPath "/System/Server" picks the node whose text is replaced by the new server
        ' address.
        Assert.True(oIni.IniUpdate("10.0.0.5", "/System/Server", sPath))
        Assert.True(oIni.iniFileRead(sPath))
        Assert.Equal({"10.0.0.5", "Main_Db", "sa", "pw", "1", "main.mdb", "comp.mdb"},
                     {oIni.Server_Name, oIni.Main_DataBase, oIni.User_Name, oIni.Password, oIni.Mode, oIni.Access_Main_Db_Path, oIni.Access_Db_Path})
        Assert.Equal(2, oIni.DataBase_Type)
        Assert.Equal(1, oIni.Application_Initialize)
        File.Delete(sPath)
    End Sub

    ''' <summary>Children are read by position, whatever their names; too few fail.</summary>
    <Fact>
    Public Sub ReadGoesByPositionAndFailsOnMissingOrShortFile()
        Dim sPath As String = Path.GetTempFileName()
        ' The children are named a to j, yet the first still reads as Server_Name and the tenth as
        ' Application_Initialize.
        File.WriteAllText(sPath, "<System><a>srv</a><b>db</b><c>u</c><d>p</d><e>2</e><f>1</f><g>0</g><h/><i/><j>3</j></System>")
        Dim oIni As New clsIniFile
        Assert.True(oIni.iniFileRead(sPath))
        Assert.Equal("srv", oIni.Server_Name)
        Assert.Equal(3, oIni.Application_Initialize)

        Assert.False(oIni.iniFileRead(sPath & ".missing"))
        ' Two children are too few for the ten that are read, so iniFileRead returns False.
        File.WriteAllText(sPath, "<System><Server>srv</Server><DataBase>db</DataBase></System>")
        Assert.False(oIni.iniFileRead(sPath))
        File.Delete(sPath)
    End Sub
End Class
