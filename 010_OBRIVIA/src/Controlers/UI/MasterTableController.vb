' Exposes endpoints for a table named by the request. GetSettings and GetTableData take only the
' name, while Insert, Update and Delete also pass arrays of KeyValuePairs to the matching
' MasterTable methods. Every action forwards its arguments untouched and serializes the result
' with Json. Only a LocalizedException is turned into an AjaxError payload, each action using its
' own resource string. Json is called without JsonRequestBehavior.AllowGet, so MVC refuses to
' write these results for GET requests and callers must use another verb such as POST.
Imports OBRIVIA.Exceptions
Imports OBRIVIA.UI
Imports OBRIVIA.Utilities.General

Namespace Controlers.UI
    <System.Web.Mvc.SessionState(System.Web.SessionState.SessionStateBehavior.ReadOnly)>
    Public Class MasterTableController
        Inherits ElvavelController

        <BlacklistCheck, Compress>
        Function GetSettings(TableName As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(MasterTable.GetSettings(TableName))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1114(), ex, Response))
            End Try
        End Function

        <BlacklistCheck, Compress>
        Function GetTableData(TableName As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(MasterTable.GetTableData(TableName))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1115(), ex, Response))
            End Try
        End Function

        <BlacklistCheck, Compress>
        Function Insert(TableName As String, values() As KeyValuePairs) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(MasterTable.Insert(TableName, values))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1116(), ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' Update takes both the keys array that Delete takes and the values array that Insert
        ''' takes. An array missing from the request binds as Nothing and is passed on as such.
        ''' </summary>
        <BlacklistCheck, Compress>
        Function Update(TableName As String, keys() As KeyValuePairs, values() As KeyValuePairs) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(MasterTable.Update(TableName, keys, values))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1117(), ex, Response))
            End Try
        End Function

        <BlacklistCheck, Compress>
        Function Delete(TableName As String, keys() As KeyValuePairs) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(MasterTable.Delete(TableName, keys))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1118(), ex, Response))
            End Try
        End Function
    End Class
End Namespace
