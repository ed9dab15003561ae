' Changes the signed-in user's password when the main button is clicked and the page validators
' pass, by handing the current and new password to LoginService. On success it shows a
' confirmation and registers a client script that navigates to a resolved URL after a delay. On
' failure it joins every identity error into one error message. RedirectToAfter is Shared and
' takes any page, so it does not rely on this page's state.
Imports OBRIVIA.Authentication.Identity
Imports OBRIVIA.Authentication
Imports Microsoft.AspNet.Identity
Imports OBRIVIA.Localization
Imports OBRIVIA.Web.UI
Imports System.Text

Public Class ManagePassword
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Protected Sub ChangePassword_Click(sender As Object, e As EventArgs) Handles MainButton.Click
        ' IsValid reflects the page validators, so nothing is changed when a required field is
        ' empty or the confirmation differs from the new password.
        If IsValid Then
            Dim LoginService As LoginService = New LoginService()
            Dim result As IdentityResult = LoginService.changePassword(CurrentPassword.Text, NewPassword.Text, False, False)
            If result.Succeeded Then

                OBRIVIA.Web.UI.Page.DisplayConfirmMessage(Page, Resources.StringTable.CachedText216(), Resources.StringTable.CachedText217())
                ' The confirmation is displayed before the redirect script is registered, and the
                ' target path is resolved against the application root first.
                RedirectToAfter(Page, Resources.StringTable.CachedText218(), ResolveUrl(Resources.StringTable.CachedText219()), Resources.StringTable.CachedText220())
            Else
                ShowErrors(result)
            End If
        End If
    End Sub

    Public Shared Sub RedirectToAfter(aPage As System.Web.UI.Page, key As String, Path As String, MilliSec As String)
        ' The resource string is a format with {0} as the path and {1} as the delay. The path is
        ' JavaScript-string-encoded, while MilliSec is inserted as given. ASP.NET keeps only the
        ' first block registered for the same type and key.
        aPage.ClientScript.RegisterClientScriptBlock(aPage.GetType, key, String.Format(Resources.StringTable.CachedText221(), System.Web.HttpUtility.JavaScriptStringEncode(Path), MilliSec))
    End Sub

    Private Sub ShowErrors(result As IdentityResult)
        Dim message As StringBuilder = New StringBuilder()
        ' Messages are appended with no separator, so several errors run together, and an empty
        ' Errors collection yields an empty message body.
        For Each mensaje As String In result.Errors
            message.Append(mensaje)
        Next
        OBRIVIA.Web.UI.Page.DisplayErrorMessage(Page, Resources.StringTable.CachedText128(), message.ToString())

    End Sub
End Class
