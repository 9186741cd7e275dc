''' <summary>
''' Holds application-wide state shared across the program: database names, the current edit
''' command, a default form key, company and year identifiers, date format strings and paths built
''' from the executable's startup folder. Its enums give the numeric codes used for commands, combo
''' storage, SQL login mode and complaint type, source and status.
''' </summary>
Module ModVariable
    Public HandelCancelEvent As Boolean
    Public Enum DB
        None = 0
        Mater = 1
        Sys = 2
        Comp = 3
    End Enum
    Public MainDB As String = "Main_CCD_Db"
    Public CompDB As String = "CCD_DB"
    Public ServerStatus As Boolean
    Enum ArCommand
        ArCommandNone = 0
        ArCommandAdd = 1
        ArCommandEdit = 2
        ArUpdate = 3
        ArCommandDelete = 4
    End Enum
    Public Command As ArCommand
    Public iDefaultFormKey As Integer

    Enum ComboValueType
        StoreValueMember = 0
        StoreSelectedIndex = 1
        StoreText = 2
        None = 3
    End Enum

    Enum SqlModeType
        WondowsMode = 0
        MixMode = 1
    End Enum
    Enum None_All
        ALL = -1
        None = 0
    End Enum
#Region "Form Close"
    ''' <summary>
    ''' Drops the module's reference to the shared master DataSet at shutdown; any exception is
    ''' swallowed, so closing cannot fail here.
    ''' </summary>
    Sub RunApplicationEnd()
        Try
            ModVariable.DsGlobalMaster = Nothing
        Catch ex As Exception

        End Try
    End Sub
#End Region

    Enum Complain_Type
        Warranty = 0
        AMC = 1
        Chargeable = 2
    End Enum

    Enum Complain_Source
        Phone = 0
        E_Mail = 1
        Other = 2
    End Enum

    Enum Complain_Status
        Pending = 0
        On_Progress = 1
        Complate = 2
        Not_Attended = 3
        Allocated_To = 4
        Pending_For_Meterial = 5
        Pending_For_Conformation = 6
        Under_Observation = 7
    End Enum

    Public IsLiecenceExpire As Boolean
    Public DsGlobalMaster As New DataSet


#Region "Main Desktop Form Variable List"
    Public CoCode As Integer = 1, YearID As Integer = 1

#End Region

#Region "Date Formate"

    Public DateFormatShow As String = "dd/MM/yyyy"
    Public DateFormatStore As String = "yyyy/MM/dd"
    ''' <summary>
    ''' "hh" is the 12-hour clock with no AM/PM designator, so 13:05 and 01:05 both format as
    ''' "01:05:00".
    ''' </summary>
    Public DateTimeFormat As String = "hh:mm:ss"

#End Region

#Region "Path"

    Public sIniPath As String = Application.StartupPath & "\IniAsset.xml"
    ''' <summary>
    ''' ModErrorHand writes its monthly log into an ErrorLog folder beneath this path.
    ''' </summary>
    Public sError_Log_Path As String = Application.StartupPath
    Public sExcel_Folder_Path As String = Application.StartupPath

#End Region

End Module
