Imports System.Net.Mail
Imports OBRIVIA.Objects

Namespace Mails

    ''' <summary>Sends the program's mails through System.Net.Mail to the server of the settings SmtpHost and SmtpPort.</summary>
    Public Class Mail

        ''' <summary>Sends a mail with a plain body and an HTML body, without copies.</summary>
        Public Shared Function SendTemplateMail(sendTo As String, subject As String, body As String, htmlBody As String,
                                                templateName As String, attachments As List(Of Attachment), from As String,
                                                entity As IEntity) As Boolean
            Return SendTemplateMail(sendTo, subject, body, htmlBody, templateName, attachments, from, Nothing, entity, Nothing, Nothing, Nothing, Nothing)
        End Function

        ''' <summary>
        ''' Sends a mail to the addresses of sendTo, cc and bcc (separated by ',' or ';') from from (shown as fromAlias),
        ''' its plain body and, when given, its HTML body as an alternative view, with the attachments. Throws on failure.
        ''' templateName, entity and sendDate are accepted for the callers and not used in sending.
        ''' </summary>
        Public Shared Function SendTemplateMail(sendTo As String, subject As String, body As String, htmlBody As String,
                                                templateName As String, attachments As List(Of Attachment), from As String,
                                                replyTo As String, entity As IEntity, sendDate As String, cc As String,
                                                fromAlias As String, bcc As String) As Boolean
            Using message As New MailMessage()
                Dim sender As String = If(String.IsNullOrWhiteSpace(from), Setting("MailFrom", "noreply@localhost"), from)
                message.From = If(String.IsNullOrWhiteSpace(fromAlias), New MailAddress(sender), New MailAddress(sender, fromAlias))
                AddAll(message.To, sendTo)
                AddAll(message.CC, cc)
                AddAll(message.Bcc, bcc)
                If message.To.Count + message.CC.Count + message.Bcc.Count = 0 Then Throw New ArgumentException("A mail needs a recipient", NameOf(sendTo))
                If Not String.IsNullOrWhiteSpace(replyTo) Then message.ReplyToList.Add(replyTo)
                message.Subject = If(subject, String.Empty)
                message.Body = If(body, String.Empty)
                message.IsBodyHtml = String.IsNullOrEmpty(htmlBody) AndAlso body IsNot Nothing AndAlso body.Contains("<")
                If Not String.IsNullOrEmpty(htmlBody) Then
                    message.AlternateViews.Add(AlternateView.CreateAlternateViewFromString(htmlBody, Nothing, "text/html"))
                End If
                If attachments IsNot Nothing Then
                    For Each a As Attachment In attachments
                        message.Attachments.Add(a)
                    Next
                End If
                Using client As New SmtpClient()
                    Dim host As String = Setting("SmtpHost", Nothing)
                    If host IsNot Nothing Then
                        client.Host = host
                        client.Port = CInt(Setting("SmtpPort", "25"))
                    End If
                    client.Send(message)
                End Using
            End Using
            Return True
        End Function

        Private Shared Sub AddAll(list As MailAddressCollection, addresses As String)
            If String.IsNullOrWhiteSpace(addresses) Then Return
            For Each a As String In addresses.Split({","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
                If Not String.IsNullOrWhiteSpace(a) Then list.Add(a.Trim())
            Next
        End Sub

        Private Shared Function Setting(key As String, fallback As String) As String
            If Config.AppSettings.Contains(key) AndAlso Not String.IsNullOrWhiteSpace(Config.AppSettings(key).Value) Then Return Config.AppSettings(key).Value
            Return fallback
        End Function

    End Class

End Namespace
