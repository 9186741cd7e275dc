''' <summary>
''' Holds settings for one form: a name, an integer key, the form object itself and two Boolean
''' flags, pIsModel and pIsMdi. Each property is a plain get and set over its private field, with no
''' checks. Callers must keep the flags and the stored object consistent.
''' </summary>
Public Class ClsFormProparty

    Private m_pIsMdi As Boolean
    Private m_pIsModel As Boolean
    ''' <summary>
    ''' Typed as Object, so any value can be stored here; nothing checks that it is a form.
    ''' </summary>
    Private m_pFormObj As Object
    Private m_pFormKey As Integer
    Private m_pFormNm As String
    Public Property pFormNm() As String
        Get
            Return m_pFormNm
        End Get
        Set(ByVal Value As String)
            m_pFormNm = Value
        End Set
    End Property
    Public Property pFormKey() As Integer
        Get
            Return m_pFormKey
        End Get
        Set(ByVal Value As Integer)
            m_pFormKey = Value
        End Set
    End Property
    Public Property pFormObj() As Object
        Get
            Return m_pFormObj
        End Get
        Set(ByVal Value As Object)
            m_pFormObj = Value
        End Set
    End Property
    Public Property pIsModel() As Boolean
        Get
            Return m_pIsModel
        End Get
        Set(ByVal Value As Boolean)
            m_pIsModel = Value
        End Set
    End Property
    Public Property pIsMdi() As Boolean
        Get
            Return m_pIsMdi
        End Get
        Set(ByVal Value As Boolean)
            m_pIsMdi = Value
        End Set
    End Property
End Class
