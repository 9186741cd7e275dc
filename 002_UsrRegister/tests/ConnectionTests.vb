Imports System.Data.SqlClient
Imports UsrRegister

''' <summary>
''' clsConnection's and clsUser's SQL Server jobs, against the SQL Server stand-in (stubs/SqlServer)
''' listening on 127.0.0.1:1433 with WehingDB built from 002_UsrRegister/src/Schema. Rights rows made
''' here have user codes from 9000 up and are deleted after each test.
''' </summary>
Public Class ConnectionTests
    Implements IDisposable

    ''' <summary>
    ''' Only Db uses ConStr, so setup and checks reach WehingDB through SqlClient directly, apart
    ''' from the connection strings clsConnection holds.
    ''' </summary>
    Private Const ConStr As String = "SERVER=127.0.0.1;UID=sa;PWD=sa;DATABASE=WehingDB"
    ''' <summary>No server listens on port 1.</summary>
    Private Const NoServer As String = "SERVER=127.0.0.1,1;UID=sa;PWD=sa;DATABASE=WehingDB;Connect Timeout=1"

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from these shared connection
    ''' strings and two fresh rights rows.
    ''' </summary>
    Public Sub New()
        pDataBase_Type = clsConnection.DataBase_Type.SQL_Server
        ' The shared methods of clsConnection read these strings. ConStrMaster is the one the
        ' DB.Mater choice uses below.
        clsConnection.ConStrComp = clsConnection.GetConnectionString("127.0.0.1", "sa", "sa", "WehingDB", 1)
        clsConnection.ConStrSys = clsConnection.ConStrComp
        clsConnection.ConStrMaster = clsConnection.GetConnectionString("127.0.0.1", "sa", "sa", "Master", 1)
        ' Deleting first means rows left behind by an interrupted earlier run can't change the
        ' counts the tests expect.
        Db("Delete From tblUserRight Where UsrRightUsrCode >= 9000")
        ' The values after user code and form key fill RightAdd, RightEdit, RightDelete, RightView
        ' in that order. Form 1 gets True, False, True, False, and form 2 the reverse.
        Db("Insert Into tblUserRight Values (@p0, 1, @p1, @p2, @p1, @p2)", 9001, True, False)
        Db("Insert Into tblUserRight Values (@p0, 2, @p1, @p2, @p1, @p2)", 9001, False, True)
    End Sub

    ''' <summary>
    ''' This cleanup runs after every test, including ones whose asserts fail.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Db("Delete From tblUserRight Where UsrRightUsrCode >= 9000")
    End Sub

    ''' <summary>Runs one statement on WehingDB apart from the code under test, values as @p0, @p1...</summary>
    Private Shared Function Db(ByVal sSql As String, ByVal ParamArray aValues() As Object) As DataTable
        ' Values bind by position: aValues(0) becomes @p0, aValues(1) becomes @p1.
        Using oCon As New SqlConnection(ConStr), oAdp As New SqlDataAdapter(sSql, oCon)
            For i As Integer = 0 To aValues.Length - 1
                oAdp.SelectCommand.Parameters.AddWithValue("@p" & i, aValues(i))
            Next
            Dim oTable As New DataTable
            ' Fill also runs statements that return no rows, such as Insert or Delete, leaving the
            ' table empty.
            oAdp.Fill(oTable)
            Return oTable
        End Using
    End Function

    <Fact>
    Public Sub FillDataSetReadsRows()
        Using oAns As New DialogAnswerer
            Dim oTable As DataTable = clsConnection.FillDataSet(" Select FormKey, RightAdd From tblUserRight Where UsrRightUsrCode = 9001 Order By FormKey").Tables(0)
            Assert.Equal(2, oTable.Rows.Count)
            ' Order By FormKey makes row index 1 the form 2 row.
            Assert.Equal(2, CInt(oTable.Rows(1)("FormKey")))
            Assert.True(CBool(oTable.Rows(0)("RightAdd")))
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub FillDataTableFillsTheNamedTable()
        Using oAns As New DialogAnswerer
            Dim oDs As New DataSet
            clsConnection.FillDataTable(" Select * From tblUserRight Where UsrRightUsrCode = 9001", "tbl", oDs)
            ' DB.Mater sends this query to ConStrMaster. Master's SysDatabases lists WehingDB
            ' exactly once.
            clsConnection.FillDataTable("Select * from SysDatabases Where name='WehingDB'", "db", oDs, clsConnection.DB.Mater)
            Assert.Equal(2, oDs.Tables("tbl").Rows.Count)
            Assert.Equal(1, oDs.Tables("db").Rows.Count)
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub ExicuteNoneQueryCommits()
        Using oAns As New DialogAnswerer
            ' The row is read back through a separate connection, which shows the insert was
            ' committed, not just run.
            Assert.True(clsConnection.ExicuteNoneQuery(" Insert Into tblUserRight Values (9002, 1, 1, 1, 1, 1)"))
            Assert.Equal(1, Db("Select * From tblUserRight Where UsrRightUsrCode = 9002").Rows.Count)
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub ExicuteNoneQuery_ParaStoresBinaryParameters()
        ' Finally drops the table even when an assert fails, so the next run can create it again.
        Db("Create Table tblTestImage (Img1 VARBINARY, Img2 VARBINARY, Img3 VARBINARY, Img4 VARBINARY)")
        Try
            Using oAns As New DialogAnswerer
                ' The four arrays fill @P1 to @P4 in order. The fourth lands in Img4 with its zero
                ' byte kept.
                Assert.True(clsConnection.ExicuteNoneQuery_Para(" Insert Into tblTestImage Values (@P1, @P2, @P3, @P4)",
                                                                New Byte() {1, 2}, New Byte() {3}, New Byte() {0}, New Byte() {255, 0, 7}))
                Dim oRow As DataRow = Db("Select * From tblTestImage").Rows(0)
                Assert.Equal(New Byte() {1, 2}, oRow("Img1"))
                Assert.Equal(New Byte() {255, 0, 7}, oRow("Img4"))
                Assert.Empty(oAns.Seen)
            End Using
        Finally
            Db("Drop Table tblTestImage")
        End Try
    End Sub

    <Fact>
    Public Sub ExicuteNoneQueryWithoutTransectionWrites()
        Using oAns As New DialogAnswerer
            ' The update matches both 9001 rows, so both read back with RightView 1.
            Assert.True(clsConnection.ExicuteNoneQueryWithoutTransection(" Update tblUserRight Set RightView = 1 Where UsrRightUsrCode = 9001"))
            Assert.Equal(2, Db("Select * From tblUserRight Where UsrRightUsrCode = 9001 And RightView = 1").Rows.Count)
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub RecordExistCounts()
        Using oAns As New DialogAnswerer
            ' RecordExist returns the Count(*) value itself, here the two 9001 rows.
            Assert.Equal(2, clsConnection.RecordExist(" Select count(*) From tblUserRight Where UsrRightUsrCode = 9001"))
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub ExecuteScalarReturnsTheFirstValue()
        Using oAns As New DialogAnswerer
            Assert.Equal(2, clsConnection.ExecuteScalar(" Select Max(FormKey) From tblUserRight Where UsrRightUsrCode = 9001"))
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub ExecuteReaderReadsRows()
        Using oAns As New DialogAnswerer
            ' ExecuteReader hands back an open reader, and the Using disposes it. The two rows are
            ' FormKey 1 then 2, and the third Read returns False.
            Using oReader As SqlDataReader = clsConnection.ExecuteReader(" Select FormKey From tblUserRight Where UsrRightUsrCode = 9001 Order By FormKey")
                Assert.True(oReader.Read())
                Assert.Equal(1, oReader.GetInt32(0))
                Assert.True(oReader.Read())
                Assert.False(oReader.Read())
            End Using
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub CheckConnectionReachesTheServer()
        Using oAns As New DialogAnswerer
            Assert.True(clsConnection.CheckConnection(clsConnection.ConStrComp))
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub GetMaxCodeIsOnePastTheHighest()
        Using oAns As New DialogAnswerer
            ' The highest FormKey among the 9001 rows is 2, so the next code is 3.
            Assert.Equal(3, clsConnection.GetMaxCode("FormKey", "tblUserRight", "UsrRightUsrCode = 9001"))
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub GetCode2NameReadsTheFirstValue()
        Using oAns As New DialogAnswerer
            ' Only form 2 has RightEdit 1, so the first value comes back as the string "2".
            Assert.Equal("2", clsConnection.GetCode2Name(" Select FormKey From tblUserRight Where UsrRightUsrCode = 9001 And RightEdit = 1"))
            ' Max over no rows yields NULL, so the third argument "none" is returned instead.
            Assert.Equal("none", clsConnection.GetCode2Name(" Select Max(FormKey) From tblUserRight Where UsrRightUsrCode = 9999", , "none"))
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub FillComboBindsTheRows()
        Using oAns As New DialogAnswerer, oForm As New Form, oCmb As New ComboBox
            oForm.Controls.Add(oCmb)
            ' FormKey is shown and RightEdit is the value. The first row (form 1) is selected, and
            ' its RightEdit is False.
            clsConnection.FillCombo(oCmb, "tblUserRight", "FormKey", "RightEdit", "UsrRightUsrCode = 9001")
            Assert.Equal(2, oCmb.Items.Count)
            Assert.Equal(0, oCmb.SelectedIndex)
            Assert.False(CBool(oCmb.SelectedValue))
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub FillComboManualyAddsTheGivenItems()
        Using oAns As New DialogAnswerer, oCmb As New ComboBox
            ' The 9001 rows give names "1" and "2", each with Id 9001. The extra pair then adds
            ' "All" with Id -1 after them.
            clsConnection.FillComboManualy(oCmb, "tblUserRight", "FormKey", "UsrRightUsrCode", "UsrRightUsrCode = 9001", {{"All", "-1"}})
            Dim oItems As ArrayList = oCmb.DataSource
            Assert.Equal({"1", "2", "All"}, oItems.Cast(Of StructureCombo).Select(Function(o) o.Name))
            Assert.Equal({9001, 9001, -1}, oItems.Cast(Of StructureCombo).Select(Function(o) o.Id))
            ' A row whose shown column is NULL is left out.
            Db("Insert Into tblUserRight (UsrRightUsrCode, FormKey) Values (@p0, 3)", 9001)
            ' Here FormKey becomes the Id, so the rows left after the NULL RightView row is
            ' dropped read back as Ids 1 and 2.
            clsConnection.FillComboManualy(oCmb, "tblUserRight", "RightView", "FormKey", "UsrRightUsrCode = 9001")
            Assert.Equal({1, 2}, CType(oCmb.DataSource, ArrayList).Cast(Of StructureCombo).Select(Function(o) o.Id))
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub GetKeyGivesTheNextKeptKey()
        Using oAns As New DialogAnswerer
            ' Each call hands out one more than the previous, and tblKey's iKey holds the value
            ' last handed out.
            Dim lKey As Long = clsConnection.GetKey("GetKey")
            Assert.Equal(lKey + 1, clsConnection.GetKey("GetKey"))
            Assert.Equal(lKey + 1, CLng(Db("Select iKey From tblKey").Rows(0)(0)))
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub GetMax_Ticket_NoIsOnePastTheLastSlip()
        ' This slip guarantees Max(Ticket_No) is not NULL, so the expected value is that maximum
        ' plus one.
        Db("Insert Into tblSlip (CoCode, YearID, UserID) Values (@p0, @p0, @p0)", 1)
        Using oAns As New DialogAnswerer
            Assert.Equal(CInt(Db("Select Max(Ticket_No) From tblSlip").Rows(0)(0)) + 1, clsConnection.GetMax_Ticket_No("Ticket_No", "tblSlip"))
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub Get_Max_Slip_Ticket_NoAddsSlipsWithGrowingNumbers()
        ' Get_Max_Slip_Ticket_No reads these shared values. Row 612 shows the new slip carries
        ' CoCode 3, YearID 4, UserID 9005.
        CoCode = 3 : YearID = 4 : UserID = 9005
        Using oAns As New DialogAnswerer
            Dim iFirst As Integer = clsConnection.Get_Max_Slip_Ticket_No()
            Dim iSecond As Integer = clsConnection.Get_Max_Slip_Ticket_No()
            ' Each call adds a slip, so the second number exceeds the first.
            Assert.True(iSecond > iFirst)
            Dim oSlip As DataRow = Db("Select CoCode, YearID, UserID From tblSlip Where Ticket_No = @p0", iSecond).Rows(0)
            Assert.Equal({3, 4, 9005}, oSlip.ItemArray.Select(Function(o) CInt(o)))
            Assert.Empty(oAns.Seen)
        End Using
        ' CoCode and YearID are shared, so they are set back to 1 for the tests that follow.
        CoCode = 1 : YearID = 1
    End Sub

    <Fact>
    Public Sub Excute_SPRunsTheProcedure()
        Using oAns As New DialogAnswerer
            ' GetTicket_No reports through the output parameter @Val. The expected value is the
            ' current maximum ticket plus one, or 1 on an empty table.
            Dim oCmd As New SqlCommand("GetTicket_No") With {.CommandType = CommandType.StoredProcedure}
            oCmd.Parameters.Add("@Val", SqlDbType.Int).Direction = ParameterDirection.Output
            Assert.True(clsConnection.Excute_SP(oCmd))
            Assert.Equal(CInt(Db("Select IfNull(Max(Ticket_No), 0) From tblSlip").Rows(0)(0)) + 1, oCmd.Parameters("@Val").Value)
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub DataConnectionOpensAndCloses()
        Using oAns As New DialogAnswerer
            ' DataCon is a shared connection that stays open between OpenDataConnection and
            ' CloseDataConnection.
            Assert.True(clsConnection.OpenDataConnection())
            Assert.Equal(ConnectionState.Open, clsConnection.DataCon.State)
            clsConnection.CloseDataConnection()
            Assert.Equal(ConnectionState.Closed, clsConnection.DataCon.State)
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    ''' <summary>Errors are shown as the code shows them, and a failed statement leaves nothing behind.</summary>
    <Fact>
    Public Sub FailuresAreShownAndRolledBack()
        ' One answerer covers three failures: the rolled-back insert, the missing table, and the
        ' unreachable server. Row 653 counts those three message boxes.
        Using oAns As New DialogAnswerer
            ' The second insert breaks FormKey's NOT NULL after the first has run; both are undone.
            Assert.False(clsConnection.ExicuteNoneQuery(" Insert Into tblUserRight Values (9003, 1, 1, 1, 1, 1); Insert Into tblUserRight (UsrRightUsrCode) Values (9003)"))
            Assert.True(oAns.Showed("NOT NULL constraint failed"))
            Assert.Equal(0, Db("Select * From tblUserRight Where UsrRightUsrCode = 9003").Rows.Count)
            ' A failed fill gives back a DataSet with no tables rather than throwing.
            Assert.Equal(0, clsConnection.FillDataSet(" Select * From tblMissing").Tables.Count)
            Assert.True(oAns.Showed("no such table: tblMissing"))
            ' No server listens on port 1.
            Assert.False(clsConnection.CheckConnection("SERVER=127.0.0.1,1;UID=sa;PWD=sa;DATABASE=WehingDB;Connect Timeout=1"))
            Assert.Equal(3, oAns.Seen.Count)
            ' The rollback left no 9003 row, so the default "none" comes back.
            Assert.Equal("none", clsConnection.GetCode2Name(" Select FormKey From tblUserRight Where UsrRightUsrCode = 9003", , "none"))
        End Using
    End Sub

    ''' <summary>A server out of reach is shown, and the jobs answer as for a failed statement.</summary>
    <Fact>
    Public Sub UnreachableServerGivesFalseOrMinusOne()
        ' The constructor of the next test's instance sets ConStrComp again, so this change stays
        ' within this test.
        clsConnection.ConStrComp = NoServer
        Using oAns As New DialogAnswerer
            Assert.False(clsConnection.ExicuteNoneQuery(" Delete From tblUserRight Where UsrRightUsrCode = 9001"))
            Assert.False(clsConnection.ExicuteNoneQuery_Para(" Delete From tblUserRight Where UsrRightUsrCode = 9001", {1}, {2}, {3}, {4}))
            ' RecordExist reports a failed connection as -1, and each of the three calls shows one
            ' message box.
            Assert.Equal(-1, clsConnection.RecordExist(" Select count(*) From tblUserRight"))
            Assert.Equal(3, oAns.Seen.Count)
        End Using
    End Sub

    <Fact>
    Public Sub UserRightsComeFromTheUsersRow()
        ' GetUserRight sets these shared toolstrip buttons from the loaded rights. TLAdd follows
        ' RightAdd (True for form 1), while TLExit is expected to stay disabled.
        Dim oAdd As New ToolStripButton With {.Name = "TLAdd", .Enabled = False}
        Dim oExit As New ToolStripButton With {.Name = "TLExit", .Enabled = False}
        iMDI_ToolStrip.Items.Clear()
        iMDI_ToolStrip.Items.AddRange({oAdd, oExit})
        ' With iUserType 1, the rights come from the user's rows. Row 692 shows type 0 grants all
        ' four regardless.
        UserID = 9001 : iUserType = 1
        Dim oUser As New clsUser
        ' Fill_User_Right_Data_Set loads the user's rows and has to run before GetUserRight can
        ' find form 1's rights.
        oUser.Fill_User_Right_Data_Set()
        oUser.GetUserRight(1)
        Assert.Equal({True, False, True, False}, {RightAdd, RightEdit, RightDelete, RightView})
        Assert.True(oAdd.Enabled)
        Assert.False(oExit.Enabled)
    End Sub

    <Fact>
    Public Sub UserRightsWithoutARowOrForUserTypeZero()
        ' User 9004 has no rights rows, so every right reads False.
        UserID = 9004 : iUserType = 1
        Dim oUser As New clsUser
        oUser.Fill_User_Right_Data_Set()
        oUser.GetUserRight(1)
        Assert.Equal({False, False, False, False}, {RightAdd, RightEdit, RightDelete, RightView})
        iUserType = 0
        oUser.GetUserRight(1)
        Assert.Equal({True, True, True, True}, {RightAdd, RightEdit, RightDelete, RightView})
    End Sub

    ''' <summary>Rights that aren't loaded are none, not the earlier form's.</summary>
    <Fact>
    Public Sub UserRightsNotLoadedAreNone()
        UserID = 9001 : iUserType = 1
        Dim oUser As New clsUser
        oUser.Fill_User_Right_Data_Set()
        oUser.GetUserRight(1)
        Assert.True(RightAdd)
        ' A fresh clsUser that was never filled resets the shared flags to False, instead of
        ' keeping the values from the previous call.
        Call New clsUser().GetUserRight(1)
        Assert.Equal({False, False, False, False}, {RightAdd, RightEdit, RightDelete, RightView})
    End Sub
End Class
