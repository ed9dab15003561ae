' Drives a password-reset request page. On a valid postback it checks the typed email against the
' block lists and looks the user up by email. Only for an existing user with a confirmed email
' does it generate a reset token, build a callback URL from it and mail that URL through a
' template. The form is then hidden and the email notice shown. Page_Load first translates the
' email field and button when a culture id is configured, and error texts pass through
' TranslateForgotMessages.
Imports System
Imports System.Web
Imports OBRIVIA.Authentication.Identity
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.Owin
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Environment
Imports OBRIVIA.Mails
Imports OBRIVIA.Data
Imports OBRIVIA.Web.UI
Imports OBRIVIA.Web.UI.Page
Imports System.Collections.Generic
Imports OBRIVIA.Objects
Imports Resources

Public Class ForgotPassword
    Inherits System.Web.UI.Page
    Protected Property StatusMessage As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Util.IsBlank(Config.AppSettings(StringTable.CachedText58()).Value) = False Then
            TranslateForgot(Config.AppSettings(StringTable.CachedText58()).Value)
        End If
    End Sub

    ' Si se pierde la clave, envie un correo electrónico con un vínculo de restablecimiento de contraseña
    Protected Sub Forgot(ByVal sender As Object, ByVal e As EventArgs) Handles MainButton.Click
        ' IsValid reflects the page validators, and an invalid postback does nothing here.
        If IsValid Then
            ' Validar el usuario del correo electrónico
            CheckBlackList(StringTable.CachedText61(), New Dictionary(Of String, Object) From {
                {StringTable.CachedText82(), Email.Text}}, Email.Text)
            Dim manager = Context.GetOwinContext().GetUserManager(Of ApplicationUserManager)()
            Dim user = manager.FindByEmail(Email.Text)
            ' An unknown email and an unconfirmed one get the same message, and no mail is sent in
            ' either case.
            If user Is Nothing OrElse Not manager.IsEmailConfirmed(user.Id) Then
                DisplayErrorMessage(Page, StringTable.CachedText56(), TranslateForgotMessages(Config.AppSettings(StringTable.CachedText58()).Value, StringTable.CachedText83()))
                Return
            End If

            ' Para obtener más información sobre cómo habilitar la confirmación de cuenta y el restablecimiento de contraseña, visite http://go.microsoft.com/fwlink/?LinkID=320771
            ' Enviar correo electrónico con este vínculo
            Dim code = manager.GeneratePasswordResetToken(user.Id)
            ' The token leaves this method only inside the callback URL built from the current
            ' request.
            Dim callbackUrl = IdentityHelper.GetResetPasswordRedirectUrl(code, Request)
            Mail.SendTemplateMail(Email.Text, StringTable.CachedText84(), callbackUrl, StringTable.CachedText85(), Nothing, Nothing, Nothing, Nothing)
            loginForm.Visible = False
            DisplayEmail.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Works the same as the two-list check on the confirm page. The first list's rejection is
    ''' logged at High severity and throws, while the second's is only logged at Medium severity.
    ''' Here the email doubles as the user name in the log.
    ''' </summary>
    Public Sub CheckBlackList(ByVal FunctionName As String, ByVal Params As IDictionary(Of String, Object), ByVal Username As String)
        Dim bl = New BlackList(StringTable.CachedText66())
        If bl.Check(FunctionName, Params) = False Then
            Sentinel.logBlackListErrors(FunctionName, Params, Sentinel.eErrorSeverity.High, Username, StringTable.CachedText56(), bl.LastError)
            Throw New InvalidOperationException(StringTable.CachedText67())
        End If
        Dim blw = New BlackList(StringTable.CachedText68())
        If blw.Check(FunctionName, Params) = False Then
            Sentinel.logBlackListErrors(FunctionName, Params, Sentinel.eErrorSeverity.Medium, Username, StringTable.CachedText56(), blw.LastError)
        End If
    End Sub

    ''' <summary>
    ''' Copies culture-specific texts from the query rows into the email field's attribute and the
    ''' button text. Other row names are ignored, and it returns True whatever it finds.
    ''' </summary>
    Function TranslateForgot(
            ByVal CultureId As String) As Boolean

        Dim Sql As String = [String].Format(StringTable.CachedText69(), CultureId)
        Dim dt As DataTable = New DataManager(StringTable.CachedText23(), False, Nothing).DataTable(Sql)
        Dim field As String = ""
        For Each dr As DataRow In dt.Rows
            field = dr.Item(StringTable.CachedText70()).ToString
            Select Case (field)
                Case StringTable.CachedText82()
                    Email.Attributes(StringTable.CachedText76()) = dr.Item(StringTable.CachedText77()).ToString
                Case StringTable.CachedText86()
                    MainButton.Text = dr.Item(StringTable.CachedText77()).ToString
            End Select
        Next
        Return True
    End Function
    ''' <summary>
    ''' Unlike the confirm page, every message is looked up by culture and exact text. A blank
    ''' culture or a blank lookup returns Message unchanged.
    ''' </summary>
    Function TranslateForgotMessages(ByVal CultureId As String, ByVal Message As String) As String
        Dim dm As New DataManager(StringTable.CachedText23(), False, Nothing)
        Dim msg As String = Nothing
        If Not Util.IsBlank(CultureId) Then
            msg = dm.GetValue([String].Format(StringTable.CachedText81(), CultureId, Message))
            If Util.IsBlank(msg) Then msg = Message
            Return msg
        Else
            Return Message
        End If
    End Function
End Class
