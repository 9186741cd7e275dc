''' <summary>
''' Keyed wrapper around a Visual Basic Collection. Like the Collection, it uses 1-based positions.
''' </summary>
Public Class clsFormCollection
    Private mCol As Collection
    ''' <summary>
    ''' Because this is a constant True, displayError always shows a message box and never raises
    ''' the error to the caller.
    ''' </summary>
    Private Const isDebug As Boolean = True
    '+-------------------------------------------------------------------+
    '| displayError function:                                            |
    '|                                                                   |
    '| for debugging, display the error from a raised error here.        |
    '+-------------------------------------------------------------------+
    Private Sub displayError()
        If isDebug Then
            MsgBox(Err.Number & vbCrLf & Err.Description, vbExclamation, "CCollectionEx")
        Else
            Err.Raise(Err.Number, "CCollectionEx", Err.Description)
        End If
    End Sub

    '+-------------------------------------------------------------------+
    '| class_initialize:                                                 |
    '|                                                                   |
    '| initialize the mCol collection as soon as the class is            |
    '| instantiatiated.                                                  |
    '+-------------------------------------------------------------------+


    Public Sub New()
        mCol = New Collection
    End Sub

    '+-------------------------------------------------------------------+
    '| Add method:                                                       |
    '|                                                                   |
    '| add a new key-object pair in the collection. In managing a        |
    '| collection, adding object is fundamental. Especially in creating  |
    '| an object collection class like this, the typical data type not   |
    '| be used in the object parameter is "object". That's because you   |
    '| want to create an object collection, not a "typical" collection.  |
    '+-------------------------------------------------------------------+
    Public Overloads Sub Add(ByRef newObj As Object, _
                                Optional ByRef Key As Object = Nothing, _
                                Optional ByRef Before As Object = Nothing, _
                                Optional ByRef After As Object = Nothing)

        ' If both After and Before are supplied, After is used and Before is ignored.
        Dim isAfter As Boolean, isBefore As Boolean
        isAfter = Not (IsNothing(After))
        isBefore = Not (IsNothing(Before))

        ' A Nothing key adds the item without a key, so it can only be reached by position. The
        ' Collection throws on a duplicate key, and Add does not catch it.
        If (IsNothing(Key)) Then
            If isAfter Then
                mCol.Add(newObj, , , After)
            ElseIf isBefore Then
                mCol.Add(newObj, , Before)
            Else
                mCol.Add(newObj, , , Nothing)
            End If
        Else
            If isAfter Then
                mCol.Add(newObj, Key, , After)
            ElseIf isBefore Then
                mCol.Add(newObj, Key, Before)
            Else
                mCol.Add(newObj, Key, , Nothing)
            End If
        End If
    End Sub

    '+-------------------------------------------------------------------+
    '| Remove method:                                                    |
    '|                                                                   |
    '| wrapper function to remove a particular object from the           |
    '| collection using Index parameter as key or position.              |
    '+-------------------------------------------------------------------+
    Public Sub Remove(ByRef Index As Object)
        ' On a missing key or a bad position, the error is reported through displayError instead
        ' of being thrown.
        On Error Resume Next
        mCol.Remove(Index)
        If Err.Number <> 0 Then
            Call displayError()
        End If
    End Sub

    '+-------------------------------------------------------------------+
    '| clear method:                                                     |
    '|                                                                   |
    '| literal name, clear all item in the collection                    |
    '+-------------------------------------------------------------------+
    Public Sub Clear()
        Dim i As Short
        If (mCol Is Nothing) Then
            Exit Sub
        End If

        ' Removes from the last position down because each removal shifts later items forward.
        ' Removing by rising index would skip items.
        For i = mCol.Count To 1 Step -1
            Call mCol.Remove(i)
        Next i
    End Sub

    '+-------------------------------------------------------------------+
    '| Item member:                                                      |
    '|                                                                   |
    '| The default member of a collection. The best way to set up the    |
    '| usage of this Item member is by providing some Constant (keys)    |
    '| within your module. For example:                                  |
    '|                                                                   |
    '| Const CUSTOMER_ID As String = "customerID"                        |
    '|                                                                   |
    '| Then, when you want to retrieve the item from the collection,     |
    '| use reference the object by module-level constant (as the key).  |
    '| For example:                                                      |
    '|                                                                   |
    '|     mCollection(CUSTOMER_ID)                                       |
    '|                                                                   |
    '+-------------------------------------------------------------------+
    Default Public ReadOnly Property Item(ByVal Index As Object) As Object
        Get
            ' Returns Nothing for a missing key or a bad position, so a miss looks the same as a
            ' stored Nothing.
            Try
                Item = mCol.Item(Index)
            Catch ex As Exception
                Item = Nothing
            End Try
        End Get
    End Property

    '+-------------------------------------------------------------------+
    '| You can use this name to access the object:                       |
    '|                                                                   |
    '| For example: collectionobj.FormItem(customerID)                   |
    '+-------------------------------------------------------------------+
    Public ReadOnly Property FormItem(ByVal Index As Object) As Object
        Get
            ' Same lookup as the default Item member, for callers that use a named member.
            Try
                FormItem = mCol.Item(Index)
            Catch ex As Exception
                FormItem = Nothing
            End Try
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            ' The constructor always creates mCol, so this guard only matters if mCol is cleared
            ' elsewhere. In that case Count returns 0.
            If (mCol Is Nothing) Then
                Exit Property
            End If

            Count = mCol.Count
        End Get
    End Property

    Public Overloads Function GetEnumerator() As IEnumerator

        ' Returns Nothing instead of an enumerator if mCol is missing.
        If (mCol Is Nothing) Then
            Exit Function
        End If

        GetEnumerator = mCol.GetEnumerator

    End Function

End Class
