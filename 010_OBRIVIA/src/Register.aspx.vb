' Creates a new identity account from the form fields and configured defaults, then emails a
' confirmation link built from a generated token. On success the form is locked and a success
' message shown. An identity failure shows only its first error, and any exception is shown
' through the shared error display. Page_Load lets the page render only when a configured switch
' is present and true, and redirects otherwise.
Imports System.Web
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.Owin
Imports OBRIVIA.Authentication
Imports OBRIVIA.Authentication.Identity
Imports OBRIVIA.Localization
Imports OBRIVIA.Mails
Imports OBRIVIA.Globals
Imports OBRIVIA.Upload
Imports OBRIVIA.Web.UI
Imports OBRIVIA.Objects
Imports OBRIVIA.VB.Ref
Imports OBRIVIA.Context

Partial Public Class Register
    Inherits System.Web.UI.Page

    Protected Sub CreateAccountClick(sender As Object, e As EventArgs) Handles MainButton.Click
        Try
            Dim manager = Context.GetOwinContext().GetUserManager(Of ApplicationUserManager)()
            Dim singInManager = Context.GetOwinContext().Get(Of ApplicationSignInManager)()
            Dim user = New ApplicationUser()
            user.Name = Name.Text
            user.SurName = SurName.Text
            user.Email = Email.Text
            user.UserName = UserName.Text
            ' NickName starts out equal to UserName.
            user.NickName = UserName.Text
            user.Avatar = Resources.StringTable.CachedText205()
            user.ProfileName = Config.AppSettings(Resources.StringTable.CachedText222()).Value
            user.RoleId = Config.AppSettings(Resources.StringTable.CachedText223()).Value
            user.CultureId = Config.AppSettings(Resources.StringTable.CachedText208()).Value
            ' Create is called without a password, so the account is stored with none.
            Dim result = manager.Create(user)

            If (result.Succeeded) Then
                'Send mail with link to register
                Dim CallbackUrl As String = IdentityHelper.GetUserConfirmationRedirectUrl(manager.GenerateEmailConfirmationToken(user.Id), user.Id, Request)
                Dim Body = String.Format(Resources.StringTable.CachedText197(), UserName.Text, CallbackUrl)
                Dim HtmlBody As String = String.Format(Resources.StringTable.CachedText198(), UserName.Text, CallbackUrl)
                Mail.SendTemplateMail(Email.Text, Resources.StringTable.CachedText199(), Body, HtmlBody, Resources.StringTable.CachedText200(), Nothing, Resources.StringTable.CachedText56(), Nothing, Nothing, Nothing, Nothing, Resources.StringTable.CachedText56(), Nothing)

                ' Disabling the button and the email and user name fields stops the same account
                ' from being submitted again. Name and SurName stay editable.
                MainButton.Enabled = False
                Email.Enabled = False
                UserName.Enabled = False
                SuccesMessage.Visible = True
                SuccesMessage.Text = Resources.StringTable.CachedText224()
            Else
                ErrorMessage.Visible = True
                ' FirstOrDefault returns Nothing when Errors is empty, which leaves the label
                ' blank.
                ErrorMessage.Text = result.Errors.FirstOrDefault()
            End If
        Catch ex As Exception
            'Error catched and throw to client
            OBRIVIA.Web.UI.Page.DisplayErrorMessage(Page, Resources.StringTable.CachedText131(), ex.Message)
        End Try
    End Sub

    Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Contains is checked first and AndAlso short-circuits, so CBool never sees a missing
        ' setting. A value that is not convertible to Boolean throws here. The empty Then branch
        ' simply lets the page load.
        If (Config.AppSettings.Contains(Resources.StringTable.CachedText138()) AndAlso CBool(Config.AppSettings(Resources.StringTable.CachedText138()).Value)) Then
        Else
            Response.Redirect(Resources.StringTable.CachedText108())
        End If
    End Sub
End Class
