Imports Microsoft.AspNet.SignalR
Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.Exceptions
Imports OBRIVIA.UI
Imports Microsoft.AspNet.Identity
Imports OBRIVIA.Web
Namespace Controlers.UI
    ''' <summary>
    ''' Read-only session state, so the menu actions here cannot persist session changes.
    ''' </summary>
    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class MenuManagerController
        Inherits ElvavelController
        <Compress, BlacklistCheck>
        Function GetAppMenus(AppName As String) As ActionResult
            Try
                ' Each menu action passes its arguments straight to MenuManager and returns the
                ' result as JSON. LocalizedException failures use a separate cached string per
                ' action, 1004 to 1007.
                Return Json(MenuManager.GetMenus(AppName))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString1004, ex, Response))
            End Try
        End Function
        <Compress, BlacklistCheck>
        Function AddNew(AppName As String) As ActionResult
            Try
                Return Json(MenuManager.AddMenu(AppName))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString1005, ex, Response))
            End Try
        End Function
        <Compress, BlacklistCheck>
        Function DeleteMenu(MenuId As String) As ActionResult
            Try
                ' MenuId is bound as a plain string, so no format check happens in this action.
                Return Json(MenuManager.DeleteMenu(MenuId))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString1006, ex, Response))
            End Try
        End Function
        <Compress, BlacklistCheck>
        Function RelocateMenu(Id As String, [Order] As String, ParentId As String) As ActionResult
            Try
                ' Order is bracketed so it is read as an identifier, and the binder still matches
                ' it to a request field named Order. Like Id and ParentId, it stays a string when
                ' passed on.
                Return Json(MenuManager.RelocateMenu(Id, [Order], ParentId))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Resources.StringTable.CachedString1007, ex, Response))
            End Try
        End Function
    End Class
End Namespace
