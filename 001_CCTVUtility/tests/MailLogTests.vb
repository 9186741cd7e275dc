Imports System.IO
Imports CCTV_Utility

''' <summary>
''' Send_Mail against the SMTP server on 127.0.0.1 port 25 (exim4, see the README), which delivers
''' mail for root@localhost to the mbox /var/mail/mail; and the month's mail and error log.
''' </summary>
Public Class MailLogTests
    ''' <summary>
    ''' Received reads the whole mbox each time, and messages from earlier runs stay in it. The GUID
    ''' in each subject keeps every test's message apart from those.
    ''' </summary>
    Private Const sMailBox As String = "/var/mail/mail"

    ''' <summary>The log goes to the test's folder, not the test host's (Application.StartupPath).</summary>
    Public Sub New()
        ' sError_Log_Path is shared. It is set before each test, so LogPath and the code under
        ' test use the same folder.
        ModVariable.sError_Log_Path = Environment.CurrentDirectory
    End Sub

    ''' <summary>A mail without the sender's account: Exim here has no AUTH and no TLS.</summary>
    Private Shared Function NewMail(ByVal sSubject As String, ByVal sHost As String) As Cls_Mail_Scheduler
        ' Sender_Mail_Id and Sender_Mail_Pass are left unset here. CredentialsAreNotSentInTheClear
        ' sets them.
        Return New Cls_Mail_Scheduler With {.From_Mail_Add = "cctv@example.com", .To_Mail_Add = "root@localhost",
            .Mail_Subject = sSubject, .Mail_Body_Text = "<b>Photo of vehicle</b>", .Server_Host_Name = sHost}
    End Function

    ''' <summary>The delivered message that carries this subject (waits for delivery).</summary>
    Private Shared Function Received(ByVal sSubject As String) As String
        ' Delivery to the mbox can finish after Send_Mail returns, so this polls up to 100 times
        ' at 100 ms each, about ten seconds. If the subject never appears it returns Nothing,
        ' which callers check with Assert.NotNull.
        For i As Integer = 1 To 100
            Dim sBox As String = If(File.Exists(sMailBox), File.ReadAllText(sMailBox), "")
            Dim iAt As Integer = sBox.IndexOf("Subject: " & sSubject)
            If iAt >= 0 Then
                ' In an mbox each message begins with a line starting "From ". The text from this
                ' Subject header up to the next such line belongs to this message; for the last
                ' message it runs to the end of the file. Headers before the Subject are not
                ' included.
                Dim iEnd As Integer = sBox.IndexOf(vbLf & "From ", iAt)
                Return If(iEnd < 0, sBox.Substring(iAt), sBox.Substring(iAt, iEnd - iAt))
            End If
            Threading.Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    Private Shared Function LogPath() As String
        ' The month and year are not padded, so in the third month the name is "Mail_Log-3-"
        ' followed by the four-digit year. One file collects every entry written during that
        ' month.
        Return ModVariable.sError_Log_Path & "\ErrorLog\Mail_Log-" & Now.Month & "-" & Now.Year & ".txt"
    End Function

    <Fact>
    Public Sub MailArrivesWithSubjectBodyAndBothAttachments()
        ' The "N" format gives 32 hex digits with no dashes. This makes the subject unique to this
        ' run and this test.
        Dim sSubject As String = "Capture " & Guid.NewGuid().ToString("N")
        ' Spaces in the subject become underscores, so the attachment file names contain no
        ' spaces.
        Dim sFirst As String = Path.Combine(Path.GetTempPath(), sSubject.Replace(" ", "_") & "_1.txt")
        Dim sSecond As String = Path.Combine(Path.GetTempPath(), sSubject.Replace(" ", "_") & "_2.jpg")
        File.WriteAllText(sFirst, "first attachment")
        File.WriteAllText(sSecond, "second attachment")
        Dim oMail As Cls_Mail_Scheduler = NewMail(sSubject, "127.0.0.1")
        oMail.Attechment_File_List = {sFirst, sSecond}

        Assert.True(oMail.Send_Mail())

        Dim sMessage As String = Received(sSubject)
        Assert.NotNull(sMessage)
        Assert.Contains("text/html", sMessage)
        Assert.Contains("<b>Photo of vehicle</b>", sMessage)
        Assert.Contains("filename=" & Path.GetFileName(sFirst), sMessage)
        ' Attachments are base64-encoded, so the test looks for the encoded contents. "first
        ' attachment" is 16 bytes, which encodes to 24 characters, short enough to stay on one
        ' line.
        Assert.Contains(Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("first attachment")), sMessage)
        Assert.Contains("filename=" & Path.GetFileName(sSecond), sMessage)
        Assert.Contains(Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("second attachment")), sMessage)
        File.Delete(sFirst)
        File.Delete(sSecond)
    End Sub

    <Fact>
    Public Sub MissingAttachmentIsSkippedAndTheMailStillGoes()
        Dim sSubject As String = "Capture " & Guid.NewGuid().ToString("N")
        Dim oMail As Cls_Mail_Scheduler = NewMail(sSubject, "127.0.0.1")
        ' This file is never created. Send_Mail still returns True, and no part of the message
        ' names the file.
        oMail.Attechment_File_List = {Path.Combine(Path.GetTempPath(), "no_such_photo.jpg")}

        Assert.True(oMail.Send_Mail())

        Dim sMessage As String = Received(sSubject)
        Assert.NotNull(sMessage)
        Assert.Contains("<b>Photo of vehicle</b>", sMessage)
        Assert.DoesNotContain("no_such_photo", sMessage)
    End Sub

    ''' <summary>Nothing listens on port 25 of 127.0.0.2 (the server is bound to 127.0.0.1).</summary>
    <Fact>
    Public Sub NoServerGivesFalseAndTheMailLogsErrorEntry()
        Dim sSubject As String = "Capture " & Guid.NewGuid().ToString("N")
        Dim bSent As Boolean
        Using oAns As New DialogAnswerer()
            ' The dialog is captured inside the Using block, and its text starts with "Send Mail
            ' Error: ".
            bSent = NewMail(sSubject, "127.0.0.2").Send_Mail()
            Assert.True(oAns.Showed("Send Mail Error: "))
        End Using

        Assert.False(bSent)
        Dim sLog As String = File.ReadAllText(LogPath())
        ' The monthly log keeps growing across tests and runs. LastIndexOf picks the newest entry,
        ' and the Substring runs to the end of the file.
        Dim sEntry As String = sLog.Substring(sLog.LastIndexOf(" Mail Log Entry : "))
        Assert.Contains(" Error : Send Mail Error: ", sEntry)
    End Sub

    ''' <summary>
    ''' The sender's account and password go only over an encrypted connection: a server on
    ''' 127.0.0.3:25 that offers AUTH but can't start TLS gets no AUTH, and the mail fails.
    ''' </summary>
    <Fact>
    Public Sub CredentialsAreNotSentInTheClear()
        Dim oServer As New Net.Sockets.TcpListener(Net.IPAddress.Parse("127.0.0.3"), 25)
        oServer.Start()
        Dim oHeard As New List(Of String)
        ' AcceptTcpClient blocks until Send_Mail connects, so the server runs on another thread.
        Dim oTalk As Task = Task.Run(Sub()
                                         Using oClient = oServer.AcceptTcpClient(), oIn As New StreamReader(oClient.GetStream()),
                                               oOut As New StreamWriter(oClient.GetStream()) With {.AutoFlush = True}
                                             ' In SMTP the server speaks first, so the greeting is
                                             ' sent before any line is read.
                                             oOut.Write("220 test" & vbCrLf)
                                             Dim sLine As String = oIn.ReadLine()
                                             Do Until sLine Is Nothing
                                                 oHeard.Add(sLine)
                                                 ' The EHLO reply offers STARTTLS and AUTH, STARTTLS
                                                 ' is refused with 454, and any other command gets
                                                 ' 535. The loop ends when the client closes the
                                                 ' connection and ReadLine returns Nothing, which
                                                 ' also ends the task.
                                                 If sLine.StartsWith("EHLO") Then
                                                     oOut.Write("250-test" & vbCrLf & "250-STARTTLS" & vbCrLf & "250 AUTH PLAIN LOGIN" & vbCrLf)
                                                 ElseIf sLine = "STARTTLS" Then
                                                     oOut.Write("454 TLS not available" & vbCrLf)
                                                 Else
                                                     oOut.Write("535 no" & vbCrLf)
                                                 End If
                                                 sLine = oIn.ReadLine()
                                             Loop
                                         End Using
                                     End Sub)
        Dim oMail As Cls_Mail_Scheduler = NewMail("Capture", "127.0.0.3")
        oMail.Sender_Mail_Id = "cctv@example.com"
        oMail.Sender_Mail_Pass = "secret"
        Try
            Using oAns As New DialogAnswerer()
                Assert.False(oMail.Send_Mail())
                Assert.True(oAns.Showed("Send Mail Error: "))
            End Using
            ' Wait returns False if the client still holds the connection after five seconds.
            ' oHeard is read only after the wait, so the worker has finished adding to it.
            Assert.True(oTalk.Wait(5000))
            Assert.Contains("STARTTLS", oHeard)
            ' No line the client sent may begin with AUTH.
            Assert.DoesNotContain(oHeard, Function(s) s.StartsWith("AUTH"))
        Finally
            ' Stopping the listener in Finally frees the port even when an assert fails.
            oServer.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub MailLogWritesTheMailsFourFieldsOrTheErrorText()
        Dim oMail As Cls_Mail_Scheduler = NewMail("Daily photos", "127.0.0.1")
        oMail.No_Of_Compalain = 7
        ' Mail_Log_Write appends an entry to the monthly file that LogPath names.
        Mail_Log_Write(oMail)
        Dim sLog As String = File.ReadAllText(LogPath())
        Dim sEntry As String = sLog.Substring(sLog.LastIndexOf(" Mail Log Entry : "))
        Assert.Contains(" Form Mail Add: cctv@example.com ", sEntry)
        Assert.Contains(" To Mail Add: root@localhost ", sEntry)
        Assert.Contains(" Subject : Daily photos ", sEntry)
        Assert.Contains(" No Of Complain : 7 ", sEntry)

        ' With no mail and only an error text, the entry holds just the error field, so no Subject
        ' appears.
        Mail_Log_Write(Nothing, "Server not set")
        sLog = File.ReadAllText(LogPath())
        sEntry = sLog.Substring(sLog.LastIndexOf(" Mail Log Entry : "))
        Assert.Contains(" Error : Server not set ", sEntry)
        Assert.DoesNotContain("Subject", sEntry)
    End Sub

    <Fact>
    Public Sub ErrorLogEntryIsReadBack()
        ' ErrorLogWrite writes into the same monthly Mail_Log file, under the same " Mail Log
        ' Entry : " marker, so the newest entry is found the same way.
        ErrorLogWrite("Save_Photo", "FrmVideo", "Folder not found", "CCTVUtility", RaiseError:=False)
        Dim sLog As String = File.ReadAllText(LogPath())
        Dim sEntry As String = sLog.Substring(sLog.LastIndexOf(" Mail Log Entry : "))
        Assert.Contains(" Procedure Name : Save_Photo ", sEntry)
        Assert.Contains(" Msg : Folder not found ", sEntry)
        Assert.Contains(" Error Source/String : CCTVUtility ", sEntry)
    End Sub
