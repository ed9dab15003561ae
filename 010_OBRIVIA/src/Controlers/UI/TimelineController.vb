Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.UI
Imports OBRIVIA.Exceptions

Namespace Controlers.UI

    ''' <summary>
    ''' Read-only session state: actions here must not write Session.
    ''' </summary>
    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class TimelineController
        Inherits OBRIVIA.ElvavelController


#Region " Controlers "

        ''' <summary>
        ''' FilterValues binds from indexed request fields and is Nothing when none are posted.
        ''' </summary>
        <BlacklistCheck> <CompressAttribute()> Function GetTimeline(PageName As String, ModuleName As String, ObjectName As String, ObjectWhere As String, SearchId As String, FilterValues() As filterHelper) As ActionResult
            ' Only LocalizedException is caught here; any other exception type leaves the action
            ' without passing through this handler.
            Try
                ' All six arguments go unchanged to Timeline.GetTimeline, including a Nothing
                ' FilterValues, and its result is serialized as JSON.
                Return Json(OBRIVIA.UI.Timeline.GetTimeline(PageName, ModuleName, ObjectName, ObjectWhere, SearchId, FilterValues))
            Catch ex As LocalizedException
                ' A failure still answers with JSON, built by AjaxGenericException from a cached
                ' resource string, the exception and the current Response.
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1075(), ex, Response))
            End Try
        End Function
        ''' <summary>
        ''' This action receives no request arguments and simply returns whatever Timeline.GetItems
        ''' produces.
        ''' </summary>
        <BlacklistCheck> <CompressAttribute()> Function GetItems() As ActionResult
            Try
                Return Json(OBRIVIA.UI.Timeline.GetItems())
            Catch ex As LocalizedException
                ' This uses the same error shape as GetTimeline but a different cached resource
                ' string.
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1076(), ex, Response))
            End Try
        End Function
#End Region
    End Class

End Namespace
