' Feeds a scheduler client with a template per module, a configuration per scheduler name and the
' result data for a view, each delegated to OBRIVIA.UI.Scheduler and returned as JSON. Only a
' LocalizedException is mapped to an AjaxError response, and other exceptions propagate.
Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.Exceptions
Imports OBRIVIA.UI.Scheduler

Namespace Controlers.UI
    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class SchedulerController
        Inherits OBRIVIA.ElvavelController
        <BlacklistCheck()> <CompressAttribute()> Function GetSchedulerTemplate(ModuleName As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.Scheduler.GetSchedulerTemplate(ModuleName))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1064(), ex, Response))
            End Try
        End Function
        <BlacklistCheck()> <CompressAttribute()> Function GetSchedulerConfig(Scheduler As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.Scheduler.GetSchedulerConfig(Scheduler))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1062(), ex, Response))
            End Try
        End Function
        ''' <summary>
        ''' End is a Visual Basic keyword, hence the bracketed [End], but the parameter still binds
        ''' from a request value named End. Start, End and the separate date, time and duration
        ''' strings are passed through unparsed, so their format rules live in the module. Keys
        ''' binds into a string array from repeated or indexed request values.
        ''' </summary>
        <BlacklistCheck()> <CompressAttribute()> Function GetSchedulerResult(ObjectName As String, ViewName As String, Start As String, [End] As String, StartDate As String, EndDate As String, StartTime As String, EndTime As String, Duration As String, DescripTemplate As String, Keys As String(), Color As String, UserIdField As String, Filter As String, TextColor As String, AdditionalWhere As String, TokenDefault As String, AllDayField As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.Scheduler.GetSchedulerResult(ObjectName, ViewName, Start, [End], StartDate, EndDate, StartTime, EndTime, Duration, DescripTemplate, Keys, Color, UserIdField, Filter, TextColor, AdditionalWhere, TokenDefault, AllDayField))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1065(), ex, Response))
            End Try
        End Function

    End Class

End Namespace
