' Backs a yearly scheduler with three actions: holidays between two bounds, the year configuration
' for an object and filter, and a combo list per module. Each one is forwarded to
' OBRIVIA.UI.SchedulerYear and returned as JSON, and only a LocalizedException is turned into an
' AjaxError response.
Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.Exceptions
Imports OBRIVIA.UI.SchedulerYear

Namespace Controlers.UI
    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class SchedulerYearController
        Inherits OBRIVIA.ElvavelController
        ''' <summary>
        ''' Here the range bounds are named Init and [End], but in GetSchedulerYearConfig they are
        ''' Start and [End], so a client must use different request keys for the two calls.
        ''' </summary>
        <CompressAttribute()> <BlacklistCheck> Function GetSchedulerHolidays(ModuleName As String, Init As String, [End] As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.SchedulerYear.GetSchedulerHolidays(ModuleName, Init, [End]))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1066(), ex, Response))
            End Try
        End Function
        ''' <summary>
        ''' The range and filter values stay strings at this point, and any parsing happens inside
        ''' the module.
        ''' </summary>
        <BlacklistCheck()> <CompressAttribute()> Function GetSchedulerYearConfig(ObjName As String, ObjectWhere As String, ModuleName As String, Start As String, [End] As String, AdditionalWhere As String, Filter As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.SchedulerYear.GetSchedulerYearConfig(ObjName, ObjectWhere, ModuleName, Start, [End], AdditionalWhere, Filter))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1067(), ex, Response))
            End Try
        End Function
        <BlacklistCheck()> <CompressAttribute()> Function GetSchedulerCombo(ModuleName As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.SchedulerYear.GetSchedulerCombo(ModuleName))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1068(), ex, Response))
            End Try
        End Function
    End Class

End Namespace
