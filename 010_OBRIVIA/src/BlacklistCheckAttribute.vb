Imports System.Web.Mvc
Imports OBRIVIA.Environment.Sentinel
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Utilities
Imports OBRIVIA.Web.GlobalVars

''' <summary>
''' Esta clase, realmente es una acción que puede ser aplicada a las acciones de los
''' controladores Mvc, sin necesidad de implementar su código en cada acción. La
''' idea, es que la seguridad, tal y como está implementada sea transparente a
''' las acciones y a los controladores.
''' 
''' La clase puede ser utilizada de esta manera:
''' 
''' 'Utilizando el atributo BlacklistCheck()
''' Namespace ObriVia.Controllers
'''   <BlacklistCheck()> _
''' Public Class HomeController
''' 
''' O luego
''' 
'''  Public Class HomeController
''' 
''' <BlacklistCheck()> _
'''          Function Index() As ActionResult
'''             Return View()
'''          End Function
''' End Namespace
''' 
''' </summary>
''' <remarks></remarks>
Public Class BlacklistCheckAttribute
    Inherits ActionFilterAttribute

    ''' <summary>
    ''' Intercepta las evocaciones al framework con el propósito de verificar que las acciones
    ''' no se comportan de forma maliciosa.
    ''' </summary>
    ''' <param name="FilterContext">The Mvc FilterContext</param>
    ''' <remarks></remarks>
    Public Overrides Sub OnActionExecuting(FilterContext As ActionExecutingContext)
        ' Two lists are checked in order. The critical list comes first, and its failure ends
        ' the request before the minor list is consulted.
        Dim checker As New BlackList(Resources.StringTable.CachedText66())

        'Verifica la lista negra asociada a errores considerados críticos.
        'Estos errores abortan la ejecución de la acción.
        If Not checker.Check(FilterContext.ActionDescriptor.ActionName, FilterContext.ActionParameters) Then
            ' LastError is read right after the failed Check, before the checker is replaced.
            ' The user name and id come from the current ConfToken.
            logBlackListErrors(FilterContext.ActionDescriptor.ActionName, FilterContext.ActionParameters, eErrorSeverity.Critical, ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, checker.LastError)
            ' Throwing aborts the action, and no further filters or the action body run.
            Throw New LocalizedException(Resources.StringTable.CachedText67(), LocalizedException.SeverityTypes.Error, Nothing)
        End If

        'Verifica la lista negra asociada a errores considerados NO críticos.
        checker = New BlackList(Resources.StringTable.CachedText68())

        ' A failure on the minor list is only logged, and the action still executes.
        If Not checker.Check(FilterContext.ActionDescriptor.ActionName, FilterContext.ActionParameters) Then
            logBlackListErrors(FilterContext.ActionDescriptor.ActionName, FilterContext.ActionParameters, eErrorSeverity.Minor, ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, checker.LastError)
        End If
    End Sub
End Class
