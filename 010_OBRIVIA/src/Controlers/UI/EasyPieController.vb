' Serves one JSON endpoint that hands its four request values to OBRIVIA.UI.EasyPie.GetHTML and
' returns the result as JSON. A LocalizedException becomes an AjaxError payload instead, and any
' other exception propagates out of the action.
Imports OBRIVIA.Exceptions
Imports OBRIVIA.UI

Namespace Controlers.UI
    <System.Web.Mvc.SessionState(System.Web.SessionState.SessionStateBehavior.ReadOnly)>
    Public Class EasyPieController
        Inherits ElvavelController

        <BlacklistCheck, Compress>
        Function GetHTML(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(OBRIVIA.UI.EasyPie.GetHTML(ObjectName, ObjectWhere, ModuleName, PageName))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1140(), ex, Response))
            End Try
        End Function
    End Class
End Namespace
