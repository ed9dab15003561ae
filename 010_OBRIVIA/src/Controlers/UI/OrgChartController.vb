Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.Exceptions
Namespace Controlers.UI
    ''' <summary>
    ''' Read-only session, so node requests can run alongside other requests of the same session.
    ''' </summary>
    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class OrgChartController
        Inherits ElvavelController
        ' POST: /OrgChart/GetNodes
        <Compress, BlacklistCheck>
        Function GetNodes(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String) As ActionResult
            Try
                ' ObjectName, ObjectWhere, ModuleName and PageName are forwarded unchanged. A
                ' LocalizedException becomes a JSON error using cached string 1008.
                Return Json(OBRIVIA.UI.OrgChart.GetNodes(ObjectName, ObjectWhere, ModuleName, PageName))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString1008, ex, Response))
            End Try
        End Function

    End Class
End Namespace
