' Handles uploads sent as Base64 text and returns the upload configuration for a page, forwarding
' both to OBRIVIA.UI.Upload and returning the results as JSON. A LocalizedException becomes an
' AjaxError response.
Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.Exceptions
Imports OBRIVIA.UI.Upload
Imports OBRIVIA.Utilities.General

Namespace Controlers.UI
    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class UploadController
        Inherits OBRIVIA.ElvavelController

        ''' <summary>
        ''' The whole file arrives as one Base64 request value, so the upload size is bounded by the
        ''' host's request size limits. Path, Mode and FormValues are passed on unchanged.
        ''' </summary>
        <CompressAttribute()> <BlacklistCheck> Function Upload(Base64 As String, Name As String, Path As String,
                                                               Mode As String, ObjectName As String, PropertyName As String,
                                                               FormValues() As KeyValuePairs) As ActionResult
            Try
                Return Json(OBRIVIA.UI.Upload.Upload(Base64, Name, Path, Mode, ObjectName, PropertyName, FormValues))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1077(), ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' Takes the same object, filter, module and page values as ChartController.GetHTML and
        ''' passes them through without change.
        ''' </summary>
        <BlacklistCheck> <CompressAttribute()> Function GetConfig(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.Upload.GetConfig(ObjectName, ObjectWhere, ModuleName, PageName))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1078(), ex, Response))
            End Try
        End Function

    End Class

End Namespace
