' Returns a module's scheduler configuration and a view configuration, both through
' OBRIVIA.UI.SchedulerView and as JSON. The view call receives scheduler configuration entries
' that the client sends back as SchedulerConfigResult objects. A LocalizedException becomes an
' AjaxError response.
Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.Exceptions
Imports OBRIVIA.UI.SchedulerView

Namespace Controlers.UI
    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class SchedulerViewController
        Inherits OBRIVIA.ElvavelController

        ''' <summary>
        ''' Shares message resource 1062 with SchedulerController.GetSchedulerConfig, so both calls
        ''' report failures with the same text.
        ''' </summary>
        <BlacklistCheck()> <CompressAttribute()> Function GetSchedulerConfig(ModuleName As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.SchedulerView.GetSchedulerConfig(ModuleName))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1062(), ex, Response))
            End Try
        End Function
        ''' <summary>
        ''' SchedulerConfig binds from the request as an array of SchedulerConfigResult objects, so
        ''' the client must post entries whose property names match that type. End is bracketed only
        ''' because it is a keyword.
        ''' </summary>
        <BlacklistCheck()> <CompressAttribute()> Public Function GetSchedulerViewConfig(ObjName As String,
                                                                                        ObjectWhere As String, ModuleName As String, Start As String, [End] As String, AdditionalWhere As String, SchedulerConfig As SchedulerConfigResult()) As ActionResult
            Try
                Return Json(OBRIVIA.UI.SchedulerView.GetSchedulerViewConfig(ObjName, ObjectWhere, ModuleName, Start, [End], AdditionalWhere, SchedulerConfig))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1063(), ex, Response))
            End Try
        End Function

    End Class

End Namespace
