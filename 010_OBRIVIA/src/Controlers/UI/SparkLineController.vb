' Serves one JSON endpoint that forwards four request values to OBRIVIA.UI.SparkLine.GetHTML and
' returns its result. Only a LocalizedException is caught; it becomes an AjaxError payload built
' with this controller's own resource string.
Imports OBRIVIA.Exceptions
Imports OBRIVIA.UI

Namespace Controlers.UI
    <System.Web.Mvc.SessionState(System.Web.SessionState.SessionStateBehavior.ReadOnly)>
    Public Class SparkLineController
        Inherits ElvavelController


        <Compress, BlacklistCheck>
        Function GetHTML(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(OBRIVIA.UI.SparkLine.GetHTML(ObjectName, ObjectWhere, ModuleName, PageName))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1139(), ex, Response))
            End Try
        End Function

    End Class
End Namespace
