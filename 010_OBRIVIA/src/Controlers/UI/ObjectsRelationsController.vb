Imports System.Web.Mvc
Imports OBRIVIA.UI.Edit
Imports OBRIVIA.Utilities.General

Namespace Controlers.UI
<System.Web.Mvc.SessionStateAttribute(System.Web.SessionState.SessionStateBehavior.ReadOnly)>
Public Class ObjectsRelationsController
    Inherits ElvavelController

    ''' <summary>
    ''' Takes the same parameters as MapController.GetHTML plus Mode and passes them all in order to
    ''' ObjectsRelations.GetHTML. On a LocalizedException it uses its own string table entry,
    ''' separate from the Map one.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function GetHTML(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String, Mode As String) As ActionResult
        Try
            Return Json(OBRIVIA.UI.ObjectsRelations.GetHTML(ObjectName, ObjectWhere, ModuleName, PageName, Mode))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1087(), ex, Response))
        End Try
    End Function

End Class
End Namespace
