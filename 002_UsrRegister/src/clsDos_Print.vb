''' <summary>
''' Stores layout and content settings for printing: on/off flags for dates, times, weights, names,
''' addresses, footer and signature, plus captions and integer widths, spaces and counts. Each
''' property is a plain get and set over its private field. Nothing validates a value or links
''' related values to each other. Nothing here prints; the values take effect only in code that
''' reads them.
''' </summary>
Public Class clsDos_Print

    ''' <summary>
    ''' Fields start at their type defaults: Booleans False, Integers 0, Strings Nothing. Every flag
    ''' is off and every width is 0 until it is set.
    ''' </summary>
    Private m_Print_Charge As Boolean
    Private m_Print_User_Name As Boolean
    Private m_Net_Weight_Caption As String
    Private m_Print_Net_Wt As Boolean
    Private m_Print_Tare_Wt As Boolean
    Private m_Print_Gross_Wt As Boolean
    Private m_Print_Date As Boolean
    Private m_Print_Time As Boolean
    Private m_Total_Width As Integer
    Private m_Slip_No_Caption As String
    Private m_Weight_Char As Integer
    Private m_Print_Operator_Sign As Boolean
    Private m_Print_Footer_Text As String
    Private m_Print_Footer As Boolean
    Private m_Mid_Width As Integer
    Private m_Column_Value_Width As Integer
    Private m_Column_Header_Width As Integer
    Private m_Bottom_Blank_Line As Integer
    Private m_Right_Space As Integer
    Private m_Left_Space As Integer
    Private m_Slip_Column As Integer
    Private m_Print_Line_End As Boolean
    Private m_Print_Line_Weight_Seprater As Boolean
    Private m_Print_Tare_Date As Boolean
    Private m_Print_Gross_Date As Boolean
    Private m_Print_Address1 As Boolean
    Private m_Print_Address2 As Boolean
    Private m_Print_Comp_Name As Boolean

    Public Property Print_Time() As Boolean
        Get
            Return m_Print_Time
        End Get
        Set(ByVal Value As Boolean)
            m_Print_Time = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns Nothing until set, not an empty string. Calling a string member such as Length on
    ''' the result throws until a value is assigned.
    ''' </summary>
    Public Property Net_Weight_Caption() As String
        Get
            Return m_Net_Weight_Caption
        End Get
        Set(ByVal Value As String)
            m_Net_Weight_Caption = Value
        End Set
    End Property

    ''' <summary>
    ''' Any integer is kept, including 0 or a negative value. It is never compared with the left,
    ''' right or column widths.
    ''' </summary>
    Public Property Total_Width() As Integer
        Get
            Return m_Total_Width
        End Get
        Set(ByVal Value As Integer)
            m_Total_Width = Value
        End Set
    End Property

    Public Property Print_Comp_Name() As Boolean
        Get
            Return m_Print_Comp_Name
        End Get
        Set(ByVal Value As Boolean)
            m_Print_Comp_Name = Value
        End Set
    End Property

    Public Property Print_Address1() As Boolean
        Get
            Return m_Print_Address1
        End Get
        Set(ByVal Value As Boolean)
            m_Print_Address1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Print_Gross_Date and Print_Tare_Date are separate from Print_Date; setting one does not
    ''' change another.
    ''' </summary>
    Public Property Print_Gross_Date() As Boolean
        Get
            Return m_Print_Gross_Date
        End Get
        Set(ByVal Value As Boolean)
            m_Print_Gross_Date = Value
        End Set
    End Property

    Public Property Print_Tare_Date() As Boolean
        Get
            Return m_Print_Tare_Date
        End Get
        Set(ByVal Value As Boolean)
            m_Print_Tare_Date = Value
        End Set
    End Property

    Public Property Print_Line_Weight_Seprater() As Boolean
        Get
            Return m_Print_Line_Weight_Seprater
        End Get
        Set(ByVal Value As Boolean)
            m_Print_Line_Weight_Seprater = Value
        End Set
    End Property

    Public Property Print_Line_End() As Boolean
        Get
            Return m_Print_Line_End
        End Get
        Set(ByVal Value As Boolean)
            m_Print_Line_End = Value
        End Set
    End Property

    ''' <summary>
    ''' Accepts any integer, including 0 or negative values.
    ''' </summary>
    Public Property Slip_Column() As Integer
        Get
            Return m_Slip_Column
        End Get
        Set(ByVal Value As Integer)
            m_Slip_Column = Value
        End Set
    End Property

    Public Property Print_Address2() As Boolean
        Get
            Return m_Print_Address2
        End Get
        Set(ByVal Value As Boolean)
            m_Print_Address2 = Value
        End Set
    End Property
    ''' <summary>
    ''' Left_Space and Right_Space are not checked against Total_Width.
    ''' </summary>
    Public Property Left_Space() As Integer
        Get
            Return m_Left_Space
        End Get
        Set(ByVal Value As Integer)
            m_Left_Space = Value
        End Set
    End Property
    Public Property Right_Space() As Integer
        Get
            Return m_Right_Space
        End Get
        Set(ByVal Value As Integer)
            m_Right_Space = Value
        End Set
    End Property
    ''' <summary>
    ''' A count stored as an Integer; a negative value is kept as given.
    ''' </summary>
    Public Property Bottom_Blank_Line() As Integer
        Get
            Return m_Bottom_Blank_Line
        End Get
        Set(ByVal Value As Integer)
            m_Bottom_Blank_Line = Value
        End Set
    End Property
    ''' <summary>
    ''' The header, mid and value widths are independent integers. For example, 10, 2 and 12 with
    ''' Total_Width 20 are all kept, even though their sum of 24 is larger than 20.
    ''' </summary>
    Public Property Column_Header_Width() As Integer
        Get
            Return m_Column_Header_Width
        End Get
        Set(ByVal Value As Integer)
            m_Column_Header_Width = Value
        End Set
    End Property
    Public Property Column_Value_Width() As Integer
        Get
            Return m_Column_Value_Width
        End Get
        Set(ByVal Value As Integer)
            m_Column_Value_Width = Value
        End Set
    End Property
    Public Property Mid_Width() As Integer
        Get
            Return m_Mid_Width
        End Get
        Set(ByVal Value As Integer)
            m_Mid_Width = Value
        End Set
    End Property
    ''' <summary>
    ''' Print_Footer and Print_Footer_Text are separate. Setting the text does not turn the flag on,
    ''' and clearing the flag keeps the text.
    ''' </summary>
    Public Property Print_Footer() As Boolean
        Get
            Return m_Print_Footer
        End Get
        Set(ByVal Value As Boolean)
            m_Print_Footer = Value
        End Set
    End Property
    Public Property Print_Footer_Text() As String
        Get
            Return m_Print_Footer_Text
        End Get
        Set(ByVal Value As String)
            m_Print_Footer_Text = Value
        End Set
    End Property
    Public Property Print_Operator_Sign() As Boolean
        Get
            Return m_Print_Operator_Sign
        End Get
        Set(ByVal Value As Boolean)
            m_Print_Operator_Sign = Value
        End Set
    End Property
    ''' <summary>
    ''' Nothing until set, like the other string captions.
    ''' </summary>
    Public Property Slip_No_Caption() As String
        Get
            Return m_Slip_No_Caption
        End Get
        Set(ByVal Value As String)
            m_Slip_No_Caption = Value
        End Set
    End Property

    ''' <summary>
    ''' The three weight flags are independent. Print_Net_Wt can be True while Print_Gross_Wt and
    ''' Print_Tare_Wt are False.
    ''' </summary>
    Public Property Print_Gross_Wt() As Boolean
        Get
            Return m_Print_Gross_Wt
        End Get
        Set(ByVal Value As Boolean)
            m_Print_Gross_Wt = Value
        End Set
    End Property
    Public Property Print_Tare_Wt() As Boolean
        Get
            Return m_Print_Tare_Wt
        End Get
        Set(ByVal Value As Boolean)
            m_Print_Tare_Wt = Value
        End Set
    End Property

    Public Property Print_Net_Wt() As Boolean
        Get
            Return m_Print_Net_Wt
        End Get
        Set(ByVal Value As Boolean)
            m_Print_Net_Wt = Value
        End Set
    End Property
    Public Property Weight_Char() As Integer
        Get
            Return m_Weight_Char
        End Get
        Set(ByVal Value As Integer)
            m_Weight_Char = Value
        End Set
    End Property

    Public Property Print_Date() As Boolean
        Get
            Return m_Print_Date
        End Get
        Set(ByVal Value As Boolean)
            m_Print_Date = Value
        End Set
    End Property
    Public Property Print_User_Name() As Boolean
        Get
            Return m_Print_User_Name
        End Get
        Set(ByVal Value As Boolean)
            m_Print_User_Name = Value
        End Set
    End Property
    Public Property Print_Charge() As Boolean
        Get
            Return m_Print_Charge
        End Get
        Set(ByVal Value As Boolean)
            m_Print_Charge = Value
        End Set
    End Property


End Class
