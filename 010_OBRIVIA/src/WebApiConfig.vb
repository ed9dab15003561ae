Imports System.Web.Http
Imports System.Web.Http.Cors
Public Module WebApiConfig
	''' <summary>
	''' Only attribute-routed Web API controllers get routes here.
	''' </summary>
	Public Sub Register(ByVal config As HttpConfiguration)
		' Web API routes
		config.MapHttpAttributeRoutes()
	End Sub
End Module
