Imports System.Web
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Authentication
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.Owin
Imports Microsoft.AspNet.Identity.EntityFramework
Imports k = Resources.StringTable

''' <summary>
''' Page that sends a signed-in user, whose account is flagged to change the password, to another
''' page.
''' </summary>
Public Class Index
    Inherits OBRIVIA.Web.UI.Page

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Assumes the page user is a ClaimsPrincipal with a ClaimsIdentity; any other principal
        ' type makes CType throw.
        Dim username As String = CType(CType(CType(sender, System.Web.UI.Page).User, System.Security.Claims.ClaimsPrincipal).Identity, System.Security.Claims.ClaimsIdentity).Name
        If Not Util.IsBlank(username) Then
            Dim manager = HttpContext.Current.GetOwinContext.GetUserManager(Of Authentication.Identity.ApplicationUserManager)()
            Dim user = manager.FindByName(username)
            ' Users whose name contains the string-table value are exempt from the forced
            ' redirect.
            If Not user Is Nothing AndAlso Not username.Contains(k.CachedText196()) Then
                ' Passing False does not end the response, so the page lifecycle continues after
                ' the redirect is set.
                If user.MustChangePassword Then Response.Redirect(k.CachedString1142(), False)
            End If
        End If
    End Sub

End Class
