Imports System.Web
Imports OBRIVIA.Authentication.Identity
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.Owin
Imports OBRIVIA.Web.UI.Page

''' <summary>
''' Page of the reset link that ForgotPassword mails (Account/ResetPassword?code=...): the account's e-mail, the new
''' password and its confirmation, reset with the link's code.
''' </summary>
Public Class ResetPassword
    Inherits System.Web.UI.Page

    Protected WithEvents PassPanel As System.Web.UI.WebControls.PlaceHolder
    Protected WithEvents Email As System.Web.UI.WebControls.TextBox
    Protected WithEvents Password As System.Web.UI.WebControls.TextBox
    Protected WithEvents MainButton As System.Web.UI.WebControls.LinkButton
    Protected WithEvents successPanel As System.Web.UI.WebControls.PlaceHolder

    Protected Sub Reset(ByVal sender As Object, ByVal e As EventArgs) Handles MainButton.Click
        ' Nothing is changed when a validator failed, a mismatched confirmation included.
        If IsValid Then
            Dim manager = Context.GetOwinContext().GetUserManager(Of ApplicationUserManager)()
            Dim user = manager.FindByEmail(Email.Text)
            Dim code = IdentityHelper.GetCodeFromRequest(Request)
            If user Is Nothing OrElse code Is Nothing Then
                DisplayErrorMessage(Page, "ResetPassword", "The link is not valid for this e-mail address.")
                Return
            End If
            Dim result As IdentityResult = manager.ResetPassword(user.Id, code, Password.Text)
            If result.Succeeded Then
                PassPanel.Visible = False
                successPanel.Visible = True
            Else
                DisplayErrorMessage(Page, "ResetPassword", String.Join(" ", result.Errors))
            End If
        End If
    End Sub

End Class
