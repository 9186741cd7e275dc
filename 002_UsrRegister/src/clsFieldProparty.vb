''' <summary>
''' Metadata for one form field: its storage, validation, grid column and combo source.
''' </summary>
Public Class clsFieldProparty

#Region "Global Variable"

    ''' <summary>
    ''' Backing field for pMaxLen. It reads as 0 until it is set, and nothing in this class compares
    ''' it with any text length or rejects negative values.
    ''' </summary>
    Private m_pMaxLen As Integer
    ''' <summary>
    ''' Each instance holds its own expiry checker, and several getters consult it on every access.
    ''' </summary>
    Private clsExp As New ClsExpire
    ''' <summary>
    ''' pComboValueType, pDeleteForPkFk, pColType and pFormFieldType hold integer codes that callers
    ''' interpret. They are stored without range checks and read as 0 until assigned.
    ''' </summary>
    Private m_pComboValueType As Integer
    Private m_pDeleteForPkFk As Integer
    ''' <summary>
    ''' These string fields start as Nothing, not as an empty string, so a caller reading a property
    ''' that was never assigned gets Nothing back.
    ''' </summary>
    Private m_pColHeaderText As String
    Private m_pCmbList As String
    Private m_pColWidth As Integer
    Private m_pCmbWhereCondition As String
    Private m_pCmbValueMember As String
    Private m_pCmbDisplayMember As String
    Private m_pCmbTabelNm As String
    Private m_pColType As Integer
    Private m_pFormFieldType As Integer
    ''' <summary>
    ''' Typed as Object, so any value can be stored here. The getter decides whether the caller
    ''' actually sees it.
    ''' </summary>
    Private m_pControlNm As Object
    ''' <summary>
    ''' These Boolean flags default to False, so a field takes part in saving, updating, duplicate
    ''' or empty checks only after its matching property is set to True.
    ''' </summary>
    Private m_pUpdatFld As Boolean
    Private m_pSaveFld As Boolean
    Private m_pCheckDuplicate As Boolean
    Private m_pCheckEmpty As Boolean
    Private m_pReplaceStr As Boolean

    ''' <summary>
    ''' The data type name is kept as free text, and no check ties it to the column or control type
    ''' codes.
    ''' </summary>
    Private m_DataType As String
    Private m_FldName As String
    Private m_TblName As String

