Option Strict Off
Option Explicit On
Public Class CollectionClass
	
	Implements Interface1
	'local variable to hold a reference to the builtin collection object
	Private mCol As New Collection
	Const isDebug As Boolean = True
	
	'Method used in place of a display error function.  Allows you to simulate
	'class errors.
	Private Sub displayError()
        ' While isDebug is True a Remove error is only shown to the user and never reaches the
        ' caller.
        If isDebug Then
            MsgBox(Err.Number & vbNewLine & Err.Description, MsgBoxStyle.Exclamation, "CCollectionEx")
        Else
            Err.Raise(Err.Number, "CCollectionEx", Err.Description)
        End If
	End Sub
	
	'Adds a member to the class
	Public Sub Add(ByRef newObj As Object, Optional ByRef Key As Object = Nothing, Optional ByRef Before As Object = Nothing, Optional ByRef After As Object = Nothing) Implements Interface1.Add
		
		'check to see if any optional arguments were sent
		Dim lAft, lBef As Boolean
		lAft = Not IsNothing(After)
		lBef = Not IsNothing(Before)
		If IsNothing(Key) Then
			If lAft Then
                ' After is checked before Before, so when both are given the item goes after After
                ' and Before is ignored.
                mCol.Add(newObj, , , After)
			ElseIf lBef Then 
                mCol.Add(newObj, , Before)
			Else
                mCol.Add(newObj)
			End If
		Else
			'one or more of the optional arguments sent
			If lAft Then
                mCol.Add(newObj, Key, , After)
			ElseIf lBef Then 
                mCol.Add(newObj, Key, Before)
			Else
                ' A key that is already in the collection raises an error here, and Add passes it
                ' on to the caller.
                mCol.Add(newObj, Key)
			End If
		End If
		
	End Sub
	
	'Removes a member from the class
	Public Sub Remove(ByRef Index As Object) Implements Interface1.Remove
		'remove by position or name--the argument will determine that
		'on error (probably) is set to ok if the proper index is not passed or is not valid member
		On Error Resume Next
		mCol.Remove(Index)
		' On Error Resume Next lets Remove continue after a bad position or key, so Err is checked
		' right after the call.
		If Err.Number <> 0 Then
			displayError()
		End If
	End Sub
	
	'Removes all members from the class
	Public Sub Clear() Implements Interface1.Clear
		'empty the collection
		Dim cnt As Short
		If mCol Is Nothing Then Exit Sub
		
		' Positions are 1-based and are removed from the last one down, so the items still to
		' remove keep their positions.
		For cnt = mCol.Count To 1 Step -1
            mCol.Remove(cnt)
        Next cnt
	End Sub
	
	'Returns the number of members in the class
	Public ReadOnly Property Count() As Integer Implements Interface1.Count
		Get
			If mCol Is Nothing Then Exit Property
			
            Count = mCol.Count
		End Get
    End Property
	
	'Returns a member of the class based on Index sent
	Public ReadOnly Property Item(ByVal Index As Object) As Object
		Get
			'used when referencing an element in the collection
			'Index value can be either the numerical index or the key, if exists
			Try
                ' A position or a key that is not found gives Nothing instead of an error.
                Item = mCol.Item(Index)
			Catch ex As Exception
				'member not valid
				Item = Nothing
			End Try
		End Get
    End Property

    Public ReadOnly Property FormItem(ByVal Index As Object) As Object Implements Interface1.FormItem
        Get
            Try
                FormItem = mCol.Item(Index)
            Catch ex As Exception
                'member not valid
                FormItem = Nothing
            End Try
        End Get
    End Property

End Class
