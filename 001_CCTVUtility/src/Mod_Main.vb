''' <summary>
''' Startup helpers. They load the mail sender settings, check that the SQL Server databases named
''' in the XML settings file exist, build their connection strings, and load the current company's
''' settings into DsGlobalMaster. Check_DataBase_Connection fills the global ConStrMaster, ConStrSys
''' and ConStrComp in that order. Every routine here catches exceptions and discards them, so
''' callers see only the return value or an unchanged or empty result.
''' </summary>
Module Mod_Main
    Dim clsIni As New clsIniFile
    Dim cls_Mail_Sche As New Cls_Mail_Scheduler

    Private Sender_Mail_Id As String = String.Empty
    Private Sender_Pass As String = String.Empty
    Private Sender_Name As String = String.Empty
    Private Server_Host_Name As String = String.Empty

    Public Function On_Start() As Boolean
        Dim Result As Boolean
        Try

            ' Each setting defaults to "" when it is not found, so a missing value shows up as
            ' empty text rather than an error.
            Server_Host_Name = GetSettingValues("Server_Host_Name", "")
            Sender_Mail_Id = GetSettingValues("Sender_Mail_Id", "")
            Sender_Pass = GetSettingValues("Sender_Pass", "")
            Sender_Name = GetSettingValues("Sender_Name", "")

            If Sender_Mail_Id = "" Or Sender_Pass = "" Or Server_Host_Name = "" Then
            Else

            End If


        Catch ex As Exception
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Checks Master, then MainDB, then CompDB, and stops at the first that fails. Connection
    ''' strings set before the failure stay set and later ones are left as they were. It returns
    ''' True only when all three pass. An exception also gives False, because the result is set to
    ''' False first.
    ''' </summary>
    Public Function Check_DataBase_Connection() As Boolean
        Try
            Check_DataBase_Connection = False
            ' A missing settings file, or one that cannot be parsed, ends the check here with
            ' False.
            If Not clsIni.iniFileRead(sIniPath) Then Exit Function
            If CheckDatabaseExist(clsIni.pSqlServerNm, clsIni.pSqlUserNm, clsIni.pSqlPass, "Master", clsIni.pMode) Then
                ConStrMaster = GetConnectionString(clsIni.pSqlServerNm, clsIni.pSqlUserNm, clsIni.pSqlPass, "Master", clsIni.pMode)
            Else : Exit Function : End If

            If CheckDatabaseExist(clsIni.pSqlServerNm, clsIni.pSqlUserNm, clsIni.pSqlPass, "" & MainDB & "", clsIni.pMode) Then
                ConStrSys = GetConnectionString(clsIni.pSqlServerNm, clsIni.pSqlUserNm, clsIni.pSqlPass, "" & MainDB & "", clsIni.pMode)
            Else : Exit Function : End If

            If CheckDatabaseExist(clsIni.pSqlServerNm, clsIni.pSqlUserNm, clsIni.pSqlPass, "" & CompDB & "", clsIni.pMode) Then
                ConStrComp = GetConnectionString(clsIni.pSqlServerNm, clsIni.pSqlUserNm, clsIni.pSqlPass, "" & CompDB & "", clsIni.pMode)
            Else : Exit Function : End If

            Check_DataBase_Connection = True
        Catch ex As Exception
        End Try

    End Function


    Public Sub Fill_Global_Setting()
        Try
            Dim sSql As String
            ' Any earlier DataSet is dropped first. If the fill throws, DsGlobalMaster is left as
            ' an empty new DataSet.
            DsGlobalMaster = Nothing
            DsGlobalMaster = New System.Data.DataSet
            ' Selects the tblCompanySetting rows for the current CoCode, and FillDataTable loads
            ' them into a table of the same name.
            sSql = " Select * From tblCompanySetting Where CoCode = " & CoCode

            DsGlobalMaster = FillDataTable(sSql, "tblCompanySetting", DsGlobalMaster, DB.Comp)

        Catch ex As Exception

        End Try
    End Sub

End Module
