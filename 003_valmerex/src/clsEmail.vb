' Sends one email built from the values given to the constructor: sender, a single recipient,
' subject, body and an optional file attachment. SendEmail creates a MailMessage and an SmtpClient
' for the stored server, adds credentials when a username is set, and sends. Any exception is
' caught; its message is stored, optionally logged to the log table, and returned, so an empty
' return means success. GetError exposes the same stored message afterwards.
Imports System.Net.Mail
Imports System.IO

Public Class clsEmail

    Private m_strError As String
    Private m_strSMTPServer As String
    Private m_strFrom As String
    Private m_strTo As String
    Private m_strSubject As String
    Private m_strCC As String
    Private m_strBCC As String
    Private m_strBody As String
    Private m_strReplyTo As String
    Private m_strPriority As String
    Private m_strSMTPUsername As String
    Private m_strSMTPPassword As String
    Private m_strFilename As String

    Public Sub New(ByVal SMTPServer As String, ByVal SMTPUsername As String, ByVal SMTPPassword As String, ByVal ToAddr As String, ByVal FromAddr As String, ByVal Subject As String, ByVal CC As String, ByVal BCC As String, ByVal Body As String, ByVal ReplyTo As String, ByVal Priority As String, ByVal filename As String)

        m_strError = ""
        ' Only the server name is trimmed; the address fields are passed to MailAddress exactly as
        ' given.
        m_strSMTPServer = SMTPServer.Trim
        m_strFrom = FromAddr
        m_strTo = ToAddr
        m_strSubject = Subject
        m_strCC = CC
        m_strBCC = BCC
        m_strBody = Body
        m_strReplyTo = ReplyTo
        m_strPriority = Priority
        m_strSMTPUsername = SMTPUsername
        m_strSMTPPassword = SMTPPassword
        m_strFilename = filename

    End Sub

    ''' <summary>
    ''' Building the addresses, opening the attachment and sending all sit in one Try, so a bad
    ''' address, an unreadable file or an SMTP failure each end up as the returned message.
    ''' </summary>
    Public Function SendEmail() As String

        Try

            ' Disposing the message and its attachments (Mono's message leaves them open) releases
            ' the attached file, also when sending fails.
            Using oMsg As New MailMessage, oAttachments As AttachmentCollection = oMsg.Attachments

            oMsg.From = New MailAddress(m_strFrom)
            ' m_strTo is parsed as a single MailAddress, so it must hold one address.
            oMsg.To.Add(New MailAddress(m_strTo))
            oMsg.Subject = m_strSubject
            oMsg.Body = m_strBody

            ' The attachment is optional: an empty filename or a file that does not exist is
            ' skipped.
            Dim file As FileInfo = If(m_strFilename = "", Nothing, New FileInfo(m_strFilename))

            If file IsNot Nothing AndAlso file.Exists Then
                oMsg.Attachments.Add(New Attachment(m_strFilename))
            End If

            ' The client is given only a host, so the SmtpClient default port applies.
            Using oSmptClient As New SmtpClient(m_strSMTPServer)

            ' Credentials are set only when a username is present; otherwise the client keeps its
            ' default credential settings.
            If m_strSMTPUsername <> "" And m_strSMTPUsername <> "" Then
                Dim basicAuthenticationInfo As System.Net.NetworkCredential = New System.Net.NetworkCredential(m_strSMTPUsername, m_strSMTPPassword)
                oSmptClient.UseDefaultCredentials = False
                oSmptClient.Credentials = basicAuthenticationInfo
            End If

            oSmptClient.Send(oMsg)
            End Using
            End Using

        Catch ex As System.Exception

            m_strError = ex.Message
            ' Only the log table is written here, with the server name put before the error text.
            If loggingState = "true" Then
                Dim logTable As New clsLogTable
                logTable.AddToTable("Error sending email [clsEmail, SendEmail]", m_strSMTPServer & " " & ex.Message)
            End If

        End Try

        Return m_strError

    End Function

    ''' <summary>
    ''' Returns the message from the last failed SendEmail on this instance, or "" if none has
    ''' failed.
    ''' </summary>
    Public ReadOnly Property GetError As String
        Get
            Return m_strError
        End Get
    End Property

End Class
