''' <summary>
''' Appends diagnostic entries to a per-month text log in an ErrorLog folder under
''' ModVariable.sError_Log_Path, and can report them in a message box. ErrorLogWrite and
''' Mail_Log_Write build the same monthly path and create the folder and file if they are absent.
''' They then append a timestamped block that ends in an END separator, so both kinds of entry share
''' one file. Mail_Log_Write falls back to ErrorLogWrite when its own writing fails. GiveMsg turns a
''' BtMsgType into a MsgBox style.
''' </summary>
Module ModErrorHand
    Function ErrorLogWrite(ByVal sCallingProcedureName As String, Optional ByVal sFormName As String = "", Optional ByVal sCustomMsg As String = "", Optional ByVal sErrorSorce As String = "", Optional ByVal ErrorType As BtMsgType = BtMsgType.BtError, Optional ByVal RaiseError As Boolean = True) As Boolean
        Try
            ' The month is not zero-padded, so March gives a name beginning "Mail_Log-3-" followed
            ' by the year, and a new file starts each month.
            Dim sPath_L As String = ModVariable.sError_Log_Path & "\ErrorLog\Mail_Log-" & Now.Month & "-" & Now.Year & ".txt"
            If System.IO.File.Exists(sPath_L) = False Then
                If System.IO.Directory.Exists(ModVariable.sError_Log_Path & "\ErrorLog") = False Then
                    System.IO.Directory.CreateDirectory(ModVariable.sError_Log_Path & "\ErrorLog")
                End If
                ' BinaryWriter writes the header with a one-byte length prefix before its text, so
                ' the file does not begin with plain text.
                Dim f As System.IO.FileStream = New IO.FileStream(sPath_L, IO.FileMode.CreateNew)
                Dim w As System.IO.BinaryWriter = New System.IO.BinaryWriter(f)
                w.Write(" Log File Create ")
                w.Close()
                f.Close()
            End If
            Using sw As System.IO.StreamWriter = System.IO.File.AppendText(sPath_L)
                sw.Write(vbCrLf & " Mail Log Entry : ")
                sw.WriteLine("{0} {1}", System.DateTime.Now.ToLongTimeString(), System.DateTime.Now.ToLongDateString())
                sw.WriteLine(" Procedure Name : {0} ", sCallingProcedureName)
                sw.WriteLine(" Msg : {0} ", sCustomMsg)
                sw.WriteLine(" Error Source/String : {0} ", sErrorSorce)
                ' Err.Number is the current value of the VB Err object, set by whatever error last
                ' raised it, not by any argument passed here.
                sw.WriteLine(" Error No : {0} ", Err.Number)
                sw.WriteLine(vbCrLf & "--------------END---------------")
                sw.Flush()
                sw.Close()
            End Using
            If RaiseError = True Then
                GiveMsg(" Form Name :- " & sFormName & "," & vbCrLf & " Proceure Name :-" & sCallingProcedureName & "," & vbCrLf & " Msg :- " & sCustomMsg & "," & vbCrLf & " ErrorSource :- " & sErrorSorce, ErrorType)
            End If
        Catch ex As Exception
            ' If logging itself fails, only the exception text is shown and nothing is written;
            ' with RaiseError False the failure passes silently.
            If RaiseError = True Then
                GiveMsg(ex.Message, BtMsgType.BtError)
            End If
        End Try
    End Function

    ''' <summary>
    ''' The argument is late-bound, so any object exposing From_Mail_Add, To_Mail_Add, Mail_Subject
    ''' and No_Of_Compalain will do, and a missing member throws at run time into the Catch.
    ''' </summary>
    Public Function Mail_Log_Write(ByVal cls_Mail_Sche As Object, Optional ByVal sStr As String = "") As Boolean
        Try
            Dim sPath_L As String = ModVariable.sError_Log_Path & "\ErrorLog\Mail_Log-" & Now.Month & "-" & Now.Year & ".txt"
            If System.IO.File.Exists(sPath_L) = False Then
                If System.IO.Directory.Exists(ModVariable.sError_Log_Path & "\ErrorLog") = False Then
                    System.IO.Directory.CreateDirectory(ModVariable.sError_Log_Path & "\ErrorLog")
                End If
                Dim f As System.IO.FileStream = New IO.FileStream(sPath_L, IO.FileMode.CreateNew)
                Dim w As System.IO.BinaryWriter = New System.IO.BinaryWriter(f)
                w.Write(" Log File Create ")
                w.Close()
                f.Close()
            End If

            ' With no mail object, sStr is logged as an error line and the method exits before any
            ' member is read.
            If cls_Mail_Sche Is Nothing Then
                Using sw As System.IO.StreamWriter = System.IO.File.AppendText(sPath_L)
                    sw.Write(vbCrLf & " Mail Log Entry : ")
                    sw.WriteLine("{0} {1}", System.DateTime.Now.ToLongTimeString(), System.DateTime.Now.ToLongDateString())
                    sw.WriteLine(" Error : {0} ", sStr)
                    sw.WriteLine(vbCrLf & "--------------END---------------")
                    sw.Flush()
                    sw.Close()
                End Using
                Exit Function
            End If

            Using sw As System.IO.StreamWriter = System.IO.File.AppendText(sPath_L)
                sw.Write(vbCrLf & " Mail Log Entry : ")
                sw.WriteLine("{0} {1}", System.DateTime.Now.ToLongTimeString(), System.DateTime.Now.ToLongDateString())
                sw.WriteLine(" Form Mail Add: {0} ", cls_Mail_Sche.From_Mail_Add())
                sw.WriteLine(" To Mail Add: {0} ", cls_Mail_Sche.To_Mail_Add())
                sw.WriteLine(" Subject : {0} ", cls_Mail_Sche.Mail_Subject())
                sw.WriteLine(" No Of Complain : {0} ", cls_Mail_Sche.No_Of_Compalain())
                sw.WriteLine(vbCrLf & "--------------END---------------")
                sw.Flush()
                sw.Close()
            End Using
        Catch ex As Exception
            ' Failures are passed to ErrorLogWrite with this method and its declaring type as the
            ' form name; RaiseError defaults to True there, so the user sees a box.
            ErrorLogWrite(System.Reflection.MethodInfo.GetCurrentMethod.Name, System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex.Message, ex.Source)
        End Try
    End Function

    ''' <summary>
    ''' MsgBox's result is discarded, so for Question and AbortRetry the pressed button never
    ''' reaches the caller.
    ''' </summary>
    Private Sub GiveMsg(Optional ByVal Str As String = "", Optional ByVal Typ As BtMsgType = BtMsgType.BtError)
        If Typ = BtMsgType.BtError Then
            MsgBox(Str, MsgBoxStyle.Critical, "Error")
        ElseIf Typ = BtMsgType.BtMessage Then
            MsgBox(Str, MsgBoxStyle.Information, "Message")
        ElseIf Typ = BtMsgType.BtQuestion Then
            MsgBox(Str, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Select")
        ElseIf Typ = BtMsgType.BtAbortRetry Then
            MsgBox(Str, MsgBoxStyle.Critical + MsgBoxStyle.AbortRetryIgnore, "Select")
        End If
    End Sub
End Module
