Imports System.Web.Mvc

Namespace Controlers.UI
<System.Web.Mvc.SessionStateAttribute(System.Web.SessionState.SessionStateBehavior.ReadOnly)>
Public Class MapController
    Inherits ElvavelController

    ''' <summary>
    ''' Passes ObjectName, ObjectWhere, ModuleName and PageName in order to OBRIVIA.UI.Map.GetHTML
    ''' and returns the result as JSON. Only LocalizedException becomes an error payload; other
    ''' exceptions leave the action.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function GetHTML(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Map.GetHTML(ObjectName, ObjectWhere, ModuleName, PageName))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1086(), ex, Response))
        End Try
    End Function
End Class

End Namespace
