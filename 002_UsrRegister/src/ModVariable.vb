''' <summary>
''' Holds process-wide settings and session state shared across the application: file locations
''' under the startup folder, database names, login and rights flags, and toolbar item keys.
''' ModLicense reads sSection_Name and sMSG_Title and writes ServerStatus, sWb_ID and
''' Is_CCTV_License_Enable, so those values depend on whether the license checks have run yet.
''' </summary>
Public Module ModVariable
    Public sIniPath As String = Application.StartupPath & "\IniAsset.xml"
    Public Enum USerType
        Administratore
        User
    End Enum
    ''' <summary>
    ''' Folder paths end with a backslash so that callers can append a file name directly.
    ''' </summary>
    Public sCCTV_Folder_Path_Temp As String = Application.StartupPath & "\CCTV Temp Image\"
    Public sCCTV_Folder_Path As String = String.Empty
    Public sSound_Path As String = Application.StartupPath & "\Sound_Instruction\Mp3\"
    ''' <summary>
    ''' Starts as True and keeps that value until CCTV_License_Checking_3_12 completes and sets it
    ''' to its own result.
    ''' </summary>
    Public Is_CCTV_License_Enable As Boolean = True
    Public Is_CCTV_Enable As Boolean = True
    Public bln_Active_Suppress_All_Massage As Boolean = False
    Public sMSG_Title As String = "Soldetro Solution [support@vendor.example]"
    ''' <summary>
    ''' ModLicense reads and writes every license entry under this INI section.
    ''' </summary>
    Public sSection_Name As String = ""
    Public bln_Active_Instruction_Sound As Boolean = False

    Public iMDI_Statusbar As New System.Windows.Forms.StatusStrip()
    Public iMDI_ToolStrip As New System.Windows.Forms.ToolStrip()

    Public HandelCancelEvent As Boolean
    Public iDefaultFormKey As Integer
    Public pDataBase_Type As Short = 0
    Public MainDB As String = "WehingDB"
    Public CompDB As String = "WehingDB"
    Public Access_Main_DB_Pass As String = "<MAIN_DB_PASSWORD>"
    Public Access_DB_Pass As String = "<DB_PASSWORD>"
    Public TrueValue As String = String.Empty
    Public FalseValue As String = String.Empty
    Public LoginStatus As Integer
    ''' <summary>
    ''' The license checks set this to False when the dongle is missing or a key is refused.
    ''' </summary>
    Public ServerStatus As Boolean
    ''' <summary>
    ''' Filled by Check_License from the Weighbridge_Name INI entry, falling back to "wb1".
    ''' </summary>
    Public sWb_ID As String = ""


    Public iUserType As Integer
    Public UserName As String
    Public UserID As Integer

    Public CoCode As Integer = 1
    Public YearID As Integer = 1


    Public RightAdd As Boolean
    Public RightEdit As Boolean
    Public RightDelete As Boolean
    Public RightView As Boolean
    ''' <summary>
    ''' Each value is "TL" followed by an action word, giving fixed keys for the toolbar actions.
    ''' </summary>
    Public Const BAdd As String = "TLAdd"
    Public Const BSearch As String = "TLSearch"
    Public Const BSave As String = "TLSave"
    Public Const BDelete As String = "TLDelete"
    Public Const BFirst As String = "TLFirst"
    Public Const BPriv As String = "TLPrivious"
    Public Const BNext As String = "TLNext"
    Public Const BLast As String = "TLLast"
    Public Const BExit As String = "TLExit"
    Public Const BFasle As String = "TLFalse"
    Public Const BTrue As String = "TLTrue"
    Public Const BCurPos As String = "TLCurPos"
    Public Const BRefresh As String = "TLRefresh"
    Public Const BEdit As String = "TLEdit"
    Public Const BExport As String = "TLExport"
    Public Const BSaveAs As String = "TLSaveAs"
    Public Const BPrint As String = "TLPrint"


End Module