#End Region

    Public Property pComboValueType() As Integer
        Get
            Return m_pComboValueType
        End Get
        Set(ByVal Value As Integer)
            m_pComboValueType = Value
        End Set
    End Property

    Public Property pTblName() As String
        Get
            Return m_TblName
        End Get
        Set(ByVal Value As String)
            m_TblName = Value
        End Set
    End Property
    ''' <summary>
    ''' Once the licence has expired, the getter returns an empty string and the setter stores an
    ''' empty string. Values set before expiry are also hidden.
    ''' </summary>
    Public Property pFldName() As String
        Get
            ' Expire_Check is evaluated again on every read rather than once per instance, so each
            ' read returns whatever the check reports at that moment.
            If clsExp.Expire_Check = False Then
                Return m_FldName
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            ' The setter consults the same check. When it reports expiry, the assignment
            ' overwrites any earlier name with an empty string, so that name cannot come back even
            ' if a later check passes.
            If clsExp.Expire_Check = False Then
                m_FldName = Value
            Else
                m_FldName = ""
            End If
        End Set
    End Property
    Public Property pDataType() As String
        Get
            Return m_DataType
        End Get
        Set(ByVal Value As String)
            m_DataType = Value
        End Set
    End Property
    Public Property pReplaceStr() As Boolean
        Get
            Return m_pReplaceStr
        End Get
        Set(ByVal Value As Boolean)
            m_pReplaceStr = Value
        End Set
    End Property

    Public Property pCheckDuplicate() As Boolean
        Get
            Return m_pCheckDuplicate
        End Get
        Set(ByVal Value As Boolean)
            m_pCheckDuplicate = Value
        End Set
    End Property
    Public Property pUpdatFld() As Boolean
        Get
            Return m_pUpdatFld
        End Get
        Set(ByVal Value As Boolean)
            m_pUpdatFld = Value
        End Set
    End Property

    ''' <summary>
    ''' After expiry the getter returns Nothing, but unlike pFldName the setter still stores the
    ''' value.
    ''' </summary>
    Public Property pControlNm() As Object
        Get
            ' Only the getter consults the check, and the stored object itself is left untouched.
            ' It is returned again on any later read where Expire_Check is False.
            If clsExp.Expire_Check = False Then
                Return m_pControlNm
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As Object)
            m_pControlNm = Value
        End Set
    End Property

    Public Property pSaveFld() As Boolean
        Get
            Return m_pSaveFld
        End Get
        Set(ByVal Value As Boolean)
            m_pSaveFld = Value
        End Set
    End Property

    Public Property pCheckEmpty() As Boolean
        Get
            Return m_pCheckEmpty
        End Get
        Set(ByVal Value As Boolean)
            m_pCheckEmpty = Value
        End Set
    End Property

    Public Property pColType() As Integer
        Get
            Return m_pColType
        End Get
        Set(ByVal Value As Integer)
            m_pColType = Value
        End Set
    End Property


    Public Property pFormFieldType() As Integer
        Get
            Return m_pFormFieldType
        End Get
        Set(ByVal Value As Integer)
            m_pFormFieldType = Value
        End Set
    End Property
    Public Property pCmbTabelNm() As String
        Get
            Return m_pCmbTabelNm
        End Get
        Set(ByVal Value As String)
            m_pCmbTabelNm = Value
        End Set
    End Property
    Public Property pCmbDisplayMember() As String
        Get
            Return m_pCmbDisplayMember
        End Get
        Set(ByVal Value As String)
            m_pCmbDisplayMember = Value
        End Set
    End Property
    Public Property pCmbValueMember() As String
        Get
            Return m_pCmbValueMember
        End Get
        Set(ByVal Value As String)
            m_pCmbValueMember = Value
        End Set
    End Property


    ''' <summary>
    ''' Condition text for the combo source query, stored as given.
    ''' </summary>
    Public Property pCmbWhereCondition() As String
        Get
            ' The text is handed back exactly as it was assigned, with no trimming, quoting or
            ' escaping added here.
            Return m_pCmbWhereCondition
        End Get
        Set(ByVal Value As String)
            m_pCmbWhereCondition = Value
        End Set
    End Property
    Public Property pColWidth() As Integer
        Get
            Return m_pColWidth
        End Get
        Set(ByVal Value As Integer)
            ' The width is stored as given, and 0 is what callers get when it was never set.
            m_pColWidth = Value
        End Set
    End Property
    ''' <summary>
    ''' Combo entries given as a list, as an alternative to a table source.
    ''' </summary>
    Public Property pCmbList() As String
        Get
            ' The list string is not split or parsed in this class, so its format is whatever the
            ' consuming code expects.
            Return m_pCmbList
        End Get
        Set(ByVal Value As String)
            m_pCmbList = Value
        End Set
    End Property
    Public Property pColHeaderText() As String
        Get
            Return m_pColHeaderText
        End Get
        Set(ByVal Value As String)
            m_pColHeaderText = Value
        End Set
    End Property
    Public Property pDeleteForPkFk() As Integer
        Get
            ' Kept as an Integer rather than a Boolean, with no range check. A value that was
            ' never set reads as 0.
            Return m_pDeleteForPkFk
        End Get
        Set(ByVal Value As Integer)
            m_pDeleteForPkFk = Value
        End Set
    End Property
    Public Property pMaxLen() As Integer
        Get
            ' Returns 0 when never assigned, so callers treating 0 as a real limit would allow no
            ' characters.
            Return m_pMaxLen
        End Get
        Set(ByVal Value As Integer)
            m_pMaxLen = Value
        End Set
    End Property


End Class
