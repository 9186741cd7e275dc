Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' All members are Shared, so callers use the class directly as a data gateway. Each method checks
''' pDataBase_Type to choose SQL Server or Access, points the shared connection at one of three
''' connection strings and runs the command. Every method then closes the connection again, except
''' that readers and the long-lived data connection stay open. All calls share the same connection,
''' command, adapter and transaction fields, so they must run one at a time and never overlap.
''' </summary>
Public Class clsConnection
    '============ For SQL ==============
    Shared Access_ConTest As OleDbConnection = If(pDataBase_Type = DataBase_Type.Access, New OleDbConnection, Nothing)
    ''' <summary>
    ''' The same rule applies: it is Nothing unless the type was Access at initialization. Every
    ''' Access branch below needs that setting in place before the class is first touched.
    ''' </summary>
    Shared Access_Con As OleDbConnection = If(pDataBase_Type = DataBase_Type.Access, New OleDbConnection, Nothing)
    ''' <summary>
    ''' This one SQL Server connection is shared by every method. Each method closes it, if open,
    ''' before it changes ConnectionString, because the connection string can only be changed while
    ''' the connection is closed. So a call cuts off any connection or live reader left open by an
    ''' earlier call.
    ''' </summary>
    Shared Con As New SqlConnection
    Shared ConTest As SqlConnection
    ''' <summary>
    ''' Holds the current SQL Server transaction so a Catch block can roll it back. Finally clears
    ''' it, so a later failure never rolls back a transaction that has already finished.
    ''' </summary>
    Shared bTran As SqlTransaction
    ''' <summary>
    ''' Scratch DataSet shared by FillDataSet, GetMaxCode, GetMax_Ticket_No and GetCode2Name. Each
    ''' of them overwrites it, so its contents last only until the next of those calls.
    ''' </summary>
    Shared TmpDs As DataSet
    Shared Adp As SqlDataAdapter
    Shared Cmd As SqlCommand
    ''' <summary>
    ''' Public connection that OpenDataConnection leaves open for callers who need one connection
    ''' across several commands. It is separate from Con, so the other methods here never close it.
    ''' This class never assigns DataTransection or DataCmd; they are for callers to use with it.
    ''' </summary>
    Public Shared DataCon As New SqlConnection
    Public Shared DataTransection As SqlTransaction
    Public Shared DataCmd As SqlCommand
    '============ For Access ==============

    Shared Access_Cmd As OleDbCommand
    ''' <summary>
    ''' Access counterpart of bTran: Catch blocks roll it back and Finally clears it.
    ''' </summary>
    Shared Access_Tran As OleDbTransaction
    Shared Access_Adp As OleDbDataAdapter
    '============ For Access For MDB ==============
    Shared Con_MDB As OleDb.OleDbConnection
    ''' <summary>
    ''' These serve a separate database file at MDB_Path. ExicuteNoneQuery_MDB rebuilds ConStr_MDB
    ''' from that path and creates a new connection on every call.
    ''' </summary>
    Shared Cmd_MDB As OleDb.OleDbCommand
    Public Shared MDB_Path As String
    Public Shared ConStr_MDB As String

    ''' <summary>
    ''' The ConType argument of most methods chooses among these strings. DB.Mater selects
    ''' ConStrMaster and DB.Sys selects ConStrSys. Every other value, including DB.None and the
    ''' default DB.Comp, selects ConStrComp.
    ''' </summary>
    Public Shared ConStrSys As String
    Public Shared ConStrComp As String
    Public Shared ConStrMaster As String

    ''' <summary>
    ''' None is 0, so passing 0 also falls through to ConStrComp, just as Comp does.
    ''' </summary>
    Public Enum DB As Integer
        None
        Mater
        Sys
        Comp
    End Enum

    ''' <summary>
    ''' Methods compare this against pDataBase_Type. Only SQL_Server and Access have branches, so
    ''' under Oracle the branching methods run nothing and return their default result.
    ''' </summary>
    Public Enum DataBase_Type As Integer
        SQL_Server
        Access
        Oracle
    End Enum

    ''' <summary>
    ''' Numbering starts at 1, so Decript is 2, and 0 selects neither branch of
    ''' Password_Encript_Decript.
    ''' </summary>
    Public Enum Encript_Decript_Type As Integer
        Enctrypt = 1
        Decript
    End Enum

    ''' <summary>
    ''' An integer selector with ALL as -1 and None as 0; nothing in this class reads it.
    ''' </summary>
    Public Enum None_All As Integer
        ALL = -1
        None = 0
    End Enum

    ''' <summary>
    ''' Runs a query and returns its rows in a new DataSet held in the shared TmpDs. No explicit
    ''' Open is needed: the adapter finds the connection closed, so it opens and closes it itself.
    ''' On error the failure is logged and TmpDs is still returned, usually as the new and possibly
    ''' empty DataSet. Under neither database type, TmpDs is returned as the previous call left it.
    ''' </summary>
    Public Shared Function FillDataSet(ByVal sStr As String, Optional ByVal ConType As Integer = DB.Comp) As DataSet
        Try
            If pDataBase_Type = DataBase_Type.SQL_Server Then
                ' The connection must be closed before ConnectionString is reassigned. Closing it
                ' also leaves any reader still using it, such as one from ExecuteReader, unusable.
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
                TmpDs = New DataSet
                Cmd = New SqlCommand(sStr, Con)
                Adp = New SqlDataAdapter(Cmd)
                Adp.Fill(TmpDs)
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                If Access_Con.State = ConnectionState.Open Then
                    Access_Con.Close()
                End If
                If ConType = DB.Mater Then
                    Access_Con.ConnectionString = ConStrMaster
                ElseIf ConType = DB.Sys Then
                    Access_Con.ConnectionString = ConStrSys
                Else
                    Access_Con.ConnectionString = ConStrComp
                End If
                TmpDs = New DataSet
                Access_Cmd = New OleDbCommand(sStr, Access_Con)
                Access_Adp = New OleDbDataAdapter(Access_Cmd)
                Access_Adp.Fill(TmpDs)
            End If
        Catch ex As Exception
            ' The log receives the method and class names, found by reflection, plus the query
            ' text that failed.
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, _
                               Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                               ex.Message, sStr, BtMsgType.BtError, True)
        Finally
            ' Only the command and adapter are cleared here; TmpDs keeps the result so it can be
            ' returned below.
            If pDataBase_Type = DataBase_Type.SQL_Server Then
                Cmd = Nothing
                Adp = Nothing
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                Access_Cmd = Nothing
                Access_Adp = Nothing
            End If
        End Try
        Return TmpDs
    End Function

    ''' <summary>
    ''' Like FillDataSet, but fills the caller's DataSet, so several queries can collect into one
    ''' DataSet under different table names. Ds must be supplied: with the default Nothing, Fill
    ''' throws, the error is logged and Nothing is returned. An empty TblNm lets the adapter use its
    ''' default table name. A name already in Ds gets the new rows added to that existing table.
    ''' </summary>
    Public Shared Function FillDataTable(ByVal sStr As String, Optional ByVal TblNm As String = "", Optional ByVal Ds As DataSet = Nothing, _
                                         Optional ByVal ConType As Integer = DB.Comp) As DataSet
        Try
            If pDataBase_Type = DataBase_Type.SQL_Server Then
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
                ' Both Fill overloads open and close the connection themselves, as in FillDataSet.
                If TblNm = "" Then
                    Adp.Fill(Ds)
                Else
                    Adp.Fill(Ds, TblNm)
                End If
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                If Access_Con.State = ConnectionState.Open Then
                    Access_Con.Close()
                End If
                If ConType = DB.Mater Then
                    Access_Con.ConnectionString = ConStrMaster
                ElseIf ConType = DB.Sys Then
                    Access_Con.ConnectionString = ConStrSys
                Else
                    Access_Con.ConnectionString = ConStrComp
                End If
                Access_Cmd = New OleDbCommand(sStr, Access_Con)
                Access_Adp = New OleDbDataAdapter(Access_Cmd)
                If TblNm = "" Then
                    Access_Adp.Fill(Ds)
                Else
                    Access_Adp.Fill(Ds, TblNm)
                End If
            End If
        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, _
                               Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                               ex.Message, sStr, BtMsgType.BtError, True)
        Finally
            If pDataBase_Type = DataBase_Type.SQL_Server Then
                Cmd = Nothing
                Adp = Nothing
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                Access_Cmd = Nothing
                Access_Adp = Nothing
            End If
        End Try
        Return Ds
    End Function

    Public Shared Function ExicuteNoneQuery_Para(ByVal sStr As String, ByVal iP1() As Byte, ByVal iP2() As Byte, ByVal iP3() As Byte, ByVal iP4() As Byte, Optional ByVal ConType As Integer = DB.Comp) As Boolean
        Dim iResult As Boolean = False

        Try
            If pDataBase_Type = DataBase_Type.SQL_Server Then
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

                ' An explicit Open is needed here because BeginTransaction requires an open
                ' connection, unlike the adapter fills above.
                Con.Open()
                bTran = Con.BeginTransaction
                Cmd = New SqlCommand(sStr, Con)
                Cmd.Parameters.Add("@P1", SqlDbType.Binary)
                Cmd.Parameters("@P1").Value = iP1
                Cmd.Parameters.Add("@P2", SqlDbType.Binary)
                Cmd.Parameters("@P2").Value = iP2
                Cmd.Parameters.Add("@P3", SqlDbType.Binary)
                Cmd.Parameters("@P3").Value = iP3
                Cmd.Parameters.Add("@P4", SqlDbType.Binary)
                Cmd.Parameters("@P4").Value = iP4

                Cmd.CommandType = CommandType.Text
                ' Every command on a connection with a pending transaction must be enlisted in it,
                ' or it will not run.
                Cmd.Transaction = bTran
                Cmd.ExecuteNonQuery()
                bTran.Commit()
                ' Closes right after the commit; Finally closes again only if an exception left
                ' the connection open.
                Con.Close()
                iResult = True
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                If Access_Con.State = ConnectionState.Open Then
                    Access_Con.Close()
                End If
                If ConType = DB.Mater Then
                    Access_Con.ConnectionString = ConStrMaster
                ElseIf ConType = DB.Sys Then
                    Access_Con.ConnectionString = ConStrSys
                Else
                    Access_Con.ConnectionString = ConStrComp
                End If
                Access_Con.Open()
                Access_Tran = Access_Con.BeginTransaction
                Access_Cmd = New OleDbCommand(sStr, Access_Con)
                Access_Cmd.Parameters.Add("@P1", OleDbType.Binary).Value = iP1
                Access_Cmd.Parameters.Add("@P2", OleDbType.Binary).Value = iP2
                Access_Cmd.Parameters.Add("@P3", OleDbType.Binary).Value = iP3
                Access_Cmd.Parameters.Add("@P4", OleDbType.Binary).Value = iP4
                Access_Cmd.CommandType = CommandType.Text
                Access_Cmd.Transaction = Access_Tran
                Access_Cmd.ExecuteNonQuery()
                Access_Tran.Commit()
                Access_Con.Close()
                iResult = True
            End If
        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, _
                                sStr, BtMsgType.BtError, True)
            ' Each transactional method clears its own transaction field in Finally. So a failure
            ' before BeginTransaction finds the field Nothing and no rollback is tried.
            If bTran IsNot Nothing Then bTran.Rollback()
            If Access_Tran IsNot Nothing Then Access_Tran.Rollback()
        Finally
            If pDataBase_Type = DataBase_Type.SQL_Server Then
                Cmd = Nothing
                bTran = Nothing
                If Con.State = ConnectionState.Open Then
                    Con.Close()
                End If
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                Access_Cmd = Nothing
                Access_Tran = Nothing
                If Access_Con.State = ConnectionState.Open Then
                    Access_Con.Close()
                End If
            End If
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' One statement run in its own transaction. True means it committed; False means it failed,
    ''' was logged and was rolled back.
    ''' </summary>
    Public Shared Function ExicuteNoneQuery(ByVal sStr As String, Optional ByVal ConType As Integer = DB.Comp) As Boolean
        Dim iResult As Boolean = False

        Try
            If pDataBase_Type = DataBase_Type.SQL_Server Then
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
                ' A single statement run inside a transaction commits only at Commit below; on
                ' error the Catch rolls it back.
                bTran = Con.BeginTransaction
                Cmd = New SqlCommand(sStr, Con)
                Cmd.CommandType = CommandType.Text
                Cmd.Transaction = bTran
                Cmd.ExecuteNonQuery()
                bTran.Commit()
                Con.Close()
                iResult = True
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                If Access_Con.State = ConnectionState.Open Then
                    Access_Con.Close()
                End If
                If ConType = DB.Mater Then
                    Access_Con.ConnectionString = ConStrMaster
                ElseIf ConType = DB.Sys Then
                    Access_Con.ConnectionString = ConStrSys
                Else
                    Access_Con.ConnectionString = ConStrComp
                End If
                Access_Con.Open()
                Access_Tran = Access_Con.BeginTransaction
                Access_Cmd = New OleDbCommand(sStr, Access_Con)
                Access_Cmd.CommandType = CommandType.Text
                Access_Cmd.Transaction = Access_Tran
                Access_Cmd.ExecuteNonQuery()
                Access_Tran.Commit()
                Access_Con.Close()
                iResult = True
            End If
        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                               ex.Message, sStr, BtMsgType.BtError, True)
            If bTran IsNot Nothing Then bTran.Rollback()
            If Access_Tran IsNot Nothing Then Access_Tran.Rollback()
        Finally
            If pDataBase_Type = DataBase_Type.SQL_Server Then
                Cmd = Nothing
                bTran = Nothing
                If Con.State = ConnectionState.Open Then
                    Con.Close()
                End If
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                Access_Cmd = Nothing
                Access_Tran = Nothing
                If Access_Con.State = ConnectionState.Open Then
                    Access_Con.Close()
                End If
            End If
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Access only. Splits sStr on the exact separator of two spaces, a semicolon and two spaces,
    ''' and runs every non-empty piece in one transaction. Either all pieces commit, or a failure
    ''' rolls back those already run. Example: "A  ;  B  ;  " splits into "A", "B" and "", so A then
    ''' B run and the empty tail is skipped. A bare ";" does not split. Under SQL Server nothing
    ''' runs and the result is False.
    ''' </summary>
    Public Shared Function ExicuteNoneQuery_Access(ByVal sStr As String, Optional ByVal ConType As Integer = DB.Comp) As Boolean
        Dim iResult As Boolean = False
        Dim sQuery() As String
        Dim strQuery As String
        Dim ii As Integer

        Try
            If pDataBase_Type = DataBase_Type.Access Then

                If Access_Con.State = ConnectionState.Open Then Access_Con.Close()

                If ConType = DB.Mater Then
                    Access_Con.ConnectionString = ConStrMaster
                ElseIf ConType = DB.Sys Then
                    Access_Con.ConnectionString = ConStrSys
                Else
                    Access_Con.ConnectionString = ConStrComp
                End If

                Access_Con.Open()
                Access_Tran = Access_Con.BeginTransaction

                strQuery = String.Empty
                sQuery = Split(sStr, "  ;  ", -1, CompareMethod.Text)

                For ii = 0 To (sQuery.Length - 1)
                    ' Empty pieces come from a leading, trailing or doubled separator; they are
                    ' skipped rather than sent.
                    If sQuery(ii) = "" Then
                    Else
                        Access_Cmd = New OleDbCommand(sQuery(ii), Access_Con)
                        Access_Cmd.CommandType = CommandType.Text
                        Access_Cmd.Transaction = Access_Tran
                        Access_Cmd.ExecuteNonQuery()
                    End If
                Next
                ' The commit comes only after every piece has run, so one failed piece undoes all
                ' of them.
                Access_Tran.Commit()
                Access_Con.Close()
                iResult = True
            End If
        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                               ex.Message, sStr, BtMsgType.BtError, True)
            If Access_Tran IsNot Nothing Then Access_Tran.Rollback()
        Finally
            If pDataBase_Type = DataBase_Type.Access Then
                Access_Cmd = Nothing
                Access_Tran = Nothing
                If Access_Con.State = ConnectionState.Open Then
                    Access_Con.Close()
                End If
            End If
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Runs one statement with no explicit transaction, so nothing is held open for a Commit.
    ''' Returns True when the statement ran and False after logging an error.
    ''' </summary>
    Public Shared Function ExicuteNoneQueryWithoutTransection(ByVal sStr As String, Optional ByVal ConType As Integer = DB.Comp) As Boolean
        Dim iResult As Boolean

        Try
            iResult = False
            If pDataBase_Type = DataBase_Type.SQL_Server Then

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
                iResult = True
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                If Access_Con.State = ConnectionState.Open Then Access_Con.Close()
                If ConType = DB.Mater Then
                    Access_Con.ConnectionString = ConStrMaster
                ElseIf ConType = DB.Sys Then
                    Access_Con.ConnectionString = ConStrSys
                Else
                    Access_Con.ConnectionString = ConStrComp
                End If

                Access_Con.Open()
                Access_Cmd = New OleDbCommand(sStr, Access_Con)
                Access_Cmd.CommandType = CommandType.Text
                Access_Cmd.ExecuteNonQuery()
                Access_Con.Close()
                iResult = True
            End If
        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, sStr, BtMsgType.BtError, True)
        Finally

            If pDataBase_Type = DataBase_Type.SQL_Server Then
                Cmd = Nothing
                ' Cleared even though this method starts no transaction, so the shared field is
                ' Nothing for the next method's Catch.
                bTran = Nothing
                If Con.State = ConnectionState.Open Then
                    Con.Close()
                End If
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                Access_Cmd = Nothing
                Access_Tran = Nothing
                If Access_Con.State = ConnectionState.Open Then
                    Access_Con.Close()
                End If
            End If
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Runs a scalar query in a transaction and returns the first column of the first row as an
    ''' Integer. Example: a count over three rows returns 3. A query with no rows yields Nothing,
    ''' which converts to 0. A value that cannot convert, such as DBNull, throws, and then -1 is
    ''' returned, as for any other failure. The early Return still runs Finally before the method
    ''' exits.
    ''' </summary>
    Public Shared Function RecordExist(ByVal sStr As String, Optional ByVal ConType As Integer = DB.Comp) As Integer
        Dim iResult As Integer = 0
        Try
            If pDataBase_Type = DataBase_Type.SQL_Server Then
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
                ' The command is built before Open; only enlisting it in the transaction needs an
                ' open connection.
                Cmd = New SqlCommand(sStr, Con)
                Cmd.CommandType = CommandType.Text
                Con.Open()
                bTran = Con.BeginTransaction
                Cmd.Transaction = bTran
                ' Implicit conversion from the returned Object to Integer happens here.
                iResult = Cmd.ExecuteScalar
                bTran.Commit()
                Con.Close()
                Return iResult
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                If Access_Con.State = ConnectionState.Open Then
                    Access_Con.Close()
                End If
                If ConType = DB.Mater Then
                    Access_Con.ConnectionString = ConStrMaster
                ElseIf ConType = DB.Sys Then
                    Access_Con.ConnectionString = ConStrSys
                Else
                    Access_Con.ConnectionString = ConStrComp
                End If
                Access_Cmd = New OleDbCommand(sStr, Access_Con)
                Access_Cmd.CommandType = CommandType.Text
                Access_Con.Open()
                Access_Tran = Access_Con.BeginTransaction
                Access_Cmd.Transaction = Access_Tran
                iResult = Access_Cmd.ExecuteScalar
                Access_Tran.Commit()
                Access_Con.Close()
                Return iResult
            End If
        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, sStr, BtMsgType.BtError, True)
            ' -1 differs from any count, so callers can separate a failure from a zero result.
            iResult = -1
            If bTran IsNot Nothing Then bTran.Rollback()
            If Access_Tran IsNot Nothing Then Access_Tran.Rollback()
        Finally
            If pDataBase_Type = DataBase_Type.SQL_Server Then
                Cmd = Nothing
                bTran = Nothing
                If Con.State = ConnectionState.Open Then
                    Con.Close()
                End If
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                Access_Cmd = Nothing
                Access_Tran = Nothing
                If Access_Con.State = ConnectionState.Open Then
                    Access_Con.Close()
                End If
            End If


        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Tests a connection string by opening and closing a new connection of the current type.
    ''' Returns True only if both steps succeed. It opens the string exactly as given, not a ConStr
    ''' field, so it can check any string, such as one from GetConnectionString. A failure is logged
    ''' with the connection string as its detail.
    ''' </summary>
    Public Shared Function CheckConnection(ByVal sConStr As String) As Boolean
        Dim iResult As Boolean = False
        Try
            If pDataBase_Type = DataBase_Type.SQL_Server Then
                ConTest = New SqlConnection
                ConTest.ConnectionString = sConStr
                ConTest.Open()
                ConTest.Close()
                iResult = True
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                'Checp connection for MS Access Database
                Access_ConTest = New OleDbConnection
                Access_ConTest.ConnectionString = sConStr
                Access_ConTest.Open()
                Access_ConTest.Close()
                iResult = True
            End If

        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, sConStr, BtMsgType.BtError, True)
        Finally
            ' Closes only when the connection is still open, which happens if Open succeeded and a
            ' later step threw. After a normal run the closed connection object stays in the
            ' field.
            If pDataBase_Type = DataBase_Type.SQL_Server Then
                If ConTest Is Nothing Then
                ElseIf Not (ConTest.State = ConnectionState.Open) Then
                Else
                    ConTest.Close()
                    ConTest = Nothing
                End If
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                If Access_ConTest Is Nothing Then
                ElseIf Not (Access_ConTest.State = ConnectionState.Open) Then
                Else
                    Access_ConTest.Close()
                    Access_ConTest = Nothing
                End If
            End If
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Works only against SQL Server, whatever pDataBase_Type says. Returns an open reader on the
    ''' shared Con. CommandBehavior.CloseConnection makes closing the reader also close Con. Finish
    ''' reading before calling any other method here, since each one closes Con first. On failure
    ''' the error is logged and the function ends without a Return, so it gives Nothing.
    ''' </summary>
    Public Shared Function ExecuteReader(ByVal sStr As String, Optional ByVal ConType As Integer = DB.Comp) As SqlDataReader
        Dim Dr As SqlDataReader = Nothing
        Dim TmpDr As SqlDataReader = Nothing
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
            Dr = Cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return Dr
        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, sStr, BtMsgType.BtError, True)

            TmpDr = Nothing
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Access reader over the shared Access_Con, opened without CloseConnection. Access_Con
    ''' therefore stays open after the reader closes, until the next method closes it first. Like
    ''' ExecuteReader, it returns Nothing on failure, and the reader is usable only until the next
    ''' call here. GetKey also uses it to run an Update, because ExecuteReader executes non-select
    ''' text too.
    ''' </summary>
    Public Shared Function ExecuteReader_Access(ByVal sStr As String, Optional ByVal ConType As Integer = DB.Comp) As OleDbDataReader
        Dim Dr As OleDbDataReader = Nothing
        Dim TmpDr As OleDbDataReader = Nothing
        Try
            If Access_Con.State = ConnectionState.Open Then
                Access_Con.Close()
            End If
            If ConType = DB.Mater Then
                Access_Con.ConnectionString = ConStrMaster
            ElseIf ConType = DB.Sys Then
                Access_Con.ConnectionString = ConStrSys
            Else
                Access_Con.ConnectionString = ConStrComp
            End If

            Access_Cmd = New OleDbCommand(sStr, Access_Con)
            Access_Cmd.CommandType = CommandType.Text
            Access_Con.Open()
            Dr = Access_Cmd.ExecuteReader
            Return Dr
        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, sStr, BtMsgType.BtError, True)

            TmpDr = Nothing
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Works only against SQL Server. The caller builds the command, including its type, text and
    ''' parameters. This method lends it the shared Con for the chosen database and executes it. The
    ''' parameter Cmd hides the shared field of the same name, so the shared command is untouched.
    ''' The connection is detached afterwards, and output parameter values stay readable on the
    ''' caller's command.
    ''' </summary>
    Public Shared Function Excute_SP(ByVal Cmd As SqlCommand, Optional ByVal ConType As Integer = DB.Comp) As Boolean
        Dim iResult As Boolean = False
        Try
            iResult = False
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
            ' Con was just opened for the chosen database, so the caller's command runs there, not
            ' on any connection it carried before.
            Cmd.Connection = Con
            Cmd.ExecuteNonQuery()
            Cmd.Connection = Nothing
            Con.Close()
            iResult = True
        Catch ex As Exception
            ' The log gets ex.Source as detail, because the caller's command text is not passed in
            ' separately.
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, ex.Source, BtMsgType.BtError, True)
        Finally
            TmpDs = Nothing
            Adp = Nothing
            If Con.State = ConnectionState.Open Then
                Con.Close()
            End If
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Builds a SQL Server connection string from trimmed inputs. sMode 0 uses Windows integrated
    ''' security and ignores sUID and sPWD; any other value uses them as a SQL login. Example:
    ''' server " srv ", database "Data", mode 0 gives "SERVER=srv;Integrated Security=SSPI;Persist
    ''' Security Info=False;DATABASE=Data". Under Access it returns "". A Nothing argument throws in
    ''' Trim, is logged, and also yields "".
    ''' </summary>
    Public Shared Function GetConnectionString(ByVal sServer As String, ByVal sUID As String, _
                                                ByVal sPWD As String, ByVal sDBaseName As String, _
                                                ByVal sMode As Integer) As String
        Dim Con As String = ""
        Try

            If pDataBase_Type = DataBase_Type.SQL_Server Then
                If sMode = 0 Then
                    Con = "SERVER=" + sServer.Trim + ";Integrated Security=SSPI;" + _
                            "Persist Security Info=False;DATABASE=" + sDBaseName.Trim + _
                            ""
                Else
                    Con = "SERVER=" + sServer.Trim + ";UID=" + sUID.Trim + ";PWD=" + _
                            sPWD.Trim + ";DATABASE=" + sDBaseName.Trim + _
                            ""
                End If
            End If

        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, ex.Source, BtMsgType.BtError, True)
        End Try
        Return Con
    End Function

    ''' <summary>
    ''' Access overload. Each path falls back to the other when empty, and only Access_Db goes into
    ''' Data Source, so passing just Access_Main_Db still works. With both empty, Data Source is
    ''' empty. Under SQL Server it returns "". The database password comes from Access_DB_Pass, not
    ''' from a parameter.
    ''' </summary>
    Public Shared Function GetConnectionString(Optional ByVal Access_Main_Db As String = "", Optional ByVal Access_Db As String = "") As String
        Dim Con As String = ""
        Try


            If pDataBase_Type = DataBase_Type.Access Then
                If Access_Main_Db = "" Then
                    Access_Main_Db = Access_Db
                End If
                If Access_Db = "" Then
                    Access_Db = Access_Main_Db
                End If

                Con = " Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" + Access_Db + "; User ID=Admin; Jet OLEDB:Database Password=" + Access_DB_Pass + ""

            End If
        Catch ex As Exception

            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, ex.Source, BtMsgType.BtError, True)
        End Try
        Return Con
    End Function
    Public Shared Function GetKey(ByVal SP_Name As String, Optional ByVal ConType As Integer = DB.Comp) As Long
        Dim iResult As Long

        Try
            If pDataBase_Type = DataBase_Type.SQL_Server Then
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
                Cmd = New SqlCommand(SP_Name)
                Cmd.CommandType = CommandType.StoredProcedure
                Cmd.Connection = Con
                Cmd.Parameters.Add("@Val", SqlDbType.Int).Value = "tbkKey"
                Cmd.Parameters("@Val").Direction = ParameterDirection.Output
                Cmd.ExecuteNonQuery()
                Cmd.Connection = Nothing
                ' Output values are available only after ExecuteNonQuery returns; detaching the
                ' connection first does not clear them.
                iResult = Cmd.Parameters("@Val").Value
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                If Access_Con.State = ConnectionState.Open Then
                    Access_Con.Close()
                End If
                If ConType = DB.Mater Then
                    Access_Con.ConnectionString = ConStrMaster
                ElseIf ConType = DB.Sys Then
                    Access_Con.ConnectionString = ConStrSys
                Else
                    Access_Con.ConnectionString = ConStrComp
                End If
                ' GetMaxCode and ExecuteReader_Access each close Access_Con and reopen it
                ' themselves, and both always use DB.Comp. ConType therefore affects only this
                ' Open.
                Access_Con.Open()

                iResult = GetMaxCode("iKey", "tblKey", "", DB.Comp, "0")
                ' The Update runs through ExecuteReader_Access, which leaves Access_Con open; the
                ' check below closes it. Val turns the key into numeric text for the SQL.
                ExecuteReader_Access(" Update tblKey Set iKey = " & Val(iResult), DB.Comp)
                If Access_Con.State = ConnectionState.Open Then
                    Access_Con.Close()
                End If
            End If
        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, ex.Source, BtMsgType.BtError, True)
        Finally
            If pDataBase_Type = DataBase_Type.SQL_Server Then
                If Con.State = ConnectionState.Open Then
                    Con.Close()
                End If
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                If Access_Con.State = ConnectionState.Open Then
                    Access_Con.Close()
                End If
            End If

        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Binds a ComboBox to "Select DisplayMem , ValueMem From TblNm", with an optional Where and an
    ''' Order By that defaults to the display column. Example: DisplayMem "Distinct Name" with
    ''' ValueMem "Id" queries "Select Distinct Name , Id From T Order By  Name", binds DisplayMember
    ''' "Name" and selects the first item. With no rows, the combo has no data source. The same
    ''' control is returned and also passed ByRef.
    ''' </summary>
    Public Shared Function FillCombo(ByRef Cmb As ComboBox, ByVal TblNm As String, ByVal DisplayMem As String, _
                                     ByVal ValueMem As String, Optional ByVal Whr As String = "", Optional ByVal ConType As clsConnection.DB = DB.Comp, Optional ByVal pSortOrd As String = "") As ComboBox
        Try
            Dim iDs As DataSet
            Dim Qry As String

            Qry = " Select " & DisplayMem & " , " & ValueMem & " From " & TblNm

            If Whr <> "" Then
                Qry = Qry & " Where " & Whr
            End If
            ' InStr returns a position, so any nonzero position counts as True. The first eight
            ' characters, the length of "Distinct", are then removed, which requires the keyword
            ' to come first. The query is already built, so the SQL keeps Distinct; only the
            ' member name and default sort column lose it.
            If InStr(DisplayMem, "Distinct", CompareMethod.Text) Then
                DisplayMem = DisplayMem.Remove(0, 8)
            End If
            If pSortOrd = "" Then
                pSortOrd = DisplayMem
            End If
            Qry = Qry & " Order By " & pSortOrd
            ' Clearing first keeps the old list from showing if the new fill fails or returns no
            ' rows.
            Cmb.DataSource = Nothing
            iDs = New DataSet
            ' FillDataTable returns this same DataSet with the results in table "tbl". If the
            ' query failed there is no table, so Tables(0) throws and the Catch logs it.
            iDs = FillDataTable(Qry, "tbl", iDs, ConType)
            If iDs.Tables(0).Rows.Count > 0 Then
                Cmb.DataSource = iDs.Tables(0)
                Cmb.DisplayMember = DisplayMem.Trim
                Cmb.ValueMember = ValueMem
            End If
            If Cmb.Items.Count > 0 Then
                Cmb.SelectedIndex = 0
            End If
        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, "", BtMsgType.BtError, True)
        Finally
            ' Assigning the function name in Finally makes the combo the result on both success
            ' and failure.
            FillCombo = Cmb
        End Try

    End Function

    ''' <summary>
    ''' Like FillCombo, but copies the rows into a list of StructureCombo items, bound by the member
    ''' names Name and Id. The fixed entries from Arr are appended after the database rows. No Order
    ''' By is added, so rows keep the database's order. Example: Arr {{"All","-1"}} adds an item
    ''' named All with Id -1 at the end.
    ''' </summary>
    Public Shared Function FillComboManualy(ByRef Cmb As ComboBox, ByVal TblNm As String, ByVal DisplayMem As String, _
                                     ByVal ValueMem As String, Optional ByVal Whr As String = "", _
                                     Optional ByVal Arr(,) As String = Nothing, _
                                     Optional ByVal ConTyp As DB = DB.Comp) As ComboBox
        Try
            Dim iDs As DataSet
            Dim Qry As String
            Dim I As Integer
            Dim al As ArrayList

            al = New ArrayList
            Qry = " Select " & DisplayMem & " , " & ValueMem & " From " & TblNm

            If Whr <> "" Then
                Qry = Qry & " Where " & Whr
            End If
            If InStr(DisplayMem, "Distinct", CompareMethod.Text) Then
                DisplayMem = DisplayMem.Remove(0, 8)
            End If
            Cmb.DataSource = Nothing
            ' Items can be cleared only once the data source is removed, because a bound combo
            ' cannot change its own item list.
            Cmb.Items.Clear()
            iDs = New DataSet
            iDs = FillDataTable(Qry, "tbl", iDs, ConTyp)
            With al
                If iDs.Tables(0).Rows.Count > 0 Then
                    For I = 0 To iDs.Tables(0).Rows.Count - 1
                        ' Rows whose first column is null or empty are skipped. Val reads only the
                        ' leading number of the second column's text, so "12a" gives 12 and plain
                        ' text gives 0.
                        If String.IsNullOrEmpty(iDs.Tables(0).Rows(I).Item(0).ToString) = False Then
                            .Add(New StructureCombo((iDs.Tables(0).Rows(I).Item(0).ToString), Val(iDs.Tables(0).Rows(I).Item(1))))
                        End If
                    Next
                End If
            End With
            ' Arr is a two-column array: column 0 holds the display text and column 1 the id. CInt
            ' converts the id, so non-numeric text throws, and the Catch leaves the combo cleared,
            ' because its data source is assigned only after this loop.
            If Arr Is Nothing OrElse Arr.Length = 0 Then
            Else
                For I = 0 To Arr.GetLength(0) - 1
                    al.Add(New StructureCombo(Arr(I, 0), CInt(Arr(I, 1))))
                Next
            End If

            With Cmb
                .DataSource = al
                .DisplayMember = "Name"
                .ValueMember = "Id"
            End With
        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, "", BtMsgType.BtError, True)
        Finally
            FillComboManualy = Cmb
        End Try

    End Function

    ''' <summary>
    ''' Returns the next code for a column: Max(sCodeField) plus one, read through FillDataTable
    ''' into the shared TmpDs. No rows, or an error, gives 0, because the function result is then
    ''' never assigned.
    ''' </summary>
    Public Shared Function GetMaxCode(ByVal sCodeField As String, ByVal sTableName As String, _
                                      Optional ByVal sWhereCondition As String = "", _
                                      Optional ByVal ConType As Integer = DB.Comp, _
                                      Optional ByVal sDefaultValue As String = "0") As Integer
        Dim sQuery As String
        Try
            If sWhereCondition = "" Then
                sQuery = " Select Max(" & sCodeField & ") as MaxCode  From " & sTableName
            Else
                sQuery = " Select Max(" & sCodeField & ") as MaxCode  From " & sTableName & " Where " & sWhereCondition
            End If

            TmpDs = Nothing
            TmpDs = New DataSet
            ' sTableName also names the DataTable. Tables(0) is safe to read because the DataSet
            ' is new and holds only this result.
            TmpDs = FillDataTable(sQuery, sTableName, TmpDs, ConType)
            If TmpDs.Tables(0).Rows.Count > 0 Then

                ' The IsDBNull test is applied to ToString text, which is a String and never
                ' DBNull. A NULL Max from an empty table becomes "", Val gives 0, and the result
                ' is 1. Codes up to 41 give 42.
                GetMaxCode = IIf(IsDBNull(TmpDs.Tables(0).Rows(0).Item(0).ToString), 0, _
                Val(TmpDs.Tables(0).Rows(0).Item(0).ToString) + 1)
            Else
                GetMaxCode = 0
            End If
            TmpDs = Nothing
        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, "", BtMsgType.BtError, False)
        End Try
    End Function

    Public Shared Function GetMax_Ticket_No(ByVal sCodeField As String, ByVal sTableName As String, _
                                      Optional ByVal sWhereCondition As String = "", _
                                      Optional ByVal ConType As Integer = DB.Comp, _
                                      Optional ByVal sDefaultValue As String = "0") As Integer
        Dim sQuery As String
        Try
            If pDataBase_Type = DataBase_Type.SQL_Server Then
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
                Cmd = New SqlCommand("GetTicket_No")
                Cmd.CommandType = CommandType.StoredProcedure
                Cmd.Connection = Con

                Cmd.Parameters.Add("@Val", SqlDbType.Int).Value = "0"

                Cmd.Parameters("@Val").Direction = ParameterDirection.Output

                Cmd.ExecuteNonQuery()
                Cmd.Connection = Nothing
                GetMax_Ticket_No = Cmd.Parameters("@Val").Value


            ElseIf pDataBase_Type = DataBase_Type.Access Then
                If sWhereCondition = "" Then
                    sQuery = " Select Max(" & sCodeField & ") as MaxCode  From " & sTableName
                Else
                    sQuery = " Select Max(" & sCodeField & ") as MaxCode  From " & sTableName & " Where " & sWhereCondition
                End If

                TmpDs = Nothing
                TmpDs = New DataSet
                TmpDs = FillDataTable(sQuery, sTableName, TmpDs, ConType)
                If TmpDs.Tables(0).Rows.Count > 0 Then

                    GetMax_Ticket_No = IIf(IsDBNull(TmpDs.Tables(0).Rows(0).Item(0).ToString), 0, Val(TmpDs.Tables(0).Rows(0).Item(0).ToString) + 1)
                Else
                    GetMax_Ticket_No = 0
                End If
                TmpDs = Nothing
            End If
        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, "", BtMsgType.BtError, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first column of the first row of any query as text. No rows, a DBNull value or
    ''' an error all give sDefaultValue. The default is assigned first, so the Catch path keeps it.
    ''' Example: a lookup that matches nothing returns "" by default.
    ''' </summary>
    Public Shared Function GetCode2Name(ByVal sQueryString As String, _
                                      Optional ByVal ConType As Integer = DB.Comp, _
                                      Optional ByVal sDefaultValue As String = "") As String
        GetCode2Name = sDefaultValue
        Try
            TmpDs = Nothing
            TmpDs = New DataSet
            ' FillDataTable, not FillDataSet, so the result lands in this new DataSet rather than
            ' in whatever TmpDs held before.
            TmpDs = FillDataTable(sQueryString, "tbl", TmpDs, ConType)
            If TmpDs.Tables(0).Rows.Count > 0 Then

                GetCode2Name = IIf(IsDBNull(TmpDs.Tables(0).Rows(0).Item(0)), sDefaultValue, _
                TmpDs.Tables(0).Rows(0).Item(0).ToString)
            End If
            TmpDs = Nothing
        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, "", BtMsgType.BtError, False)
        End Try
    End Function

    ''' <summary>
    ''' Opens the long-lived connection and leaves it open, returning True on success. Under Access
    ''' it reuses Access_ConTest, which CheckConnection also uses. Each call should be paired with
    ''' CloseDataConnection. On failure the error is logged, the connection is closed if it opened,
    ''' and False is returned.
    ''' </summary>
    Public Shared Function OpenDataConnection(Optional ByVal ConType As Integer = DB.Comp) As Boolean
        Dim iResult As Boolean = False
        Try
            If pDataBase_Type = DataBase_Type.SQL_Server Then
                If DataCon.State = ConnectionState.Open Then
                    DataCon.Close()
                End If
                If ConType = DB.Mater Then
                    DataCon.ConnectionString = ConStrMaster
                ElseIf ConType = DB.Sys Then
                    DataCon.ConnectionString = ConStrSys
                Else
                    DataCon.ConnectionString = ConStrComp
                End If

                DataCon.Open()
                iResult = True
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                'Checp connection for MS Access Database
                If Access_ConTest.State = ConnectionState.Open Then
                    Access_ConTest.Close()
                End If
                If ConType = DB.Mater Then
                    Access_ConTest.ConnectionString = ConStrMaster
                ElseIf ConType = DB.Sys Then
                    Access_ConTest.ConnectionString = ConStrSys
                Else
                    Access_ConTest.ConnectionString = ConStrComp
                End If
                Access_ConTest.Open()
                iResult = True
            End If

        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, "", BtMsgType.BtError, False)
            If pDataBase_Type = DataBase_Type.SQL_Server Then
                If DataCon.State = ConnectionState.Open Then
                    DataCon.Close()
                End If

            ElseIf pDataBase_Type = DataBase_Type.Access Then
                If Access_ConTest.State = ConnectionState.Open Then
                    Access_ConTest.Close()
                End If
            End If

        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Closes whichever long-lived connection OpenDataConnection opened. Finally also closes
    ''' DataCon if it is still open, even under Access.
    ''' </summary>
    Public Shared Sub CloseDataConnection()
        Try
            If pDataBase_Type = DataBase_Type.SQL_Server Then
                DataCon.Close()
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                Access_ConTest.Close()
            End If

        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, "", BtMsgType.BtError, False)

        Finally

            ' Runs whatever the database type, so DataCon is closed even if the branch above
            ' threw.
            If DataCon.State = ConnectionState.Open Then
                DataCon.Close()
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Returns a scalar result as an Integer, without a transaction. Example: a count over five
    ''' rows gives 5. A query with no rows yields Nothing, which becomes 0. Failure also returns 0,
    ''' the same value as a zero count, unlike RecordExist's -1.
    ''' </summary>
    Public Shared Function ExecuteScalar(ByVal sStr As String, Optional ByVal ConType As Integer = DB.Comp) As Integer
        Dim iResult As Integer = 0
        Dim dr As SqlDataReader

        Try
            If pDataBase_Type = DataBase_Type.SQL_Server Then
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
                dr = Nothing
                Cmd = New SqlCommand(sStr, Con)
                Cmd.CommandType = CommandType.Text
                Con.Open()
                iResult = Cmd.ExecuteScalar
                dr = Nothing
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                If Access_Con.State = ConnectionState.Open Then
                    Access_Con.Close()
                End If
                If ConType = DB.Mater Then
                    Access_Con.ConnectionString = ConStrMaster
                ElseIf ConType = DB.Sys Then
                    Access_Con.ConnectionString = ConStrSys
                Else
                    Access_Con.ConnectionString = ConStrComp
                End If
                Dim Access_dr As OleDbDataReader
                Access_dr = Nothing
                Access_Cmd = New OleDbCommand(sStr, Access_Con)
                Access_Cmd.CommandType = CommandType.Text
                Access_Con.Open()
                iResult = Access_Cmd.ExecuteScalar
                Access_dr = Nothing
            End If

        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, sStr, BtMsgType.BtError, True)

        Finally
            If pDataBase_Type = DataBase_Type.SQL_Server Then
                If Con.State = ConnectionState.Open Then Con.Close()
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                If Access_Con.State = ConnectionState.Open Then Access_Con.Close()
            End If
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Access only. Returns OLE DB schema information from the chosen database. "Views" is
    ''' requested with no restrictions; any other collection name uses tblName as its restriction
    ''' array. Positions in that array follow the provider's restriction columns for the collection.
    ''' The comparison is case-sensitive, so "views" takes the restricted path. Returns Nothing on
    ''' failure.
    ''' </summary>
    Public Shared Function GetSchema(ByVal objType As String, ByVal tblName() As String, _
                                     Optional ByVal ConType As Integer = DB.Comp) As DataTable
        Dim Dt As DataTable
        Dt = Nothing
        Try
            If Access_Con.State = ConnectionState.Open Then Access_Con.Close()
            If ConType = DB.Mater Then
                Access_Con.ConnectionString = ConStrMaster
            ElseIf ConType = DB.Sys Then
                Access_Con.ConnectionString = ConStrSys
            Else
                Access_Con.ConnectionString = ConStrComp
            End If
            Access_Con.Open()
            If objType = "Views" Then
                Dt = Access_Con.GetSchema(objType)
            Else
                Dt = Access_Con.GetSchema(objType, tblName)
            End If

            Access_Con.Close()
        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, "", BtMsgType.BtError, True)
            If Access_Con.State = ConnectionState.Open Then Access_Con.Close()
        End Try
        Return Dt
    End Function

    ''' <summary>
    ''' Runs one statement against the database file at MDB_Path on its own new connection, apart
    ''' from the other fields. An empty MDB_Path leaves at once with False. Errors are shown in a
    ''' message box instead of the log, and also return False.
    ''' </summary>
    Public Shared Function ExicuteNoneQuery_MDB(ByVal sStr As String) As Boolean
        Dim iResult As Boolean = False
        Try
            ' Exit Try skips the Catch and goes straight to the Return, so the result stays False.
            If MDB_Path = "" Then Exit Try
            ConStr_MDB = " Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" + MDB_Path + "; User ID=Admin; "
            Con_MDB = New OleDb.OleDbConnection(ConStr_MDB)
            If Con_MDB.State = ConnectionState.Open Then Con_MDB.Close()
            Con_MDB.Open()
            Cmd_MDB = New OleDb.OleDbCommand(sStr, Con_MDB)
            Cmd_MDB.CommandType = CommandType.Text
            Cmd_MDB.ExecuteNonQuery()
            Con_MDB.Close()
            iResult = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return iResult
    End Function

    '================= SQL Connection Code ============================

#Region " Public Methods "

    ''' <summary>
    ''' Pumps the UI message queue iNo + 1 times, because the loop includes both 0 and iNo; a
    ''' negative iNo runs none. It waits by handling pending events, not for a fixed time.
    ''' </summary>
    Public Shared Sub Wait(ByVal iNo As Integer)
        Dim I As Integer
        Try
            For I = 0 To iNo
                Application.DoEvents()
            Next
        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, "", BtMsgType.BtError, True)
        End Try
    End Sub

#End Region

#Region " Private Methods "

    Public Shared Function Get_Max_Slip_Ticket_No() As String
        Dim iResult As String = ""
        Dim MaxID As Integer
        Try
            If pDataBase_Type = DataBase_Type.SQL_Server Then
                If Con.State = ConnectionState.Open Then
                    Con.Close()
                End If
                Con.ConnectionString = ConStrComp
                Con.Open()
                Cmd = New SqlCommand("Get_Max_Ticket_No")
                Cmd.CommandType = CommandType.StoredProcedure
                Cmd.Connection = Con
                ' All three identifiers are sent as NVarChar, whatever their type in the calling
                ' code.
                Cmd.Parameters.Add("@pCoCode", SqlDbType.NVarChar).Value = CoCode
                Cmd.Parameters.Add("@pYearID", SqlDbType.NVarChar).Value = YearID
                Cmd.Parameters.Add("@pUserID", SqlDbType.NVarChar).Value = UserID
                Cmd.Parameters.Add("@pTicket_No", SqlDbType.Int).Value = 0
                Cmd.Parameters("@pTicket_No").Direction = ParameterDirection.Output
                Cmd.ExecuteNonQuery()
                Cmd.Connection = Nothing
                iResult = Cmd.Parameters("@pTicket_No").Value

            ElseIf pDataBase_Type = DataBase_Type.Access Then
                If Access_Con.State = ConnectionState.Open Then
                    Access_Con.Close()
                End If
                Access_Con.ConnectionString = ConStrComp
                Access_Con.Open()
                Access_Cmd = New OleDbCommand
                Access_Cmd.CommandType = CommandType.Text
                Access_Cmd.Connection = Access_Con
                ' The values are joined in without quotes, so CoCode, YearID and UserID must hold
                ' numeric text for the insert to parse. CDate turns the formatted date text back
                ' into a date value.
                Access_Cmd.CommandText = " Insert Into tblSlip ( CoCode, YearID, UserID,  EntryDate  ) " & _
                                         " Values  ( " & CoCode & ", " & YearID & ", " & UserID & "" & _
                                         " , CDate('" & Format(Now.Date, "yyyy/MM/dd") & "')) "

                Access_Cmd.ExecuteNonQuery()
                ' @@IDENTITY gives the last autonumber produced on this connection. It must
                ' therefore run on the same open connection, right after the insert and before
                ' closing.
                Access_Cmd.CommandText = "SELECT @@IDENTITY"
                MaxID = Access_Cmd.ExecuteScalar()
                If Access_Con.State = ConnectionState.Open Then
                    Access_Con.Close()
                End If
                ' The Integer is converted to text on assignment to the String result.
                iResult = MaxID
            End If

        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, ex.Source, BtMsgType.BtError, True)
        Finally
            If pDataBase_Type = DataBase_Type.SQL_Server Then
                If Con.State = ConnectionState.Open Then
                    Con.Close()
                End If
            ElseIf pDataBase_Type = DataBase_Type.Access Then
                If Access_Con.State = ConnectionState.Open Then
                    Access_Con.Close()
                End If
            End If
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Shifts every character code by 11, up for Enctrypt and down for Decript, so each undoes the
    ''' other. Example: "abc" becomes "lmn" and back again. Any other iType returns "". An error is
    ''' logged and also returns "".
    ''' </summary>
    Public Shared Function Password_Encript_Decript(ByVal sPass As String, ByVal iType As Short) As String
        Dim iResult As String = ""
        Try

            Dim sEncrpt As String = ""
            Dim chrPshNo As Char
            Dim chrPshNo2 As Char
            If iType = Encript_Decript_Type.Enctrypt Then
                For Each chrPshNo In sPass
                    ' Asc gives the character code and Chr maps the shifted code back to a
                    ' character, so "a" (97) becomes code 108, "l".
                    sEncrpt = sEncrpt & Chr(Asc(chrPshNo) + 11)
                Next
            ElseIf iType = Encript_Decript_Type.Decript Then
                For Each chrPshNo2 In sPass
                    sEncrpt = sEncrpt & Chr(Asc(chrPshNo2) - 11)
                Next
            End If

            iResult = sEncrpt


        Catch ex As Exception
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, ex.Source, BtMsgType.BtError, True)
        End Try
        Return iResult
    End Function

#End Region

End Class
