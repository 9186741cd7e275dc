''' <summary>
''' Holds the session's company, user, database and year settings as read-write properties, each
''' backed by a private field that its getter and setter pass through unchanged. No property checks,
''' converts or trims its value, so whatever a caller stores is exactly what every later reader
''' gets. Until set, the Integer properties read as 0, pClosedYear as False, the String properties
''' as Nothing, and PDt as the default Date.
''' </summary>
Public Class clsCompanyVariable
    ''' <summary>
    ''' Any Integer is accepted; this class gives the value no meaning and starts it at 0.
    ''' </summary>
    Public Property Application_Initialize() As Integer
        Get
            Return m_Application_Initialize
        End Get
        Set(ByVal value As Integer)
            m_Application_Initialize = value
        End Set
    End Property
    Private m_Application_Initialize As Integer
    Public Property pDataBase_Type() As String
        Get
            Return m_pDataBase_Type
        End Get
        Set(ByVal value As String)
            m_pDataBase_Type = value
        End Set
    End Property
    Private m_pDataBase_Type As String
    ''' <summary>
    ''' Stored and returned exactly as given, with no encoding or masking done here.
    ''' </summary>
    Public Property pSqlPass() As String
        Get
            Return m_pSqlPass
        End Get
        Set(ByVal value As String)
            m_pSqlPass = value
        End Set
    End Property
    Private m_pSqlPass As String
    ''' <summary>
    ''' pCompCode and pUserId are independent integers; nothing here ties a user to a company.
    ''' </summary>
    Public Property pCompCode() As Integer
        Get
            Return m_pCompCode
        End Get
        Set(ByVal value As Integer)
            m_pCompCode = value
        End Set
    End Property
    Private m_pCompCode As Integer
    Public Property pUserId() As Integer
        Get
            Return m_pUserId
        End Get
        Set(ByVal value As Integer)
            m_pUserId = value
        End Set
    End Property
    Private m_pUserId As Integer
    Public Property pUserNM() As String
        Get
            Return m_pUserNM
        End Get
        Set(ByVal value As String)
            m_pUserNM = value
        End Set
    End Property
    Private m_pUserNM As String

    Public Property pCompNm() As String
        Get
            Return m_pCompNm
        End Get
        Set(ByVal value As String)
            m_pCompNm = value
        End Set
    End Property
    Private m_pCompNm As String

    Public Property pPass() As String
        Get
            Return m_pPass
        End Get
        Set(ByVal value As String)
            m_pPass = value
        End Set
    End Property
    Private m_pPass As String
    Public Property pSqlServerNm() As String
        Get
            Return m_pSqlServerNm
        End Get
        Set(ByVal value As String)
            m_pSqlServerNm = value
        End Set
    End Property
    Private m_pSqlServerNm As String
    Public Property pSqlCompDbNm() As String
        Get
            Return m_pSqlCompDbNm
        End Get
        Set(ByVal value As String)
            m_pSqlCompDbNm = value
        End Set
    End Property
    Private m_pSqlCompDbNm As String

    ''' <summary>
    ''' The main and company database names are set separately, and nothing here keeps them in step.
    ''' </summary>
    Public Property pSqlMainDbNm() As String
        Get
            Return m_pSqlMainDbNm
        End Get
        Set(ByVal value As String)
            m_pSqlMainDbNm = value
        End Set
    End Property
    Private m_pSqlMainDbNm As String
    ''' <summary>
    ''' pYearId, pCurentYear, pStartDate and pEndDate are set separately; nothing here derives one
    ''' from another or keeps them consistent.
    ''' </summary>
    Public Property pYearId() As Integer
        Get
            Return m_pYearId
        End Get
        Set(ByVal value As Integer)
            m_pYearId = value
        End Set
    End Property
    Private m_pYearId As Integer
    Public Property pVersion() As String
        Get
            Return m_pVersion
        End Get
        Set(ByVal value As String)
            m_pVersion = value
        End Set
    End Property
    Private m_pVersion As String
    Public Property pMode() As Integer
        Get
            Return m_pMode
        End Get
        Set(ByVal value As Integer)
            m_pMode = value
        End Set
    End Property
    Private m_pMode As Integer

    Public Property pSqlUserNm() As String
        Get
            Return m_pSqlUserNm
        End Get
        Set(ByVal value As String)
            m_pSqlUserNm = value
        End Set
    End Property
    Private m_pSqlUserNm As String
    ''' <summary>
    ''' Held as text rather than Date, so no parsing or range check happens here, and comparing two
    ''' of these values as strings orders them by characters, not by date.
    ''' </summary>
    Public Property pStartDate() As String
        Get
            Return m_pStartDate
        End Get
        Set(ByVal value As String)
            m_pStartDate = value
        End Set
    End Property
    Private m_pStartDate As String
    Public Property pEndDate() As String
        Get
            Return m_pEndDate
        End Get
        Set(ByVal value As String)
            m_pEndDate = value
        End Set
    End Property
    Private m_pEndDate As String
    Public Property pCurentYear() As String
        Get
            Return m_pCurentYear
        End Get
        Set(ByVal value As String)
            m_pCurentYear = value
        End Set
    End Property
    Private m_pCurentYear As String

    ''' <summary>
    ''' False until a caller sets it.
    ''' </summary>
    Public Property pClosedYear() As Boolean
        Get
            Return m_pClosedYear
        End Get
        Set(ByVal value As Boolean)
            m_pClosedYear = value
        End Set
    End Property
    Private m_pClosedYear As Boolean
    Public Property pRegKey() As String
        Get
            Return m_pRegKey
        End Get
        Set(ByVal value As String)
            m_pRegKey = value
        End Set
    End Property
    Private m_pRegKey As String
    Public Property pCompAdd() As String
        Get
            Return m_pCompAdd
        End Get
        Set(ByVal value As String)
            m_pCompAdd = value
        End Set
    End Property
    Private m_pCompAdd As String
    Public Property pCompAdd2() As String
        Get
            Return m_pCompAdd2
        End Get
        Set(ByVal value As String)
            m_pCompAdd2 = value
        End Set
    End Property
    Private m_pCompAdd2 As String

    ''' <summary>
    ''' Reads as midnight on 1 January of year 1 until a caller assigns a date.
    ''' </summary>
    Public Property PDt() As Date
        Get
            Return m_PDt
        End Get
        Set(ByVal value As Date)
            m_PDt = value
        End Set
    End Property
    Private m_PDt As Date

    ''' <summary>
    ''' Kept as given; nothing here checks that the path exists or is well formed.
    ''' </summary>
    Public Property pAccess_DataBase_Path() As String
        Get
            Return m_pAccess_DataBase_Path
        End Get
        Set(ByVal value As String)
            m_pAccess_DataBase_Path = value
        End Set
    End Property
    Private m_pAccess_DataBase_Path As String


    Public Property pAccess_Main_DataBase_Path() As String
        Get
            Return m_pAccess_Main_DataBase_Path
        End Get
        Set(ByVal value As String)
            m_pAccess_Main_DataBase_Path = value
        End Set
    End Property
    Private m_pAccess_Main_DataBase_Path As String
End Class
