' Collects a subject, body, format and attachment files, then sends them as one message through
' the System.Web.Mail SmtpMail class. SendMail chooses the SMTP server from the machine name
' unless an environment variable overrides it, fills in a fixed sender and recipient, writes a
' copy of the mail to a temp file and sends. On failure it writes the chain of exceptions to
' another temp file and rethrows them wrapped in a new Exception.
Option Explicit On

Imports ZalvaRen.Utilities
Imports System.Web.Mail

Public Class eMail

    Private mzSmtpMail As SmtpMail
    Private mzMailmsg As MailMessage
    Private mstrSubject As String
    Private mstrBody As String
    Private mzMailFormat As System.Web.Mail.MailFormat = System.Web.Mail.MailFormat.Text
    ''' <summary>
    ''' Attachments wait here until SendMail copies them onto the message.
    ''' </summary>
    Private mcolAttachments As New Collection

    Public Sub New()
        MyBase.New()

        ' One message object is kept for the object's life and refilled by each SendMail.
        mzMailmsg = New MailMessage

    End Sub

    Public Sub New(ByVal rstrSubject As String, ByVal rstrBody As String)
        MyBase.New()

        mzMailmsg = New MailMessage
        mstrSubject = rstrSubject
        mstrBody = rstrBody

    End Sub

    Public Sub SendMail()
        Try

            ' A string Select Case under the default binary compare is case-sensitive; any host
            ' not listed takes the Case Else server.
            Select Case Environment.MachineName
                Case "OAKWOOD", "QUANTUM"
                    SmtpMail.SmtpServer = "mailhost.zen.co.uk"
                Case "THRUSTER"
                    SmtpMail.SmtpServer = "mail.company.example"
                Case "RAVEN"
                    SmtpMail.SmtpServer = "smtp.gotadsl.co.uk"
                Case Else
                    SmtpMail.SmtpServer = "smtp.gotadsl.co.uk"
            End Select
            ' The environment variable AdminSystem_SmtpServer, when set, names the server instead.
            If Environment.GetEnvironmentVariable("AdminSystem_SmtpServer") <> "" Then SmtpMail.SmtpServer = Environment.GetEnvironmentVariable("AdminSystem_SmtpServer")

            mzMailmsg.To = "recipient@company.example"
            mzMailmsg.From = "'Admin System' <no_reply_AdminSystem@company.example>"


            mzMailmsg.BodyFormat = MailFormat
            ' The current time, in the current culture's format, prefixes the subject.
            mzMailmsg.Subject = "(" & Now.ToString & ")   " & Subject
            mzMailmsg.Body = Body
            Dim lzAttachment As MailAttachment
            ' Cleared first, so a second send of the same mail carries each attachment once.
            mzMailmsg.Attachments.Clear()
            For Each lzAttachment In mcolAttachments
                mzMailmsg.Attachments.Add(lzAttachment)
            Next lzAttachment

            ' The copy is written before the send, so a record exists even when sending fails.
            FileOperations.String_To_Tempfile("Sending Mail..." & vbCrLf & _
                "Subject: " & Subject & vbCrLf & _
                "From:    " & mzMailmsg.From & vbCrLf & _
                "To:      " & mzMailmsg.To & vbCrLf & _
                "SmtpMailServer: " & SmtpMail.SmtpServer & vbCrLf & _
                "Body: " & vbCrLf & Body, "Admin System", "Admin System Sending Mail", "txt", False)

            SmtpMail.Send(mzMailmsg)

        Catch ex As Exception
            Dim lstrMsg As String
            Dim lstrTempPath As String

            lstrMsg = "Start of Inner Exception processing" & vbCrLf
            ' After this loop ex is the innermost exception, so the file's final text and the
            ' rethrown inner exception both describe that one, not the outermost.
            Do While Not ex.InnerException Is Nothing
                lstrMsg &= "______________________________________________________" & vbCrLf
                lstrMsg &= "The following InnerException reported: " & vbCrLf & ex.InnerException.ToString & vbCrLf
                ex = ex.InnerException
            Loop
            lstrMsg &= "End of Inner Exception processing" & vbCrLf & vbCrLf
            lstrTempPath = FileOperations.GetTempFileName("Admin System", "Send Mail Error", "txt")
            FileOperations.String_To_File(lstrMsg & vbCrLf & ex.ToString, lstrTempPath, True)

            Throw New Exception("Exception in AdminSystem > Mail.vb > SendMail --> " & lstrMsg, ex)

        End Try

    End Sub

    Public Sub AddAttachment(ByVal rstrFile As String)

        Dim lzAttachment As MailAttachment
        ' The name is trimmed for both the check and the attachment; a file that does not exist is
        ' skipped without error.
        If System.IO.File.Exists(Trim(rstrFile)) Then
            lzAttachment = New MailAttachment(Trim(rstrFile))
            mcolAttachments.Add(lzAttachment)
        End If

    End Sub

    Public Property Subject() As String
        Get
            Return mstrSubject
        End Get
        Set(ByVal Value As String)
            mstrSubject = Value
        End Set
    End Property

    Public Property Body() As String
        Get
            Return mstrBody
        End Get
        Set(ByVal Value As String)
            mstrBody = Value
        End Set
    End Property

    Public Property MailFormat() As System.Web.Mail.MailFormat
        Get
            Return mzMailFormat
        End Get
        Set(ByVal Value As System.Web.Mail.MailFormat)
            mzMailFormat = Value
        End Set
    End Property

End Class
