Imports System.Data.SqlClient
Imports UtilityModule
''' <summary>
''' Wraps SQL Server access for the rest of the program through one shared connection, Con, which
''' every query helper reuses. Each helper closes Con if it is open and points it at the master,
''' system or company connection string according to ConType. It then runs the text or command, logs
''' any failure through ErrorLogWrite and returns a fallback value instead of throwing. Con, Cmd,
''' Adp, TmpDs and bTran are module fields shared by all helpers, so a reader from ExecuteReader
''' must be finished before any other helper runs, because that helper closes Con first. DataCon is
''' a second connection whose open and close the caller controls through OpenDataConnection and
''' CloseDataConnection. Company settings are read from the in-memory DsGlobalMaster table and
''' written back by counting matching rows and then updating or inserting.
''' </summary>
Module ModConnection

    ''' <summary>
    ''' Every helper reassigns its ConnectionString before use, which SqlConnection only allows
    ''' while the connection is closed.
    ''' </summary>
    Private Con As New SqlConnection
    ''' <summary>
    ''' Kept apart from Con so that probing a connection string in CheckConnection leaves the shared
    ''' connection untouched.
    ''' </summary>
    Private ConTest As SqlConnection

    Public DataCon As New SqlConnection

    ''' <summary>
    ''' Set only while ExicuteNoneQuery or RecordExist is running and reset to Nothing in their
    ''' Finally blocks. A later Catch therefore sees Nothing when its own transaction never started.
    ''' </summary>
    Private bTran As SqlTransaction

    ''' <summary>
    ''' Picked by ConType in each helper. ConStrMaster is also overwritten by CheckServerExist and
    ''' CheckDatabaseExist.
    ''' </summary>
    Public ConStrSys As String
    Public ConStrComp As String
    Public ConStrMaster As String

    Private TmpDs As DataSet
    Private Adp As SqlDataAdapter
    Private Cmd As SqlCommand
    Public DataTransection As SqlTransaction
    Public DataCmd As SqlCommand

    ''' <summary>
    ''' Returns a new DataSet with the query's results. On failure it shows the message, logs it and
    ''' returns Nothing, because the Catch has no Return.
    ''' </summary>
    Public Function FillDataSet(ByVal sStr As String, Optional ByVal ConType As Integer = DB.Comp) As DataSet
        Try
            ' Closing first is required because the connection string cannot be changed on an open
            ' connection.
            If Con.State = ConnectionState.Open Then
                Con.Close()
            End If

            ' Any ConType other than DB.Mater or DB.Sys falls through to the company string.
            If ConType = DB.Mater Then
                Con.ConnectionString = ConStrMaster
            ElseIf ConType = DB.Sys Then
                Con.ConnectionString = ConStrSys
            Else
                Con.ConnectionString = ConStrComp
            End If

            TmpDs = New DataSet
            Cmd = New SqlCommand(sStr, Con)

            Adp = New SqlDataAdapter(Cmd)
            ' Con is closed here, so Fill opens it for the read and closes it again afterwards.
            Adp.Fill(TmpDs)
            Return TmpDs
        Catch ex As Exception
            ' Unlike the other query helpers in this module, this one also shows the error to the
            ' user.
            MsgBox(ex.Message)
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex.Message, sStr, BtMsgType.BtError)
        Finally
            ' The Finally runs after the Return as well, so the shared fields are cleared on both
            ' paths.
            Cmd = Nothing
            Adp = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fills the caller's DataSet instead of creating one and returns that same object, or Nothing
    ''' on any failure, including a Nothing Ds.
    ''' </summary>
    Public Function FillDataTable(ByVal sStr As String, Optional ByVal TblNm As String = "", Optional ByVal Ds As DataSet = Nothing, Optional ByVal ConType As Integer = DB.Comp) As DataSet
        Try
            If Con.State = ConnectionState.Open Then
                Con.Close()
            End If

            If ConType = DB.Mater Then
                Con.ConnectionString = ConStrMaster
            ElseIf ConType = DB.Sys Then
                Con.ConnectionString = ConStrSys
            Else
                Con.ConnectionString = ConStrComp
            End If

            Cmd = New SqlCommand(sStr, Con)
            Adp = New SqlDataAdapter(Cmd)

            ' With no name, Fill uses its default table name. With a name such as "tblCompany",
            ' the rows land in Ds.Tables("tblCompany").
            If TblNm = "" Then
                Adp.Fill(Ds)
            Else
                Adp.Fill(Ds, TblNm)
            End If
            Return Ds
        Catch ex As Exception
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex.Message, sStr, BtMsgType.BtError)
        Finally
            Cmd = Nothing
            Adp = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs sStr inside an explicit transaction and returns True only after the commit. If any
    ''' statement in the batch fails, the Catch rolls back the whole batch and the result stays
    ''' False.
    ''' </summary>
    Public Function ExicuteNoneQuery(ByVal sStr As String, Optional ByVal ConType As Integer = DB.Comp) As Boolean
        Try
            ExicuteNoneQuery = False

            If Con.State = ConnectionState.Open Then
                Con.Close()
            End If

            If ConType = DB.Mater Then
                Con.ConnectionString = ConStrMaster
            ElseIf ConType = DB.Sys Then
                Con.ConnectionString = ConStrSys
            Else
                Con.ConnectionString = ConStrComp
            End If

            Con.Open()
            bTran = Con.BeginTransaction
            Cmd = New SqlCommand(sStr, Con)
            Cmd.CommandType = CommandType.Text

            ' A command on a connection with a pending local transaction must carry that
            ' transaction, or ExecuteNonQuery throws.
            Cmd.Transaction = bTran
            Cmd.ExecuteNonQuery()

            bTran.Commit()
            Con.Close()
            ExicuteNoneQuery = True

        Catch ex As Exception
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex.Message, sStr, BtMsgType.BtError, True)
            ' bTran is still Nothing when Open or BeginTransaction failed, so the rollback is
            ' skipped in that case.
            If Not bTran Is Nothing Then bTran.Rollback()
        Finally
            Cmd = Nothing
            bTran = Nothing

            If Con.State = ConnectionState.Open Then
                Con.Close()
            End If

        End Try
    End Function

    ''' <summary>
    ''' Each statement commits on its own here. If a batch fails partway, the statements before the
    ''' failure stay applied.
    ''' </summary>
    Public Function ExicuteNoneQueryWithoutTransection(ByVal sStr As String, Optional ByVal ConType As Integer = DB.Comp) As Boolean

        Try
            ExicuteNoneQueryWithoutTransection = False

            If Con.State = ConnectionState.Open Then
                Con.Close()
            End If

            If ConType = DB.Mater Then
                Con.ConnectionString = ConStrMaster
            ElseIf ConType = DB.Sys Then
                Con.ConnectionString = ConStrSys
            Else
                Con.ConnectionString = ConStrComp
            End If

            Con.Open()

            Cmd = New SqlCommand(sStr, Con)
            Cmd.CommandType = CommandType.Text

            Cmd.ExecuteNonQuery()
            Con.Close()
            ExicuteNoneQueryWithoutTransection = True

        Catch ex As Exception
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex.Message, sStr, BtMsgType.BtError, True)
        Finally
            Cmd = Nothing
            bTran = Nothing

            If Con.State = ConnectionState.Open Then
                Con.Close()
            End If

        End Try
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as an Integer, or -1 on failure. For "Select
    ''' count(*)…" matching three rows it returns 3. When the query returns no row, ExecuteScalar
    ''' gives Nothing, which converts to 0, while a NULL or non-numeric value fails conversion and
    ''' yields -1.
    ''' </summary>
    Public Function RecordExist(ByVal sStr As String, Optional ByVal ConType As Integer = DB.Comp) As Integer
        Dim iResult As Integer = 0
        Try
            If Con.State = ConnectionState.Open Then
                Con.Close()
            End If
            If ConType = DB.Mater Then
                Con.ConnectionString = ConStrMaster
            ElseIf ConType = DB.Sys Then
                Con.ConnectionString = ConStrSys
            Else
                Con.ConnectionString = ConStrComp
            End If

            Cmd = New SqlCommand(sStr, Con)
            Cmd.CommandType = CommandType.Text
            Con.Open()
            bTran = Con.BeginTransaction
            Cmd.Transaction = bTran
            iResult = Cmd.ExecuteScalar
            bTran.Commit()
            Con.Close()
            RecordExist = iResult

        Catch ex As Exception
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex.Message, sStr, BtMsgType.BtError, True)
            ' -1 keeps a failure apart from a count of zero. Save_Setting_Value still checks only
            ' for a value above 0.
            iResult = -1
            If Not bTran Is Nothing Then bTran.Rollback()
        Finally
            Cmd = Nothing
            bTran = Nothing
            If Con.State = ConnectionState.Open Then Con.Close()
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Returns True only if a new connection built from sConStr opens. The connection is closed
    ''' again at once.
    ''' </summary>
    Public Function CheckConnection(ByVal sConStr As String) As Boolean
        Try
            CheckConnection = False
            ConTest = New SqlConnection
            ConTest.ConnectionString = sConStr
            ConTest.Open()
            ConTest.Close()
            CheckConnection = True
        Catch exp As Exception
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), exp.Message, sConStr, BtMsgType.BtError, True)
        Finally
            If Not ConTest Is Nothing Then
                If ConTest.State = ConnectionState.Open Then
                    ConTest.Close()
                    ConTest = Nothing
                End If
            End If
        End Try
    End Function

    ''' <summary>
    ''' Opens Con and returns a live reader, or Nothing on failure. Closing the reader also closes
    ''' Con because of CommandBehavior.CloseConnection. Any other helper called while the reader is
    ''' open closes Con underneath it.
    ''' </summary>
    Public Function ExecuteReader(ByVal sStr As String, Optional ByVal ConType As Integer = DB.Comp) As SqlDataReader
        Dim Reader As SqlDataReader = Nothing
        Dim TmpReader As SqlDataReader = Nothing
        Try
            If Con.State = ConnectionState.Open Then Con.Close()
            If ConType = DB.Mater Then
                Con.ConnectionString = ConStrMaster
            ElseIf ConType = DB.Sys Then
                Con.ConnectionString = ConStrSys
            Else
                Con.ConnectionString = ConStrComp
            End If

            Cmd = New SqlCommand(sStr, Con)
            Cmd.CommandType = CommandType.Text
            Con.Open()

            Reader = Cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return Reader

        Catch ex As Exception
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex.Message, sStr, BtMsgType.BtError, True)
            TmpReader = Nothing
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Executes a command the caller has already built, such as a stored procedure with parameters,
    ''' on the shared connection. The parameter Cmd hides the module field of the same name, so that
    ''' field is not touched.
    ''' </summary>
    Public Function Excute_SP(ByVal Cmd As SqlCommand, Optional ByVal ConType As Integer = DB.Comp) As Boolean
        Try
            Excute_SP = False
            If Con.State = ConnectionState.Open Then Con.Close()
            If ConType = DB.Mater Then
                Con.ConnectionString = ConStrMaster
            ElseIf ConType = DB.Sys Then
                Con.ConnectionString = ConStrSys
            Else
                Con.ConnectionString = ConStrComp
            End If
            Con.Open()
            Cmd.Connection = Con
            Cmd.ExecuteNonQuery()
            ' Detaching the command keeps the caller's object from holding the shared Con. Output
            ' parameter values can still be read afterwards.
            Cmd.Connection = Nothing
            Con.Close()
            Excute_SP = True
        Catch exp As Exception
            ' There is no SQL text to log here, so the exception source is logged in its place.
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), exp.Message, exp.Source, BtMsgType.BtError, True)
        Finally
            TmpDs = Nothing
            Adp = Nothing
            If Con.State = ConnectionState.Open Then Con.Close()
        End Try
    End Function
    ''' <summary>
    ''' Builds the connection string from trimmed parts. WondowsMode selects integrated security;
    ''' any other mode uses a SQL login. For example, server " srv ", user "u", password "p" and
    ''' database "Db" give "SERVER=srv;UID=u;PWD=p;DATABASE=Db". A Nothing argument throws on Trim
    ''' and yields "".
    ''' </summary>
    Public Function GetConnectionString(ByVal sServer As String, ByVal sUID As String, ByVal sPWD As String, ByVal sDBaseName As String, ByVal sMode As Integer) As String
        GetConnectionString = ""
        Try
            If sMode = SqlModeType.WondowsMode Then
                GetConnectionString = "SERVER=" & sServer.Trim & ";Integrated Security=SSPI;Persist Security Info=False;DATABASE=" & sDBaseName.Trim & ""
            Else
                GetConnectionString = "SERVER=" & sServer.Trim & ";UID=" & sUID.Trim & ";PWD=" & sPWD.Trim & ";DATABASE=" & sDBaseName.Trim & ""
            End If
            Return GetConnectionString
        Catch exp As Exception
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), exp.Message, exp.Source, BtMsgType.BtError, True)
        End Try
    End Function

    Public Function GetKey(ByVal SP_Name As String, Optional ByVal ConType As Integer = DB.Comp) As Long
        Try
            If Con.State = ConnectionState.Open Then Con.Close()

            If ConType = DB.Mater Then
                Con.ConnectionString = ConStrMaster
            ElseIf ConType = DB.Sys Then
                Con.ConnectionString = ConStrSys
            Else
                Con.ConnectionString = ConStrComp
            End If
            Con.Open()

            Cmd = New SqlCommand(SP_Name)
            Cmd.CommandType = CommandType.StoredProcedure
            Cmd.Connection = Con
            Cmd.Parameters.Add("@Val", SqlDbType.Int).Value = "tbkKey"
            Cmd.Parameters("@Val").Direction = ParameterDirection.Output

            Cmd.ExecuteNonQuery()
            Cmd.Connection = Nothing
            ' The output value is still readable after the connection is detached on the line
            ' above.
            GetKey = Cmd.Parameters("@Val").Value
        Catch exp As Exception
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), exp.Message, exp.Source, BtMsgType.BtError, True)
        Finally
            If Con.State = ConnectionState.Open Then Con.Close()
        End Try
    End Function


    ''' <summary>
    ''' Returns the largest value of sCodeField plus one, for use as the next code. For example, a
    ''' maximum of 41 returns 42. On failure it returns 0.
    ''' </summary>
    Public Function GetMaxCode(ByVal sCodeField As String, ByVal sTableName As String, Optional ByVal sWhereCondition As String = "", Optional ByVal ConType As Integer = DB.Comp, Optional ByVal sDefaultValue As String = "0") As Integer
        Dim sSQL As String
        Try
            If sWhereCondition = "" Then
                sSQL = " Select Max(" & sCodeField & ") as MaxCode  From " & sTableName
            Else
                sSQL = " Select Max(" & sCodeField & ") as MaxCode  From " & sTableName & " Where " & sWhereCondition
            End If

            TmpDs = Nothing
            TmpDs = New DataSet
            ' "tblCompany" only names the table inside this temporary DataSet. If the fill fails
            ' it returns Nothing, the next line throws, and the Catch leaves the result at 0.
            TmpDs = FillDataTable(sSQL, "tblCompany", TmpDs, ConType)
            If TmpDs.Tables(0).Rows.Count > 0 Then
                ' For an empty table Max yields NULL, whose ToString is an empty string. Val of
                ' that is 0, so the result is 1.
                GetMaxCode = IIf(IsDBNull(TmpDs.Tables(0).Rows(0).Item(0).ToString), 0, Val(TmpDs.Tables(0).Rows(0).Item(0).ToString) + 1)
            Else
                GetMaxCode = 0
            End If
            TmpDs = Nothing
        Catch exp As Exception
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), exp.Message, "", BtMsgType.BtError, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as text. When there is no row, the value is NULL,
    ''' or any error occurs, it returns sDefaultValue instead.
    ''' </summary>
    Public Function GetCode2Name(ByVal sQueryString As String, Optional ByVal ConType As Integer = DB.Comp, Optional ByVal sDefaultValue As String = "") As String
        Dim iDefault As String = sDefaultValue
        Try
            TmpDs = Nothing
            TmpDs = New DataSet
            TmpDs = FillDataTable(sQueryString, "tbl", TmpDs, ConType)
            If TmpDs.Tables(0).Rows.Count > 0 Then
                iDefault = IIf(IsDBNull(TmpDs.Tables(0).Rows(0).Item(0)), iDefault, TmpDs.Tables(0).Rows(0).Item(0).ToString)
            End If
            TmpDs = Nothing
        Catch ex As Exception
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex.Message, "", BtMsgType.BtError, False)
        End Try
        Return iDefault
    End Function

    ''' <summary>
    ''' Opens DataCon for the caller and leaves it open; CloseDataConnection is its pair. On failure
    ''' it returns False and closes the connection again if it opened.
    ''' </summary>
    Public Function OpenDataConnection(Optional ByVal ConType As Integer = DB.Comp) As Boolean
        Try
            OpenDataConnection = False
            If DataCon.State = ConnectionState.Open Then DataCon.Close()
            If ConType = DB.Mater Then
                DataCon.ConnectionString = ConStrMaster
            ElseIf ConType = DB.Sys Then
                DataCon.ConnectionString = ConStrSys
            Else
                DataCon.ConnectionString = ConStrComp
            End If
            DataCon.Open()
            OpenDataConnection = True
        Catch ex As Exception
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex.Message, "", BtMsgType.BtError, False)
            If DataCon.State = ConnectionState.Open Then DataCon.Close()
        End Try
    End Function

    Public Sub CloseDataConnection()
        Try
            DataCon.Close()
        Catch ex As Exception
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex.Message, "", BtMsgType.BtError, False)
        Finally
            If DataCon.State = ConnectionState.Open Then DataCon.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Returns the first cell as an Integer without a transaction. A query with no rows and a
    ''' failed call both return 0, unlike RecordExist, which returns -1 on failure.
    ''' </summary>
    Public Function ExecuteScalar(ByVal sStr As String, Optional ByVal ConType As Integer = DB.Comp) As Integer
        Dim Reader As SqlDataReader = Nothing
        ExecuteScalar = 0
        Try
            If Con.State = ConnectionState.Open Then Con.Close()
            If ConType = DB.Mater Then
                Con.ConnectionString = ConStrMaster
            ElseIf ConType = DB.Sys Then
                Con.ConnectionString = ConStrSys
            Else
                Con.ConnectionString = ConStrComp
            End If

            Cmd = New SqlCommand(sStr, Con)
            Cmd.CommandType = CommandType.Text
            Con.Open()

            ExecuteScalar = Cmd.ExecuteScalar()

        Catch ex As Exception
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex.Message, sStr, BtMsgType.BtError, True)
            Reader = Nothing
        Finally
            If Con.State = ConnectionState.Open Then Con.Close()
        End Try
    End Function

    ''' <summary>
    ''' As a side effect, stores a master-database connection string built from the given
    ''' credentials in ConStrMaster. Later DB.Mater calls use that string even when the probe fails.
    ''' </summary>
    Public Function CheckServerExist(ByVal sServerName As String, ByVal sUID As String, ByVal sPWD As String, ByVal sDBaseName As String, ByVal sMode As Integer) As Boolean
        Try
            Dim iDbs As New DataSet
            CheckServerExist = False
            ConStrMaster = GetConnectionString(sServerName, sUID, sPWD, "Master", sMode)
            If Not CheckConnection(ConStrMaster) Then
                MsgBox("Could Not Connect to Server " & sServerName)
            Else
                CheckServerExist = True
            End If
        Catch exp As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns True only if the server accepts the credentials and SysDatabases on master has a row
    ''' with that name. A name such as A'B is sent as 'A''B'. When FillDataSet returns Nothing, the
    ''' Tables access throws and the result stays False.
    ''' </summary>
    Public Function CheckDatabaseExist(ByVal sServerName As String, ByVal sUID As String, ByVal sPWD As String, ByVal sDBaseName As String, ByVal sMode As Integer) As Boolean
        Dim iDbs As New DataSet
        Dim Result As String
        Try
            CheckDatabaseExist = False
            ConStrMaster = GetConnectionString(sServerName, sUID, sPWD, "Master", sMode)

            If Not CheckConnection(ConStrMaster) Then
                MsgBox("Could Not Connect to Server " & sServerName)
                Exit Function
            Else
                Result = "Select * from SysDatabases Where name='" & Replace(sDBaseName.Trim, "'", "''") & "'"
                iDbs = FillDataSet(Result, DB.Mater)
                If iDbs.Tables(0).Rows.Count = 0 Then
                    Exit Function
                Else
                    iDbs = Nothing
                End If
                CheckDatabaseExist = True
            End If
        Catch exp As Exception
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), exp.Message, exp.Source, BtMsgType.BtError, True)
        End Try
    End Function

    ''' <summary>
    ''' Looks the setting up in the already-loaded DsGlobalMaster table, not in the database,
    ''' filtering on SettingName only. A missing or empty value returns iDefaultValues. If an
    ''' exception occurs, the empty string is returned instead.
    ''' </summary>
    Public Function GetSettingValues(ByVal iSettingName As String, Optional ByVal iDefaultValues As String = "0") As String
        Dim vwSetting As DataView
        Dim sReturnSetting As String = ""
        Try
            vwSetting = New DataView(DsGlobalMaster.Tables("tblCompanySetting"))
            If vwSetting.Count > 0 Then
                vwSetting.RowFilter = " SettingName='" & iSettingName & "' "
                If vwSetting.Count > 0 Then sReturnSetting = vwSetting(0).Item("SettingValue")
                vwSetting.RowFilter = ""
            End If
            If sReturnSetting = "" Then
                sReturnSetting = iDefaultValues
            End If
            vwSetting = Nothing
        Catch ex As Exception
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex.Message, "", BtMsgType.BtError, True)
        Finally
            vwSetting = Nothing
        End Try
        Return sReturnSetting
    End Function
    ''' <summary>
    ''' Writes a setting for the current CoCode by counting matching rows, then updating if any
    ''' exist or inserting otherwise. Returns the result of ExicuteNoneQuery, or False if an
    ''' exception occurs. DsGlobalMaster is not changed here, so GetSettingValues does not see the
    ''' new value through this call.
    ''' </summary>
    Public Function Save_Setting_Value(ByVal iSetting_Name As String, ByVal iSetting_Value As String) As Boolean
        Dim sSQL As String
        Dim iResult As Integer
        Try
            Dim iTmpStr As String = String.Empty
            ' Single quotes are doubled so a quote inside the name stays part of the SQL string
            ' literal.
            iTmpStr = " Select count(*) From tblCompanySetting Where SettingName ='" & Replace(iSetting_Name, "'", "''") & "' And CoCode = " & CoCode
            iResult = RecordExist(iTmpStr, DB.Comp)
            If iResult > 0 Then
                ' update part
                sSQL = " Update tblCompanySetting Set SettingValue ='" & Replace(iSetting_Value, "'", "''") & "'  Where SettingName ='" & Replace(iSetting_Name, "'", "''") & "' And CoCode = " & CoCode
                Save_Setting_Value = ExicuteNoneQuery(sSQL, DB.Comp)
            Else
                ' insert part
                sSQL = " Insert Into tblCompanySetting ( SettingName, SettingValue, SettingType, CoCode, YearID, UserID, EntryDate) " & _
                        "Values ('" & Replace(iSetting_Name, "'", "''") & "', '" & Replace(iSetting_Value, "'", "''") & "', 0, " & CoCode & ", " & YearID & ", 1,'" & Format(Now.Date, DateFormatStore) & "' ) "
                ' New rows get SettingType 0, UserID 1, the current YearID and today's date
                ' formatted with DateFormatStore.
                Save_Setting_Value = ExicuteNoneQuery(sSQL, DB.Comp)
            End If
        Catch exp As Exception
        End Try
    End Function
End Module
