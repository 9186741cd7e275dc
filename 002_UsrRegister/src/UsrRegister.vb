''' <summary>
''' Immutable name/id pair; a parameterless instance has Name Nothing and Id 0.
''' </summary>
Public Structure StructureCombo
    Private divName As String
    Private divID As Int32
    Public Sub New(ByVal name As String, ByVal id As Integer)
        divName = name
        divID = id
    End Sub

    ReadOnly Property Name() As String
        Get
            Return divName
        End Get
    End Property

    ReadOnly Property Id() As Integer
        Get
            Return divID
        End Get
    End Property


End Structure

''' <summary>
''' No explicit values, so members number from 0: BtError 0 through BtAbortRetry 3.
''' </summary>
Public Enum BtMsgType
    BtError
    BtMessage
    BtQuestion
    BtAbortRetry
End Enum

Public Interface Interface1
    ReadOnly Property Count() As Integer
    ''' <summary>
    ''' Index is typed Object, so an implementation can accept a position or a key.
    ''' </summary>
    ReadOnly Property FormItem(ByVal Index As Object) As Object
    ''' <summary>
    ''' Key, Before and After are optional and default to Nothing.
    ''' </summary>
    Sub Add(ByRef newObj As Object, Optional ByRef Key As Object = Nothing, Optional ByRef Before As Object = Nothing, Optional ByRef After As Object = Nothing)
    Sub Remove(ByRef Index As Object)
    Sub Clear()
End Interface
