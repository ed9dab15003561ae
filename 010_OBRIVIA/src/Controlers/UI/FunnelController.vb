Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.Exceptions
Namespace Controlers.UI
    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class FunnelController
        Inherits ElvavelController
        ' POST: /Funnel/GetHTML
        <BlacklistCheck, Compress>
        Function GetHTML(ObjectName As String, ObjectWhere As String, AdditionalWhere As String, ModuleName As String, PageName As String) As ActionResult
            Try
                ' All five request values go to the Funnel logic unchanged, and its result is
                ' returned as JSON. Only a LocalizedException becomes an error reply, using cached
                ' string 1009; any other exception propagates.
                Return Json(OBRIVIA.UI.Funnel.GetHTML(ObjectName, ObjectWhere, AdditionalWhere, ModuleName, PageName))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString1009, ex, Response))
            End Try
        End Function

    End Class
End Namespace
