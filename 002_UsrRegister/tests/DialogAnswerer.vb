Imports System.Reflection

''' <summary>
''' Answers the modal dialogs that a job opens (MsgBox, InputBox, forms shown with ShowDialog) from
''' a WinForms timer, which ticks inside their modal loops. The text of each dialog is kept in Seen.
''' An InputBox gets the next of the replies typed in and OK pressed (a blank when none is left); a
''' form is handed to OnForm when one is given; anything else is closed.
''' </summary>
Public Class DialogAnswerer
    Implements IDisposable

    Public ReadOnly Seen As New List(Of String)
    Public OnForm As Action(Of Form)
    Private ReadOnly oReplies As Queue(Of String)
    Private ReadOnly oAnswered As New HashSet(Of Form)
    Private WithEvents oTimer As New Timer With {.Interval = 50}

    Public Sub New(ByVal ParamArray replies() As String)
        oReplies = New Queue(Of String)(replies)
        oTimer.Start()
    End Sub

    Private Sub oTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles oTimer.Tick
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not oForm.Modal OrElse Not oAnswered.Add(oForm) Then Continue For
            ' Mono's message box draws its text itself and keeps it in this field.
            Dim oMessage As FieldInfo = oForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim oBoxes = oForm.Controls.OfType(Of TextBox).ToList()
            If oMessage IsNot Nothing Then
                Seen.Add(CStr(oMessage.GetValue(oForm)))
                oForm.Close()
            ElseIf oForm.GetType() Is GetType(Form) AndAlso oBoxes.Count = 1 Then
                Seen.Add(oForm.Controls.OfType(Of Label).First().Text)
                oBoxes(0).Text = If(oReplies.Count > 0, oReplies.Dequeue(), "")
                CType(oForm.AcceptButton, Button).PerformClick()
            Else
                Seen.Add(oForm.Text)
                If OnForm Is Nothing Then oForm.Close() Else OnForm(oForm)
            End If
        Next
    End Sub

    ''' <summary>True when a dialog's text held the given part.</summary>
    Public Function Showed(ByVal sPart As String) As Boolean
        Return Seen.Any(Function(s) s IsNot Nothing AndAlso s.Contains(sPart))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        oTimer.Dispose()
    End Sub
End Class
