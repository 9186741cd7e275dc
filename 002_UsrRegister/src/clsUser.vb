''' <summary>
''' Loads the current user's rights rows and applies the rights for one form to shared flags in
''' ModVariable. Fill_User_Right_Data_Set queries tblUserRight for UserID and stores a DataView in
''' pDsUserRight. GetUserRight first enables the toolbar, then filters that view by user and form
''' key and copies four rights flags. A user whose iUserType is 0 gets all four rights without a
''' lookup.
''' </summary>
Public Class clsUser
    Private m_pDsUserRight As Object
    Private Ds As New DataSet
    Private Dw As DataView

    Public Sub Fill_User_Right_Data_Set()
        Try
            ' UserID is placed in the SQL text without quotes, so it must be numeric.
            Dim qry As String = " Select * From tblUserRight " & _
                                "Where UsrRightUsrCode = " & UserID

            ' Removes the earlier table from this DataSet before it is passed to the fill call.
            Ds.Tables.Clear()
            Ds = clsConnection.FillDataTable(qry, "tbl", Ds, 3)
            Dw = New DataView(Ds.Tables("tbl"))

            pDsUserRight = Dw

        Catch ex As Exception
            ' No rights are kept from an earlier user.
            pDsUserRight = Nothing
            Call ErrorLogWrite(Reflection.MethodBase.GetCurrentMethod.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), ex.Message, ex.Source, BtMsgType.BtError, True)
        End Try
    End Sub

    ''' <summary>
    ''' Fill_User_Right_Data_Set must run first. Otherwise pDsUserRight is Nothing, the lookup fails
    ''' and every rights flag is set False.
    ''' </summary>
    Public Sub GetUserRight(ByVal iFormKey As Integer)
        Dim AV As DataView
        Try
            ' Runs before any rights check, so every toolbar item except the one named BExit is
            ' enabled, even when the user ends up with no rights.
            Call Tool_True_False(True)
            If iUserType = 0 Then

                ModVariable.RightAdd = True
                ModVariable.RightEdit = True
                ModVariable.RightDelete = True
                ModVariable.RightView = True
                Exit Sub
            End If

            ' AV refers to the same DataView object as pDsUserRight. Setting RowFilter changes the
            ' shared view, and the filter is still in place after this method returns.
            AV = pDsUserRight
            ' For example, UserID 5 and iFormKey 12 give the filter "UsrRightUsrCode = 5 And
            ' FormKey = 12".
            AV.RowFilter = "UsrRightUsrCode = " & UserID & " And FormKey = " & iFormKey

            If AV.Count <> 0 Then
                ' Only the first matching row is used. Each value is converted to Boolean, and a
                ' DBNull throws, which leads to the catch block clearing all four flags.
                ModVariable.RightAdd = AV(0)("RightAdd")
                ModVariable.RightEdit = AV(0)("RightEdit")
                ModVariable.RightDelete = AV(0)("RightDelete")
                ModVariable.RightView = AV(0)("RightView")
            Else
                ModVariable.RightAdd = False
                ModVariable.RightEdit = False
                ModVariable.RightDelete = False
                ModVariable.RightView = False

            End If
            ' Clears only the local reference; the filter stays on the shared view.
            AV = Nothing

        Catch ex As Exception
            ModVariable.RightAdd = False
            ModVariable.RightEdit = False
            ModVariable.RightDelete = False
            ModVariable.RightView = False
        End Try
    End Sub

    Public Property pDsUserRight() As Object
        Get
            Return m_pDsUserRight
        End Get
        Set(ByVal Value As Object)
            m_pDsUserRight = Value
        End Set
    End Property

    Public Sub Tool_True_False(ByVal iBool As Boolean)

        Try
            ' Items are matched by Name against BExit; every other item gets the same Enabled
            ' value.
            For i As Short = 0 To iMDI_ToolStrip.Items.Count - 1
                If iMDI_ToolStrip.Items.Item(i).Name <> BExit Then iMDI_ToolStrip.Items.Item(i).Enabled = iBool
            Next
        Catch ex As Exception
            ' An error stops the loop partway, so items already changed keep their new state.
            MsgBox(ex.Message)
        End Try

    End Sub

End Class