End Class

''' <summary>The XML settings file (IniAsset.xml) through a temporary file.</summary>
Public Class IniFileTests
    <Fact>
    Public Sub CreatedFileIsReadBackAndUpdated()
        ' Pointing sPath at a new temp file keeps the test away from the program's own
        ' IniAsset.xml.
        Dim oIni As New clsIniFile With {.sPath = Path.GetTempFileName()}
        Assert.True(oIni.IniFileCreate("127.0.0.1", "sa", "pw", "1"))
        Assert.True(oIni.iniFileRead(oIni.sPath))
        ' The arrays are compared element by element. The database name is MainDB, not an
        ' argument, and the version "1.1" comes from IniFileCreate.
        Assert.Equal({"127.0.0.1", MainDB, "sa", "pw", "1", "1.1"},
                     {oIni.pSqlServerNm, oIni.pSqlMainDbNm, oIni.pSqlUserNm, oIni.pSqlPass, oIni.pMode, oIni.pVersion})

        ' A separate clsIniFile reads the file back. This shows the new version was written to
        ' disk, and the unchanged password shows the other fields were kept.
        Assert.True(oIni.IniUpdate("1.2"))
        Dim oRead As New clsIniFile
        Assert.True(oRead.iniFileRead(oIni.sPath))
        Assert.Equal("1.2", oRead.pVersion)
        Assert.Equal("pw", oRead.pSqlPass)
        File.Delete(oIni.sPath)
    End Sub

    ''' <summary>Children are read by position, whatever their names; too few fail.</summary>
    Public Sub New()
        ' sError_Log_Path is shared, so anything the code under test logs lands in the test
        ' folder.
        ModVariable.sError_Log_Path = Environment.CurrentDirectory
    End Sub

    <Fact>
    Public Sub ReadGoesByPositionAndFailsOnMissingOrShortFile()
        Dim sPath As String = Path.GetTempFileName()
        ' The element names a to f mean nothing to the reader. The first child becomes the server
        ' and the sixth the version.
        File.WriteAllText(sPath, "<System><a>srv</a><b>db</b><c>u</c><d>p</d><e>2</e><f>9</f></System>")
        Dim oIni As New clsIniFile
        Assert.True(oIni.iniFileRead(sPath))
        Assert.Equal("srv", oIni.pSqlServerNm)
        Assert.Equal("9", oIni.pVersion)

        ' A path that does not exist returns False.
        Assert.False(oIni.iniFileRead(sPath & ".missing"))
        ' Two children are fewer than the reader needs, so the read fails and shows a dialog
        ' naming iniFileRead.
        File.WriteAllText(sPath, "<System><Server>srv</Server><DataBase>db</DataBase></System>")
        Using oAns As New DialogAnswerer()
            Assert.False(oIni.iniFileRead(sPath))
            Assert.True(oAns.Showed("iniFileRead"))
        End Using
        File.Delete(sPath)
    End Sub
End Class
