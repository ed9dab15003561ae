Imports System.Collections.Specialized
Imports OBRIVIA.Objects
Imports OBRIVIA.Processing.ProcessManager

Namespace Mails

    ''' <summary>Sends the program's text messages through the SMS gateway at the setting SmsServiceUrl.</summary>
    Public Class Sms

        ''' <summary>
        ''' Posts the text to the mobile number (form fields to and text). True when the gateway takes it; otherwise
        ''' False with the reason in Ret.LastException.
        ''' </summary>
        Public Shared Function JalsaliaSendSms(Entity As EntityObject, mobile As String, text As String, ByRef Ret As ProcessHelper) As Boolean
            Try
                If Not Config.AppSettings.Contains("SmsServiceUrl") OrElse String.IsNullOrWhiteSpace(Config.AppSettings("SmsServiceUrl").Value) Then
                    Throw New InvalidOperationException("The setting SmsServiceUrl names no SMS gateway")
                End If
                Using client As New Net.WebClient()
                    client.UploadValues(Config.AppSettings("SmsServiceUrl").Value, "POST", New NameValueCollection From {{"to", mobile}, {"text", text}})
                End Using
                Return True
            Catch ex As Exception
                Ret.LastException = ex
                Return False
            End Try
        End Function

    End Class

End Namespace
