' Returns network data for an object as JSON by passing all eight request values straight to
' OBRIVIA.UI.Network.GetData. A LocalizedException becomes an AjaxError response and anything else
' propagates.
Imports System.Web.Mvc
Imports System.Web.SessionState
Imports OBRIVIA.Exceptions

Namespace Controlers.UI
    <SessionState(SessionStateBehavior.ReadOnly)>
    Public Class NetworkController
        Inherits OBRIVIA.ElvavelController


        ''' <summary>
        ''' Details, ParentId and MaxId are value types, so a request lacking any of them is
        ''' rejected by model binding before the Try block runs.
        ''' </summary>
        <CompressAttribute()> <BlacklistCheck> Function GetData(ObjectName As String, ObjectWhere As String, ModuleName As String,
                                                                Details As Boolean, ParentId As Integer, MaxId As Integer,
                                                                ParentObjectName As String, ParentObjectWhere As String) As ActionResult
            Try
                Return Json(OBRIVIA.UI.Network.GetData(ObjectName, ObjectWhere, ModuleName, Details, ParentId, MaxId, ParentObjectName, ParentObjectWhere))
            Catch ex As LocalizedException
                Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1000(), ex, Response))
            End Try
        End Function

    End Class
End Namespace
