Imports System.Web
Imports OBRIVIA.Utilities.General.Util

''' <summary>
''' Reads Identity-related values from query strings and builds absolute links for password reset
''' and account confirmation. These links prefer the referrer's scheme and host when the referrer's
''' host matches the request host. RedirectToReturnUrl limits return targets to local paths through
''' IsLocalUrl.
''' </summary>
Public Class IdentityHelper
    ' Used for XSRF when linking external logins
    Public Const XsrfKey As String = "xsrfKey"
    Public Const ProviderNameKey As String = "providerName"
    Public Const CodeKey As String = "code"
    Public Const UserIdKey As String = "userId"

    Public Shared Function GetProviderNameFromRequest(request As HttpRequest) As String
        Return request.QueryString(ProviderNameKey)
    End Function

    Public Shared Function GetCodeFromRequest(request As HttpRequest) As String
        Return request.QueryString(CodeKey)
    End Function

    Public Shared Function GetUserIdFromRequest(request As HttpRequest) As String
        ' Unlike the other readers, the user id is URL-decoded again after the query string's own
        ' decoding.
        Return HttpUtility.UrlDecode(request.QueryString(UserIdKey))
    End Function

    Public Shared Function GetResetPasswordRedirectUrl(code As String, request As HttpRequest) As String

        Dim lCode = HttpUtility.UrlEncode(code)
        Dim applicationPath As String = ""
        Dim lPostFix As String = "/Account/ResetPassword?code=" & lCode

        If request.ApplicationPath = "/" = False Then
            applicationPath = request.ApplicationPath
        End If

        ' The referrer's authority is used only when its host matches the request host, and it can
        ' carry a different scheme or port than the request URL.
        If (request.UrlReferrer Is Nothing = False) AndAlso request.UrlReferrer.Host = request.Url.Host Then
            Return request.UrlReferrer.GetLeftPart(UriPartial.Authority) & applicationPath & lPostFix
        End If
        Return request.Url.GetLeftPart(UriPartial.Authority) & applicationPath & lPostFix

    End Function

    Public Shared Function GetUserConfirmationRedirectUrl(code As String, userId As String, request As HttpRequest) As String

        Dim lCode = HttpUtility.UrlEncode(code)
        Dim lUser = HttpUtility.UrlEncode(userId)
        Dim lPostFix As String = "/Account/Confirm?code=" & lCode & "&userId=" & lUser
        Dim applicationPath As String = ""

        If IsBlank(request) = True AndAlso Config.AppSettings.Contains(OBRIVIA.Utilities.Constants.AddinServerSite) = True Then
            applicationPath = Config.AppSettings(OBRIVIA.Utilities.Constants.AddinServerSite).Value
            If applicationPath.EndsWith("/") = True Then
                applicationPath = applicationPath.Remove(applicationPath.Length - 1)
            End If
            Return applicationPath & lPostFix
        Else
            If request.ApplicationPath = "/" = False Then
                applicationPath = request.ApplicationPath
            End If

            If (request.UrlReferrer Is Nothing = False) AndAlso request.UrlReferrer.Host = request.Url.Host Then
                Return request.UrlReferrer.GetLeftPart(UriPartial.Authority) & applicationPath & lPostFix
            End If
            Return request.Url.GetLeftPart(UriPartial.Authority) & applicationPath & lPostFix
        End If

    End Function

    Private Shared Function IsLocalUrl(url As String) As Boolean
        ' Accepts '/', '/path' and '~/path', but rejects '//host' and '/\host', which browsers
        ' treat as other hosts.
        Return Not String.IsNullOrEmpty(url) AndAlso ((url(0) = "/"C AndAlso (url.Length = 1 OrElse (url(1) <> "/"C AndAlso url(1) <> "\"C))) OrElse (url.Length > 1 AndAlso url(0) = "~"C AndAlso url(1) = "/"C))
    End Function

    Public Shared Sub RedirectToReturnUrl(returnUrl As String, response As HttpResponse, endResponse As Boolean, context As HttpContext)
        ' Empty or non-local targets fall back to the application root.
        If String.IsNullOrEmpty(returnUrl) OrElse IsLocalUrl(returnUrl) = False Then
            returnUrl = "~/"
        End If

        response.Redirect(returnUrl, endResponse)
        If endResponse = True Then
            context.ApplicationInstance.CompleteRequest()
        End If
    End Sub

End Class
