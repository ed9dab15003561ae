Imports System.Web.Mvc
Imports System.Web.Routing

''' <summary>
''' The main route for the application
''' </summary>
Public Module RouteConfig
    Public Sub RegisterRoutes(ByVal routes As RouteCollection)
        ' The confirmation link that 008's IdentityHelper mails leads to the confirm page.
        routes.MapPageRoute("AccountConfirm", "Account/Confirm", "~/Confirm.aspx")
        routes.MapRoute("Default", "{controller}/{action}")
    End Sub
End Module
