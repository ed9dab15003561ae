' Serves navigation nodes as JSON through the shared methods of Navigation. GetMainNodes,
' GetNavNodes and RefreshNodes take no arguments; the other actions forward ids, a source and
' target, or a parent and order. Each action is a single forwarding call wrapped so that a
' LocalizedException becomes an AjaxError payload with an action-specific resource string, while
' other exceptions propagate. The controller keeps no fields, so any state lives behind
' Navigation.
Imports OBRIVIA.Exceptions
Imports OBRIVIA.UI

Namespace Controlers.UI
    ''' <summary>
    ''' Read-only session state lets one user's requests run side by side instead of queuing on the
    ''' session lock; in exchange, changes written to Session during these actions are not saved.
    ''' </summary>
    <System.Web.Mvc.SessionState(System.Web.SessionState.SessionStateBehavior.ReadOnly)>
    Public Class NavigationController
        Inherits ElvavelController

        <Compress, BlacklistCheck>
        Function GetMainNodes() As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(Navigation.GetMainNodes())
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1119(), ex, Response))
            End Try
        End Function

        <Compress, BlacklistCheck>
        Function GetNavNodes() As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(Navigation.GetNavNodes())
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1120(), ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' HideAutoSQLNodes is a non-nullable Boolean, so a request that leaves it out fails
        ''' binding before the call. ParentId, a String, arrives as Nothing when absent.
        ''' </summary>
        <Compress, BlacklistCheck>
        Function GetNodesById(ParentId As String, HideAutoSQLNodes As Boolean) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(Navigation.GetNodesById(ParentId, HideAutoSQLNodes))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1121(), ex, Response))
            End Try
        End Function

        <Compress, BlacklistCheck>
        Function GetAreaNode(ParentId As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(Navigation.GetAreaNode(ParentId))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1122(), ex, Response))
            End Try
        End Function

        <Compress, BlacklistCheck>
        Function GetProcessesNodes(AreaId As String, Source As String, Target As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(Navigation.GetProcessesNodes(AreaId, Source, Target))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1123(), ex, Response))
            End Try
        End Function

        <Compress, BlacklistCheck>
        Function DeleteNode(NodeId As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(Navigation.DeleteNode(NodeId))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1124(), ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' Order is bracketed because it is a Visual Basic keyword. The brackets only escape the
        ''' name, so the value is still bound from a request field called Order.
        ''' </summary>
        <Compress, BlacklistCheck>
        Function RelocateNode(Id As String, ParentId As String, [Order] As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(Navigation.RelocateNode(Id, ParentId, [Order]))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1125(), ex, Response))
            End Try
        End Function

        <Compress, BlacklistCheck>
        Function RefreshNodes() As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(Navigation.RefreshNodes())
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1126(), ex, Response))
            End Try
        End Function
    End Class
End Namespace
