Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.Exceptions
Namespace Controlers.UI
    ''' <summary>
    ''' Read-only session: the two board requests can run in parallel for one user.
    ''' </summary>
    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class KanbanController
        Inherits ElvavelController
        <BlacklistCheck, Compress>
        Public Function GetKanban(ObjectName As String, ObjectWhere As String, ModuleName As String, AdditionalWhere As String, ByVal searchId As Object, ByVal filterValues() As filterHelper) As ActionResult
            Try
                ' searchId is typed Object and filterValues is an array of filterHelper; both are
                ' bound from the request and forwarded as is. GetKanban and GetKanbanColumn share
                ' cached string 1012 for errors.
                Return Json(OBRIVIA.UI.Kanban.GetKanban(ObjectName, ObjectWhere, ModuleName, AdditionalWhere, searchId, filterValues))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString1012, ex, Response))
            End Try
        End Function
        <BlacklistCheck, Compress>
        Public Function GetKanbanColumn(ObjectName As String, ObjectWhere As String, ModuleName As String, AdditionalWhere As String, ColumnId As String, ByVal searchId As Object, ByVal filterValues() As filterHelper) As ActionResult
            Try
                ' The arguments are those of GetKanban plus ColumnId. ColumnId sits between
                ' AdditionalWhere and searchId, so the argument order differs from GetKanban by
                ' that one slot.
                Return Json(OBRIVIA.UI.Kanban.GetKanbanColumn(ObjectName, ObjectWhere, ModuleName, AdditionalWhere, ColumnId, searchId, filterValues))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString1012, ex, Response))
            End Try
        End Function
    End Class
End Namespace
