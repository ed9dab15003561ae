Imports OBRIVIA.Exceptions
Imports OBRIVIA.UI

Namespace Controlers.UI
    <System.Web.Mvc.SessionState(System.Web.SessionState.SessionStateBehavior.ReadOnly)>
    Public Class ViewController
        Inherits ElvavelController

        <Compress, BlacklistCheck>
        Public Function GetViewTemplate(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String, TemplateId As String) As System.Web.Mvc.ActionResult
            Try
                ' The full OBRIVIA.UI.View name is needed here. Unqualified, View would bind to
                ' the View method inherited from the MVC Controller.
                Return Me.Json(OBRIVIA.UI.View.GetViewTemplate(ObjectName, ObjectWhere, ModuleName, PageName, TemplateId))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1138(), ex, Response))
            End Try
        End Function
    End Class
End Namespace
