' Stand-in for Microsoft.VisualBasic's InputBox, compiled into UsrRegister. Mono's InputBox gives its
' prompt label a fixed width and measures too few lines for a prompt that wraps, so the last line of
' the licence prompts - the serial number that the user reads out to the vendor - is cut off.
' ModLicense's unqualified InputBox(prompt, title) calls find this module, in the library's root
' namespace, before the project's imports. Only what they use: the prompt shown whole (the label
' sized to its text), a text box, OK returns the text, Cancel and closing return "".
Friend Module InputBoxModule
    Friend Function InputBox(ByVal Prompt As String, ByVal Title As String) As String
        Dim oPrompt As New Label With {.Text = Prompt, .AutoSize = True, .Location = New Point(12, 12)}
        Dim oText As New TextBox
        Dim oOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Dim oCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Using oForm As New Form With {.Text = Title, .FormBorderStyle = FormBorderStyle.FixedDialog, .MaximizeBox = False,
                                      .MinimizeBox = False, .ShowInTaskbar = False, .StartPosition = FormStartPosition.CenterScreen,
                                      .AcceptButton = oOk, .CancelButton = oCancel}
            oForm.Controls.AddRange(New Control() {oPrompt, oText, oOk, oCancel})
            oOk.Location = New Point(oPrompt.Right + 12, 12)
            oCancel.Location = New Point(oOk.Left, oOk.Bottom + 6)
            oText.SetBounds(12, Math.Max(oPrompt.Bottom, oCancel.Bottom) + 12, oOk.Right - 12, oText.Height)
            oForm.ClientSize = New Size(oOk.Right + 12, oText.Bottom + 12)
            Return If(oForm.ShowDialog() = DialogResult.OK, oText.Text, "")
        End Using
    End Function
End Module
