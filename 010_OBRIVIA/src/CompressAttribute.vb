Imports System.IO.Compression
Imports System.Web
Imports System.Web.Mvc
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Utilities
Imports OBRIVIA.Utilities.General

''' <summary>
''' Esta clase, realmente es una acción que puede ser aplicada a las acciones de los
''' controladores Mvc, sin necesidad de implementar su código en cada acción. La
''' idea, es que el GZIP y la compresión de archivos JavaScript, sea transparente a
''' las acciones y a los controladores.
''' 
''' La clase debe ser utilizada de esta manera:
''' 
''' 'Utilizando el atributo CompressArribute
''' Namespace ObriVia.Controllers
'''   <Compress()> _
''' Public Class HomeController
''' 
''' O luego
''' 
'''   Public Class HomeController
'''   
'''       <Compress()> _
'''       Function Index() As ActionResult
'''          'Do something
'''       End Function
'''   
'''  End Class
''' End Namespace
''' 
''' </summary>
''' <remarks></remarks>
Public Class CompressAttribute
    Inherits ActionFilterAttribute

    ''' <param name="FilterContext">The Mvc FilterContext</param>
    ''' <remarks></remarks>
    Public Overrides Sub OnActionExecuting(FilterContext As ActionExecutingContext)
        Try
            'Manda un mensaje por  si acaso hubiese un error en la condición IF
            If FilterContext Is Nothing Then
                Util.LogWarning(Resources.StringTable.GetString602(), Resources.StringTable.CachedText177())
                Return
            End If

            If FilterContext.HttpContext Is Nothing Then
                Util.LogWarning(Resources.StringTable.GetString603(), Resources.StringTable.CachedText177())
                Return
            End If

            If FilterContext.HttpContext.Request Is Nothing Then
                Util.LogWarning(Resources.StringTable.GetString604(), Resources.StringTable.CachedText177())
                Return
            End If

            If FilterContext.HttpContext.Request.Headers(Resources.StringTable.GetString605()) Is Nothing Then
                Util.LogWarning(Resources.StringTable.GetString606(), Resources.StringTable.CachedText177())
                Return
            End If

            If FilterContext.HttpContext.Response Is Nothing Then
                Util.LogWarning(Resources.StringTable.GetString607(), Resources.StringTable.CachedText177())
                Return
            End If

            If FilterContext.HttpContext.Response.Filter Is Nothing Then
                Util.LogWarning(Resources.StringTable.GetString608(), Resources.StringTable.CachedText177())
                Return
            End If

            'Verifica si hay una cadena de navegación en el HTML
            If String.IsNullOrEmpty(FilterContext.HttpContext.Request.Headers(Resources.StringTable.GetString605())) Then Return

            Dim acceptEncoding As String = FilterContext.HttpContext.Request.Headers(Resources.StringTable.GetString605()).ToLowerInvariant
            Dim Response As HttpResponseBase = FilterContext.HttpContext.Response

            ' The first encoding found wins. When the client accepts both, the one checked
            ' here is used, and the gzip branch is not reached.
            If (acceptEncoding.Contains(Resources.StringTable.GetString609())) Then
                ' The compressing stream wraps the existing filter, so its output passes
                ' through any filter already installed. The header appended below must name
                ' this same encoding or the client cannot decode the body.
                Response.Filter = New DeflateStream(Response.Filter, CompressionMode.Compress)
                Response.AppendHeader(Resources.StringTable.GetString492(), Resources.StringTable.GetString609())
            ElseIf (acceptEncoding.Contains(Resources.StringTable.GetString610())) Then
                Response.Filter = New GZipStream(Response.Filter, CompressionMode.Compress)
                Response.AppendHeader(Resources.StringTable.GetString492(), Resources.StringTable.GetString610())
            End If

        Catch ex As Exception
            ' Any failure is rethrown as a LocalizedException of Error severity, so AjaxError
            ' reports it as an ordinary error.
            Throw New LocalizedException(ex, Resources.StringTable.GetString611() & ex.Message, LocalizedException.SeverityTypes.Error, Nothing)
        End Try
    End Sub
End Class
