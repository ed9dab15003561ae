' Provides notice endpoints that fetch a notice, mark it as read and get the badge value. Each one
' delegates to OBRIVIA.UI.Notify and returns the result as JSON, and only a LocalizedException is
' turned into an AjaxError response with a message resource specific to the action.
Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.UI.Notify
Imports OBRIVIA.Utilities.ErrorManagment
Imports OBRIVIA.Exceptions

Namespace Controlers.UI

    ''' <summary>
    ''' Read-only session state lets these requests from one session run in parallel instead of
    ''' queuing on the exclusive session lock.
    ''' </summary>
    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class NotifyController
        Inherits ElvavelController


#Region " Controlers "

        ''' <summary>
        ''' NoticeId is bound as a plain string and passed on unchecked, so parsing and validation
        ''' are left to OBRIVIA.UI.Notify.
        ''' </summary>
        <CompressAttribute()> <BlacklistCheck> Function GetNotice(NoticeId As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.Notify.GetNotice(NoticeId))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1058(), ex, Response))
            End Try
        End Function
        <BlacklistCheck> <CompressAttribute()> Function SetNoticeIsRead(NoticeId As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.Notify.SetNoticeIsRead(NoticeId))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1059(), ex, Response))
            End Try
        End Function
        <BlacklistCheck()> <CompressAttribute()> Function GetBadgeValue() As ActionResult
            Try
                Return Json(OBRIVIA.UI.Notify.GetBadgeValue())
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1060(), ex, Response))
            End Try
        End Function

#End Region

    End Class

End Namespace
