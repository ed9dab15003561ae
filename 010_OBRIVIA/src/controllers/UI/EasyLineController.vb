' Serves one JSON endpoint that forwards four request values to OBRIVIA.UI.EasyLine.GetHTML,
' catching only LocalizedException. The class sits in namespace controllers.UI, not the
' Controlers.UI that holds the other controllers here.
Imports OBRIVIA.Exceptions
Imports OBRIVIA.UI

Namespace controllers.UI
    <System.Web.Mvc.SessionState(System.Web.SessionState.SessionStateBehavior.ReadOnly)>
    Public Class EasyLineController
        Inherits ElvavelController

        <BlacklistCheck, Compress>
        Function GetHTML(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(OBRIVIA.UI.EasyLine.GetHTML(ObjectName, ObjectWhere, ModuleName, PageName))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1141(), ex, Response))
            End Try
        End Function
    End Class
End Namespace
