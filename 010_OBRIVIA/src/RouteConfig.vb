Imports System.Web.Mvc
Imports System.Web.Routing

''' <summary>
''' The main route for the application
''' </summary>
Public Module RouteConfig
    Public Sub RegisterRoutes(ByVal routes As RouteCollection)
        routes.MapRoute("Default", "{controller}/{action}")
    End Sub
End Module
