Imports System.Data.SqlClient
Imports CCTV_Utility

''' <summary>
''' CCTVUtility's database jobs against the SQL Server stand-in (stubs/SqlServer) on 127.0.0.1:1433,
''' reached through an IniAsset.xml that clsIniFile writes (Mode 1: user and password). Settings
''' made here are named "Test_..." and deleted after each test.
''' </summary>
Public Class DatabaseTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for every test, so this runs before each one. It writes the
    ''' settings file that Check_DataBase_Connection reads, then removes any Test_ rows left by an
    ''' earlier run, so each insert below starts with no row of that name.
    ''' </summary>
    Public Sub New()
        Assert.True(New clsIniFile().IniFileCreate("127.0.0.1", "sa", "sa", "1"))
        ' In LIKE an underscore matches any one character. Declaring '!' as the escape makes
        ' "Test_" literal; without it, names such as "Testx..." would be deleted too.
        Db("Delete From tblCompanySetting Where SettingName Like 'Test!_%' Escape '!'")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Db("Delete From tblCompanySetting Where SettingName Like 'Test!_%' Escape '!'")
        ' The constructor's IniFileCreate writes this file again before the next test.
        IO.File.Delete(sIniPath)
    End Sub

    ''' <summary>Runs one statement on CCD_DB apart from the code under test, values as @p0, @p1...</summary>
    Private Shared Function Db(ByVal sSql As String, ByVal ParamArray aValues() As Object) As DataTable
        ' This connection string is separate from ConStrComp, so the checks here do not depend on
        ' what the code under test sets. Fill opens and closes the connection itself, and Using
        ' disposes both objects.
        Using oCon As New SqlConnection("SERVER=127.0.0.1;UID=sa;PWD=sa;DATABASE=CCD_DB"), oAdp As New SqlDataAdapter(sSql, oCon)
            For i As Integer = 0 To aValues.Length - 1
                ' Names follow position: the first value becomes @p0, the second @p1, matching the
                ' placeholders in sSql. A statement with no values adds no parameters.
                oAdp.SelectCommand.Parameters.AddWithValue("@p" & i, aValues(i))
            Next
            Dim oTable As New DataTable
            ' Fill also runs Delete and Insert statements, returning an empty table; callers read
            ' the result only after a Select.
            oAdp.Fill(oTable)
            Return oTable
        End Using
    End Function

    <Fact>
    Public Sub DatabaseCheckReachesTheServerOfIniAsset()
        Using oAns As New DialogAnswerer
            Assert.True(Check_DataBase_Connection())
            ' ConStrComp must be built from the server, user and password that the constructor
            ' wrote, plus MainDB.
            Assert.Equal("SERVER=127.0.0.1;UID=sa;PWD=sa;DATABASE=CCD_DB", ConStrComp)
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub DatabaseCheckFailsWhenADatabaseIsMissing()
        Dim sMainDB As String = MainDB
        ' MainDB is shared state. The Finally puts it back, so a failed assert does not leave
        ' later tests pointed at a missing database.
        MainDB = "No_Such_Db"
        Try
            Using oAns As New DialogAnswerer
                Assert.False(Check_DataBase_Connection())
            End Using
        Finally
            MainDB = sMainDB
        End Try
    End Sub

    <Fact>
    Public Sub CompanySettingsAreLoaded()
        ' The row is stored under the current CoCode, so Fill_Global_Setting has to find it for
        ' this company.
        Db("Insert Into tblCompanySetting (SettingName, SettingValue, SettingType, CoCode, YearID, UserID, EntryDate) Values (@p0, @p1, 0, @p2, 1, 1, @p3)",
           "Test_Sender_Name", "Weighbridge", CoCode, Now.Date)
        Using oAns As New DialogAnswerer
            Assert.True(Check_DataBase_Connection())
            Fill_Global_Setting()
            Assert.Equal("Weighbridge", GetSettingValues("Test_Sender_Name", ""))
            ' A name with no row returns the default passed as the second argument.
            Assert.Equal("none", GetSettingValues("Test_Missing", "none"))
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub SavedSettingIsInsertedThenUpdated()
        Using oAns As New DialogAnswerer
            Assert.True(Check_DataBase_Connection())
            ' No row of this name exists yet, so the first save inserts one.
            Save_Setting_Value("Test_Photo_Path", "/tmp/a")
            Assert.Equal("/tmp/a", Db("Select SettingValue From tblCompanySetting Where SettingName = @p0", "Test_Photo_Path").Rows(0)(0))
            Save_Setting_Value("Test_Photo_Path", "/tmp/b")
            ' The second save updates the existing row: exactly one row remains, with the new
            ' value and today's EntryDate.
            Dim oRows As DataRowCollection = Db("Select SettingValue, EntryDate From tblCompanySetting Where SettingName = @p0", "Test_Photo_Path").Rows
            Assert.Equal(1, oRows.Count)
            Assert.Equal("/tmp/b", oRows(0)(0))
            Assert.Equal(Now.Date, oRows(0)(1))
            ' Another company's setting of the same name is its own.
            Db("Insert Into tblCompanySetting (SettingName, SettingValue, SettingType, CoCode, YearID, UserID, EntryDate) Values (@p0, @p1, 0, @p2, 1, 1, @p3)",
               "Test_Sender_Name", "Other", CoCode + 1, Now.Date)
            ' Test_Sender_Name has no row for CoCode yet, so this save inserts one. The two
            ' asserts then show the CoCode + 1 row was neither matched nor changed.
            Save_Setting_Value("Test_Sender_Name", "Weighbridge")
            Assert.Equal("Weighbridge", Db("Select SettingValue From tblCompanySetting Where SettingName = @p0 And CoCode = @p1", "Test_Sender_Name", CoCode).Rows(0)(0))
            Assert.Equal("Other", Db("Select SettingValue From tblCompanySetting Where SettingName = @p0 And CoCode = @p1", "Test_Sender_Name", CoCode + 1).Rows(0)(0))
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    ''' <summary>A key that can't be had from the server is shown, and the key is 0.</summary>
    <Fact>
    Public Sub UnreachableServerGivesKeyZero()
        Using oAns As New DialogAnswerer
            Assert.True(Check_DataBase_Connection())
            ' No server listens on port 1.
            ConStrComp = "SERVER=127.0.0.1,1;UID=sa;PWD=sa;DATABASE=CCD_DB;Connect Timeout=1"
            ' On failure GetKey returns 0, and the dialog it shows contains "GetKey".
            Assert.Equal(0L, GetKey("GetKey"))
            Assert.True(oAns.Showed("GetKey"))
        End Using
    End Sub
End Class
