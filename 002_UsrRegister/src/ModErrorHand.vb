' Writes error entries to a monthly text log under the application folder and, when asked, shows
' them in a message box whose icon and buttons follow the BtMsgType value. ErrorLogWrite creates
' the folder and file on first use, appends one block per call, and then hands a formatted summary
' to GiveMsg.
Imports System.IO
Imports System.Windows.Forms
Public Module ModErrorHand

    ''' <summary>
    ''' Returns True once the entry has been appended. If any step throws, the result stays False.
    ''' </summary>
    Public Function ErrorLogWrite(ByVal sCallingProcedureName As String, Optional ByVal sFormName As String = "", Optional ByVal sCustomMsg As String = "", Optional ByVal sErrorSorce As String = "", Optional ByVal ErrorType As BtMsgType = BtMsgType.BtError, Optional ByVal RaiseError As Boolean = True) As Boolean
        Dim sLogEvent As String
        Dim fsFs As FileStream
        Dim bwBin As BinaryWriter

        Try
        ' The month is not zero-padded, so July writes to "Log-7-" followed by the four-digit
        ' year, and a new file starts each month.
        sLogEvent = System.Windows.Forms.Application.StartupPath & "\ErrorLog\Log-" & Now.Month & "-" & Now.Year & ".txt"
        If File.Exists(sLogEvent) = False Then
            If Directory.Exists(Application.StartupPath & "\ErrorLog") = False Then
                Directory.CreateDirectory(Application.StartupPath & "\ErrorLog")
            End If
            ' CreateNew throws if the file appeared after the Exists check, and that sends control
            ' to the Catch.
            fsFs = New FileStream(sLogEvent, FileMode.CreateNew)
            ' The file is closed even when the header can't be written.
            Using fsFs
                bwBin = New BinaryWriter(fsFs)
                ' BinaryWriter writes a length prefix before the string, here one byte of 17 for
                ' these 17 characters, so the file's first byte is not readable text.
                bwBin.Write(" Log File Create ")
                bwBin.Close()
                fsFs.Close()
            End Using
        End If

            Using swSWrite As StreamWriter = File.AppendText(sLogEvent)
                swSWrite.Write(vbCrLf & " Log Entry : ")
                swSWrite.WriteLine("{0} {1}", DateTime.Now.ToLongTimeString, DateTime.Now.ToLongDateString())
                swSWrite.WriteLine(" Form Name : {0} ", sFormName)
                swSWrite.WriteLine(" Procedure Name : {0} ", sCallingProcedureName)
                swSWrite.WriteLine(" Msg : {0} ", sCustomMsg)
                swSWrite.WriteLine(" Error Source/String : {0} ", sErrorSorce)
                swSWrite.WriteLine(" From : {0} ", "USER DLL")
                ' This value comes from the Visual Basic Err object, not from any argument passed
                ' in.
                swSWrite.WriteLine(" Error No : {0} ", Err.Number)
                swSWrite.WriteLine(vbCrLf & "--------------END---------------")
                swSWrite.Flush()
                swSWrite.Close()
            End Using
            ErrorLogWrite = True

        ' The summary is shown only after the entry has been written, so the log holds it even if
        ' the dialog is never answered.
        If RaiseError = True Then
            GiveMsg(" Form Name :- " & sFormName & "," & vbCrLf & " Proceure Name :-" & sCallingProcedureName & "," & vbCrLf & " Msg :- " & sCustomMsg & "," & vbCrLf & " ErrorSource :- " & sErrorSorce, ErrorType)
        End If

        Catch ex As Exception
            ' A log that can't be written is shown, not logged again.
            If RaiseError = True Then GiveMsg(ex.Message, BtMsgType.BtError)
        End Try

    End Function

    ''' <summary>
    ''' MsgBox's result is discarded, so the Yes/No and Abort/Retry/Ignore buttons close the box
    ''' without affecting the caller; a type not listed here shows nothing.
    ''' </summary>
    Private Sub GiveMsg(Optional ByVal Str As String = "", Optional ByVal Typ As BtMsgType = BtMsgType.BtError)

        If Typ = BtMsgType.BtError Then
            MsgBox(Str, MsgBoxStyle.Critical, "Error")

        ElseIf Typ = BtMsgType.BtMessage Then
            MsgBox(Str, MsgBoxStyle.Information, "Message")

        ElseIf Typ = BtMsgType.BtQuestion Then
            MsgBox(Str, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Select")

        ElseIf Typ = BtMsgType.BtAbortRetry Then
            MsgBox(Str, MsgBoxStyle.Critical Or MsgBoxStyle.AbortRetryIgnore, "Select")

        End If

    End Sub
End Module
