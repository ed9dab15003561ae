' Passes four request values and the optional Defaults array to OBRIVIA.UI.Html.GetHTML and
' returns the result as JSON. Defaults arrives as Nothing when the request omits it, and only a
' LocalizedException is caught and returned as an AjaxError payload.
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Utilities.General

Namespace Controlers.UI
    <System.Web.Mvc.SessionState(System.Web.SessionState.SessionStateBehavior.ReadOnly)>
    Public Class HtmlController
        Inherits ElvavelController

        <Compress, BlacklistCheck>
        Function GetHTML(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String, Optional Defaults As KeyValuePairs() = Nothing) As System.Web.Mvc.ActionResult
            Try
                Return Json(OBRIVIA.UI.Html.GetHTML(ObjectName, ObjectWhere, ModuleName, PageName, Defaults))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1107(), ex, Response))
            End Try
        End Function

    End Class
End Namespace
