Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.Exceptions
Namespace Controlers.UI
    ''' <summary>
    ''' Read-only session, so several mail requests from one user can run at once without waiting on
    ''' a session lock.
    ''' </summary>
    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class MailController
        Inherits ElvavelController
        <Compress, BlacklistCheck>
        Function GetMailConfig(ModuleName As String, PageName As String, ObjectName As String, ObjectWhere As String) As ActionResult
            Try
                ' GetMailConfig, GetMailFolders, GetMailHeaders and GetMail all report errors with
                ' cached string 995. GetMails, DownloadMails, the badge action and the token
                ' actions use their own strings.
                Return Json(OBRIVIA.UI.Mail.GetMailConfig(ModuleName, PageName, ObjectName, ObjectWhere))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString995, ex, Response))
            End Try
        End Function
        <BlacklistCheck, Compress>
        Function GetMailFolders() As ActionResult
            Try
                Return Json(OBRIVIA.UI.Mail.GetMailFolders())
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString995, ex, Response))
            End Try
        End Function
        <BlacklistCheck, Compress>
        Function GetMails(Optional Uid As Long = 0, Optional PageSize As Integer = 50, Optional Folder As String = "inbox", Optional Seen As Boolean = False, Optional MailAddress As String = "", Optional Subject As String = "", Optional Body As String = "", Optional MailDateMin As Object = Nothing, Optional MailDateMax As Object = Nothing) As ActionResult
            Try
                ' Every filter is optional. A bare request gives Uid 0, PageSize 50, the folder
                ' named inbox, Seen False, empty search texts and Nothing for both date bounds.
                ' MailDateMin and MailDateMax are typed Object, so whatever the binder yields is
                ' passed on untyped.
                Return Json(OBRIVIA.UI.Mail.GetMails(Uid, PageSize, Folder, Seen, MailAddress, Subject, Body, MailDateMin, MailDateMax))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString996, ex, Response))
            End Try
        End Function
        <BlacklistCheck, Compress>
        Function DownloadMails(Folder As String, Optional PageSize As Integer = 50) As ActionResult
            Try
                ' Only Folder and PageSize come from the client; the third argument is always
                ' Nothing here.
                Return Json(OBRIVIA.UI.Mail.DownloadMails(Folder, PageSize, Nothing))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString997, ex, Response))
            End Try
        End Function
        <Compress, BlacklistCheck>
        Function GetMailHeaders(Optional Page As Integer = 0, Optional PageSize As Integer = 50, Optional Folder As String = "inbox", Optional Seen As Boolean = False, Optional MailAddress As String = "", Optional Subject As String = "", Optional Body As String = "", Optional MailDateMin As Object = Nothing, Optional MailDateMax As Object = Nothing) As ActionResult
            Try
                ' Pages by number, starting at the default 0, where GetMails starts from a Uid
                ' instead. The other defaults match GetMails.
                Return Json(OBRIVIA.UI.Mail.GetMailHeaders(Page, PageSize, Folder, Seen, MailAddress, Subject, Body, MailDateMin, MailDateMax))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString995, ex, Response))
            End Try
        End Function
        <BlacklistCheck, Compress>
        Function GetMail(MessageId As String, Mode As String) As ActionResult
            Try
                ' MessageId and Mode have no defaults, so an omitted value arrives as Nothing and
                ' is passed on.
                Return Json(OBRIVIA.UI.Mail.GetMail(MessageId, Mode))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString995, ex, Response))
            End Try
        End Function
        <Compress, BlacklistCheck>
        Function GetMailBadgeValue() As ActionResult
            Try
                ' The argument is a cached localized text resource chosen on the server, not a
                ' request value. Failures use cached string 998.
                Return Json(OBRIVIA.UI.Mail.GetMailBadgeValue(Resources.StringTable.CachedText56))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString998, ex, Response))
            End Try
        End Function

        <BlacklistCheck, Compress>
        Public Function refreshMailToken() As ActionResult
            Try
                ' Both arguments come from the server-side ConfToken.UserSecurity rather than the
                ' request, so the call acts on the email account settings and user id held there.
                ' If ConfToken or UserSecurity is Nothing, the resulting NullReferenceException is
                ' not a LocalizedException and escapes the catch.
                Return Json(OBRIVIA.UI.Mail.refreshMailToken(Web.GlobalVars.ConfToken.UserSecurity.EmailAccountSettings, Web.GlobalVars.ConfToken.UserSecurity.UserId))

            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString999, ex, Response))
            End Try
        End Function

        <BlacklistCheck, Compress>
        Public Function checkMailToken() As ActionResult
            Try
                ' Reads the same two server-side values as refreshMailToken and shares its cached
                ' error string 999.
                Return Json(OBRIVIA.UI.Mail.checkMailToken(Web.GlobalVars.ConfToken.UserSecurity.EmailAccountSettings, Web.GlobalVars.ConfToken.UserSecurity.UserId))

            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString999, ex, Response))
            End Try
        End Function


    End Class
End Namespace
