' Serves one JSON endpoint that forwards four request values to SQLFeed.GetHTML unchanged. A
' LocalizedException is answered with an AjaxError payload, while other exceptions propagate past
' the action.
Imports OBRIVIA.Exceptions
Imports OBRIVIA.UI

Namespace Controlers.UI
    <System.Web.Mvc.SessionState(System.Web.SessionState.SessionStateBehavior.ReadOnly)>
    Public Class SQLFeedController
        Inherits ElvavelController

        <BlacklistCheck, Compress>
        Function GetHTML(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(SQLFeed.GetHTML(ObjectName, ObjectWhere, ModuleName, PageName))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1137(), ex, Response))
            End Try
        End Function
    End Class
End Namespace
