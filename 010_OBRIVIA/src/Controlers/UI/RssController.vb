' Serves one JSON endpoint that forwards four request values to OBRIVIA.UI.Rss.GetHTML. Only a
' LocalizedException is caught; it is answered with an AjaxError payload built from this
' controller's resource string.
Imports OBRIVIA.Exceptions
Imports OBRIVIA.UI
Namespace Controlers.UI
    <System.Web.Mvc.SessionState(System.Web.SessionState.SessionStateBehavior.ReadOnly)>
    Public Class RssController
        Inherits ElvavelController
        <BlacklistCheck, Compress>
        Function GetHTML(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(OBRIVIA.UI.Rss.GetHTML(ObjectName, ObjectWhere, ModuleName, PageName))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1136(), ex, Response))
            End Try
        End Function
    End Class
End Namespace
