' Forwards report requests to OBRIVIA.UI.Report, one for the Excel output of a named report over
' an object and filter and one for that report's configuration, and returns the results as JSON. A
' LocalizedException becomes an AjaxError response and other exceptions propagate.
Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.Exceptions
Imports OBRIVIA.UI.Report

Namespace Controlers.UI
    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class ReportController
        Inherits OBRIVIA.ElvavelController

        <CompressAttribute()> <BlacklistCheck> Function GetReportExcel(ObjectName As String, ObjectWhere As String,
                                                                       ReportName As String, Optional AdditionalWhere As String = Nothing) As ActionResult
            Try
                Return Json(OBRIVIA.UI.Report.GetReportExcel(ObjectName, ObjectWhere, ReportName, AdditionalWhere))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1061(), ex, Response))
            End Try
        End Function

        <BlacklistCheck()> <CompressAttribute()> Function GetReportConfig(ReportName As String, ObjectName As String, ObjectWhere As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.Report.GetReportConfig(ReportName, ObjectName, ObjectWhere))
            Catch ex As LocalizedException
                ' Both actions report failures with the same message resource, 1061, so the
                ' message alone does not tell a client which call failed.
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1061(), ex, Response))
            End Try
        End Function
    End Class

End Namespace
