Imports System.Web.Mvc
Imports System.Web.Routing

''' <summary>
''' The main route for the application
''' </summary>
Public Module RouteConfig
    Public Sub RegisterRoutes(ByVal routes As RouteCollection)
        ' The confirmation link that 008's IdentityHelper mails leads to the confirm page.
        routes.MapPageRoute("AccountConfirm", "Account/Confirm", "~/Confirm.aspx")
        ' The reset link that ForgotPassword mails, and the addresses the Office and mail consents return to.
        routes.MapPageRoute("AccountResetPassword", "Account/ResetPassword", "~/ResetPassword.aspx")
        routes.MapPageRoute("OfficeReceiveToken", "SOCIAL/ReceiveToken.aspx", "~/ContactsToken.aspx")
        routes.MapPageRoute("MailsAuth", "Mails/Auth", "~/MailToken.aspx")
        ' Download.GetLink's address is served by Download.ashx's handler (Web.config's httpHandlers).
        routes.Ignore("Common/DownloadDocument.aspx")
        routes.MapRoute("Default", "{controller}/{action}")
    End Sub
End Module
