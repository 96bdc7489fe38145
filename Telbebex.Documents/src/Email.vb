Imports System.Net
Imports System.Net.Mail
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Resources
Imports Telbebex.Setup

''' <summary>
''' Sends the e-mails waiting in EmailQueue through the SMTP server of the program's e-mail
''' settings, from the configured account to itself, each with its document attached.
''' </summary>
Public Class Email

    Private Shared ReadOnly m_sending As New Object

    ''' <summary>
    ''' A thread-pool task: errors are logged and shown in the status bar, never thrown.
    ''' </summary>
    Public Shared Sub SendMailTask(ByVal state As Object)
        SyncLock m_sending
            Dim fields As EmailFields = Nothing
            Try
                Dim setup As EmailSettings = New Configuration().EmailSetup
                Using client As New SmtpClient(setup.SMTPServerHost, CInt(setup.SMTPServerPort))
                    client.EnableSsl = setup.SSL
                    client.Credentials = New NetworkCredential(setup.Email, setup.Password)
                    While EmailQueue.Count > 0
                        fields = CType(EmailQueue.Dequeue, EmailFields)
                        Using message As New MailMessage(setup.Email, setup.Email, fields.Subject, fields.Body)
                            If fields.AttachmentStream IsNot Nothing Then
                                fields.AttachmentStream.Position = 0
                                message.Attachments.Add(New Attachment(fields.AttachmentStream, fields.AttachmentFileName))
                            End If
                            client.Send(message)
                        End Using
                    End While
                End Using
            Catch ex As Exception
                WriteError(ex, "Telbebex.Documents.Email.SendMailTask")
                If SetMDITempStatusWithColor IsNot Nothing Then
                    SetMDITempStatusWithColor(String.Format(Dictionary.GetResource("strErrorEmailSend"), If(fields Is Nothing, String.Empty, fields.AttachmentFileName)), Color.Red)
                End If
            End Try
        End SyncLock
    End Sub

End Class
