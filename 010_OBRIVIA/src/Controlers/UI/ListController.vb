' Exposes six JSON endpoints, each handing its bound request values unchanged to the matching
' shared method of List and serializing what comes back. The controller holds no state, and every
' action has the same shape: call, return Json. On a LocalizedException, an action instead returns
' the payload that AjaxError.AjaxGenericException builds from that action's own resource string,
' the exception and the current Response. Other exceptions are not caught here. Read-only session
' state means requests from one session do not queue on the session lock.
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.UI
Imports OBRIVIA.Utilities.General

Namespace Controlers.UI
    <System.Web.Mvc.SessionState(System.Web.SessionState.SessionStateBehavior.ReadOnly)>
    Public Class ListController
        Inherits ElvavelController

        ''' <summary>
        ''' Page is a non-nullable Integer, so a request without it fails model binding before this
        ''' body runs. PageSize, PresetId, GroupsInfo and Defaults may be omitted; they then arrive
        ''' as Nothing and reach List.GetList unchanged.
        ''' </summary>
        <BlacklistCheck, Compress>
        Function GetList(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String,
        Page As Integer, OrderInfo As List(Of PropertyOrder), AdditionalWhere As String, Mode As String, SearchId As Object, FilterValues As filterHelper(), TemplateId As String, ViewId As String, Optional PageSize As Integer? = Nothing, Optional PresetId As String = Nothing, Optional GroupsInfo As Dictionary(Of String, TemplateGroup) = Nothing, Optional Defaults As KeyValuePairs() = Nothing) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(List.GetList(ObjectName, ObjectWhere, ModuleName, PageName, Page, OrderInfo, AdditionalWhere, Mode, SearchId, FilterValues, TemplateId, ViewId, PageSize, PresetId, GroupsInfo, Defaults))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1108(), ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' Takes exactly the first ten parameters of GetList, leaving out TemplateId, ViewId,
        ''' PageSize, PresetId, GroupsInfo and Defaults, and forwards them to List.GetSearch.
        ''' </summary>
        <BlacklistCheck, Compress>
        Function GetSearch(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String, Page As Integer, OrderInfo As List(Of PropertyOrder), AdditionalWhere As String, Mode As String, SearchId As Object, FilterValues As filterHelper()) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(List.GetSearch(ObjectName, ObjectWhere, ModuleName, PageName, Page, OrderInfo, AdditionalWhere, Mode, SearchId, FilterValues))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1109(), ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' Unlike GetList, PageSize here is a plain Integer with no default, as are Page and
        ''' RemoveKeys, so all three must be in the request. CryptedSql is passed through without
        ''' being read here.
        ''' </summary>
        <BlacklistCheck, Compress>
        Function GetPageList(ObjectName As String, CryptedSql As String, Page As Integer, PageSize As Integer, RemoveKeys As Boolean, Filters() As KeyValuePairs, ModuleName As String, PageName As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(List.GetPageList(ObjectName, CryptedSql, Page, PageSize, RemoveKeys, Filters, ModuleName, PageName))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1110(), ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' Takes the same ObjectName, CryptedSql, Filters and name arguments as GetPageList,
        ''' without its paging values.
        ''' </summary>
        <BlacklistCheck, Compress>
        Function GetCount(ObjectName As String, CryptedSql As String, Filters() As KeyValuePairs, ModuleName As String, PageName As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(List.GetCount(ObjectName, CryptedSql, Filters, ModuleName, PageName))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1111(), ex, Response))
            End Try
        End Function

        <BlacklistCheck, Compress>
        Function GetBagPage(ObjectName As String, ObjectWhere As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(List.GetBagPage(ObjectName, ObjectWhere))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1112(), ex, Response))
            End Try
        End Function

        <BlacklistCheck, Compress>
        Function LoadFilters(CollectionName As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(List.LoadFilters(CollectionName))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1113(), ex, Response))
            End Try
        End Function
    End Class
End Namespace
