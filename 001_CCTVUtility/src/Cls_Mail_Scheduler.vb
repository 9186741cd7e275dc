' Sends one HTML email over SMTP, built from the values held in this class's properties. The
' caller sets the addresses, subject, body, host and sender account, may fill Attechment_File_List
' with file paths, and then calls Send_Mail. Send_Mail builds the message, attaches the files that
' exist, and sends it through an SmtpClient that it creates. It returns True only when every step
' completes without an exception. Any failure is logged and shown to the user instead of being
' thrown.
Imports System.Net
Imports System.Net.Mail
Public Class Cls_Mail_Scheduler

    Private m_No_Of_Compalain As Integer
    Private m_Server_Host_Name As String
    Private m_Sender_Mail_Pass As String
    Private m_Sender_Mail_Id As String
    Private m_Mail_Body_Text As String
    Private m_Mail_Subject As String
    Private m_From_Mail_Add As String
    Private m_To_Mail_Add As String


    ''' <summary>
    ''' File paths to attach. Nothing means no attachments, and a path that does not exist at send
    ''' time is skipped without notice.
    ''' </summary>
    Public Attechment_File_List() As String


    ''' <summary>
    ''' Reads the properties at call time, so they can be changed between calls. Any exception,
    ''' including one raised while sending or disposing, leaves Result False.
    ''' </summary>
    Public Function Send_Mail() As Boolean
        Dim Result As Boolean = False
        Try
            Dim NetAttachmentSeletedcls As Attachment
            ' An empty or Nothing sender or recipient throws here and ends in the False path. The
            ' message, and with it the attached files, is released whether it is sent or not.
            Using objMial As New MailMessage(From_Mail_Add, To_Mail_Add)
                objMial.Subject = Mail_Subject
                objMial.Body = Mail_Body_Text
                objMial.Priority = MailPriority.High
                ' The body is sent as HTML, so plain line breaks in Mail_Body_Text collapse when
                ' displayed, and line breaks must be written as markup.
                objMial.IsBodyHtml = True
                If Not Attechment_File_List Is Nothing Then
                    For Each sFilename As String In Attechment_File_List
                        If System.IO.File.Exists(sFilename) = True Then
                            NetAttachmentSeletedcls = New Net.Mail.Attachment(sFilename)
                            objMial.Attachments.Add(NetAttachmentSeletedcls)
                        End If
                    Next
                End If
                Using STPClient As New SmtpClient
                    STPClient.Host = Server_Host_Name
                    STPClient.Credentials = New NetworkCredential(Sender_Mail_Id, Sender_Mail_Pass)
                    STPClient.UseDefaultCredentials = False
                    ' The port is fixed here and not taken from any property. A sender's account
                    ' and password go only over an encrypted connection (STARTTLS).
                    STPClient.Port = 25
                    ' SSL is turned on when either the account or the password is non-empty. In
                    ' VB, a Nothing string compares equal to "", so Nothing counts as empty here.
                    STPClient.EnableSsl = Sender_Mail_Id <> "" Or Sender_Mail_Pass <> ""
                    STPClient.Send(objMial)
                End Using
            End Using
            ' Reached only after both Using blocks have ended, so a failure in either Send or
            ' Dispose skips it.
            Result = True

        Catch ex As Exception
            ' The same text goes to the log and to a modal message box, and the box blocks the
            ' caller until it is closed.
            Mail_Log_Write(Nothing, "Send Mail Error: " & ex.Message)
            MsgBox("Send Mail Error: " & ex.Message)
        End Try
        Return Result
    End Function


    ''' <summary>
    ''' Like the other properties below, this is plain storage with no validation. Send_Mail reports
    ''' bad values only through its False result.
    ''' </summary>
    Public Property From_Mail_Add() As String
        Get
            Return m_From_Mail_Add
        End Get
        Set(ByVal value As String)
            m_From_Mail_Add = value
        End Set
    End Property

    Public Property Mail_Subject() As String
        Get
            Return m_Mail_Subject
        End Get
        Set(ByVal value As String)
            m_Mail_Subject = value
        End Set
    End Property
    Public Property Mail_Body_Text() As String
        Get
            Return m_Mail_Body_Text
        End Get
        Set(ByVal value As String)
            m_Mail_Body_Text = value
        End Set
    End Property
    Public Property To_Mail_Add() As String
        Get
            Return m_To_Mail_Add
        End Get
        Set(ByVal value As String)
            m_To_Mail_Add = value
        End Set
    End Property

    Public Property Sender_Mail_Id() As String
        Get
            Return m_Sender_Mail_Id
        End Get
        Set(ByVal value As String)
            m_Sender_Mail_Id = value
        End Set
    End Property
    Public Property Sender_Mail_Pass() As String
        Get
            Return m_Sender_Mail_Pass
        End Get
        Set(ByVal value As String)
            m_Sender_Mail_Pass = value
        End Set
    End Property

    Public Property Server_Host_Name() As String
        Get
            Return m_Server_Host_Name
        End Get
        Set(ByVal value As String)
            m_Server_Host_Name = value
        End Set
    End Property

    Public Property No_Of_Compalain() As Integer
        Get
            Return m_No_Of_Compalain
        End Get
        Set(ByVal value As Integer)
            m_No_Of_Compalain = value
        End Set
    End Property
End Class
