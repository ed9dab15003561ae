' Exposes chart endpoints that answer with JSON: each action passes its request values unchanged
' to the same-named function in OBRIVIA.UI.Chart and serializes what it returns. A
' LocalizedException becomes an AjaxError JSON payload with a message specific to the action, and
' any other exception is not caught here.
Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.Exceptions
Imports OBRIVIA.UI.Chart

Namespace Controlers.UI
    ''' <summary>
    ''' With read-only session state, requests from one session can run at the same time instead of
    ''' waiting on the exclusive session lock, but changes to session values are not saved.
    ''' </summary>
    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class ChartController
        Inherits OBRIVIA.ElvavelController


        <CompressAttribute()> <BlacklistCheck> Function GetHTML(ObjectName As String, ObjectWhere As String, AdditionalWhere As String, ModuleName As String, PageName As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.Chart.GetHTML(ObjectName, ObjectWhere, AdditionalWhere, ModuleName, PageName))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1071(), ex, Response))
            End Try
        End Function
        <CompressAttribute()> <BlacklistCheck> Function GetSettings(ChartSettingName As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.Chart.GetSettings(ChartSettingName))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1072(), ex, Response))
            End Try
        End Function

    End Class

End Namespace
