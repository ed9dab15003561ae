Imports System.Web.Mvc
Imports System.Web.Caching
Imports Newtonsoft.Json
Imports OBRIVIA.Utilities
Imports OBRIVIA.Exceptions
Imports OBRIVIA.UI.Edit
Imports OBRIVIA.Utilities.General
Imports RestSharp.Extensions

Namespace Controlers.UI
''' <summary>
''' Read-only session state lets concurrent requests from one session run without queuing on the
''' session lock, so these actions must not depend on writing to Session.
''' </summary>
<System.Web.Mvc.SessionStateAttribute(System.Web.SessionState.SessionStateBehavior.ReadOnly)>
Public Class EditController
    Inherits ElvavelController

#Region "Edit"

    ''' <summary>
    ''' Each action passes its bound parameters to the same-named OBRIVIA.UI.Edit method in the same
    ''' order and returns the result through Json. Clone is a non-nullable Boolean, so a request
    ''' without it fails binding before the Try block and skips the LocalizedException handler.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function GetEditTemplate(ObjectName As String, ObjectWhere As String, ModuleName As String, Defaults As KeyValuePairs(), TemplateId As String, Clone As Boolean) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Edit.GetEditTemplate(ObjectName, ObjectWhere, ModuleName, Defaults, TemplateId, Clone))
        Catch ex As Exceptions.LocalizedException
            ' Only LocalizedException is converted, through AjaxError.AjaxGenericException with a
            ' per-action string table entry and the Response. Any other exception is not handled
            ' here.
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1088(), ex, Response))
        End Try
    End Function

    ''' <summary>
    ''' Defaults binds to an array of KeyValuePairs. When the request has no matching values, the
    ''' model binder leaves it Nothing, and GetReportParamsTemplate receives Nothing.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function GetReportParamsTemplate(ObjectName As String, ObjectWhere As String, ModuleName As String, ReportName As String, Defaults As KeyValuePairs()) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Edit.GetReportParamsTemplate(ObjectName, ObjectWhere, ModuleName, ReportName, Defaults))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1089(), ex, Response))
        End Try
    End Function

    ''' <summary>
    ''' Defaults() As KeyValuePairs declares the same array type as Defaults As KeyValuePairs() in
    ''' the neighbouring actions; only the syntax differs.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function GetProcessParamsTemplate(ObjectName As String, ObjectWhere As String, ModuleName As String, ProcessName As String, Defaults() As KeyValuePairs) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Edit.GetProcessParamsTemplate(ObjectName, ObjectWhere, ModuleName, ProcessName, Defaults))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1090(), ex, Response))
        End Try
    End Function


    ''' <summary>
    ''' Page is a required Integer here and in GetComboDataView, which also takes PageSize as a
    ''' String. The two combo data endpoints differ in their paging parameters.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function GetComboData(Mode As String, ObjectName As String, PropertyName As String, CryptedSql As String, CryptedFilter As String, Value As String, Page As Integer, AdditionalWhere As String) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Edit.GetComboData(Mode, ObjectName, PropertyName, CryptedSql, CryptedFilter, Value, Page, AdditionalWhere))
        Catch ex As Exceptions.LocalizedException
            ' GetComboDataView uses the same string table entry, so that entry alone does not show
            ' which of the two data endpoints failed.
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1091(), ex, Response))
        End Try
    End Function


    ''' <summary>
    ''' The parameter list is GetComboData's plus SQLValueField, which is passed as the last
    ''' argument.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function GetComboText(Mode As String, ObjectName As String, PropertyName As String, CryptedSql As String, CryptedFilter As String, Value As String, Page As Integer, AdditionalWhere As String, SQLValueField As String) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Edit.GetComboText(Mode, ObjectName, PropertyName, CryptedSql, CryptedFilter, Value, Page, AdditionalWhere, SQLValueField))
        Catch ex As Exceptions.LocalizedException
            ' GetComboTextByView reports its failures with this same string table entry.
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1092(), ex, Response))
        End Try
    End Function

    <BlacklistCheck, Compress>
    Function GetComboTextByView(ObjectName As String, ViewName As String, ValueField As String, Value As String) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Edit.GetComboTextByView(ObjectName, ViewName, ValueField, Value))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1092(), ex, Response))
        End Try
    End Function

    ''' <summary>
    ''' CnnString, SQLFilter and AdditionalWhere arrive as plain request strings and go to
    ''' GetComboDataView unchanged; this layer does no checking on them.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function GetComboDataView(ObjectName As String, ViewName As String, DisplayField As String, Value As String, Page As Integer, PageSize As String, AdditionalWhere As String, SQLFilter As String, CnnString As String) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Edit.GetComboDataView(ObjectName, ViewName, DisplayField, Value, Page, PageSize, AdditionalWhere, SQLFilter, CnnString))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1091(), ex, Response))
        End Try
    End Function


    ''' <summary>
    ''' Properties binds to an array of PropertyResize objects from the request and goes to
    ''' ResizeProperties together with Mode.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function ResizeProperties(Mode As String, Properties As PropertyResize()) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Edit.ResizeProperties(Mode, Properties))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1093(), ex, Response))
        End Try
    End Function

    ''' <summary>
    ''' Above is a required Integer. InsertSeparator and InsertPlaceHolder take the same parameters
    ''' and differ only in the Edit method they call and their error string entry.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function InsertSeparator(Mode As String, Name As String, PropertyName As String, Above As Integer) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Edit.InsertSeparator(Mode, Name, PropertyName, Above))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1094(), ex, Response))
        End Try
    End Function

    <BlacklistCheck, Compress>
    Function InsertPlaceHolder(Mode As String, Name As String, PropertyName As String, Above As Integer) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Edit.InsertPlaceHolder(Mode, Name, PropertyName, Above))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1095(), ex, Response))
        End Try
    End Function

    ''' <summary>
    ''' GetNewProperties takes only the object name. The three Add actions after it return
    ''' JsonResult instead of ActionResult, which compiles because Json returns JsonResult on both
    ''' the success path and the error path.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function GetNewProperties(ObjectName As String) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Edit.GetNewProperties(ObjectName))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1096(), ex, Response))
        End Try
    End Function

    ''' <summary>
    ''' FieldType is a required Integer. TableName defaults to an empty string, not Nothing, when
    ''' the request omits it.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function AddNewFields(ObjectName As String, FieldName As String, FieldType As Integer, Optional TableName As String = "") As JsonResult
        Try
            Return Json(OBRIVIA.UI.Edit.AddNewFields(ObjectName, FieldName, FieldType, TableName))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1097(), ex, Response))
        End Try
    End Function

    <BlacklistCheck, Compress>
    Function AddNewDetachedProperty(ObjectName As String, PropertyName As String, PropertyLabel As String) As JsonResult
        Try
            Return Json(OBRIVIA.UI.Edit.AddNewDetachedProperty(ObjectName, PropertyName, PropertyLabel))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1098(), ex, Response))
        End Try
    End Function

    ''' <summary>
    ''' Properties binds to a string array; if the request has no such array, AddNewProperties
    ''' receives Nothing.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function AddNewProperties(ObjectName As String, Properties As String()) As JsonResult
        Try
            Return Json(OBRIVIA.UI.Edit.AddNewProperties(ObjectName, Properties))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1099(), ex, Response))
        End Try
    End Function

    ''' <summary>
    ''' IsNew and IsView are required Booleans. ProcessName and ReportName are plain strings passed
    ''' on as received, so Edit.ProcessAllDependencies decides whether either may be empty.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function ProcessAllDependencies(ObjectName As String, ProcessName As String, ReportName As String, IsNew As Boolean, IsView As Boolean, Properties As KeyValuePairs()) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Edit.ProcessAllDependencies(ObjectName, ProcessName, ReportName, IsNew, IsView, Properties))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1100(), ex, Response))
        End Try
    End Function

    ''' <summary>
    ''' Takes a list of ObjectRowDependencyHelper rows in one request instead of the single-object
    ''' parameters of ProcessAllDependencies. It still reports failures with the same string table
    ''' entry.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function ProcessAllListDependencies(ObjectRowDependency As List(Of ObjectRowDependencyHelper)) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Edit.ProcessAllListDependencies(ObjectRowDependency))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1100(), ex, Response))
        End Try
    End Function

    <BlacklistCheck, Compress>
    Function ProcessDependencies(ObjectName As String, ProcessName As String, ReportName As String, PropertyName As String, Properties As KeyValuePairs()) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Edit.ProcessDependencies(ObjectName, ProcessName, ReportName, PropertyName, Properties))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1101(), ex, Response))
        End Try
    End Function

    ''' <summary>
    ''' Same shape as ProcessDependencies, but keyed by SearchId and with a separate
    ''' PropertyObjectName, passed in that order.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function ProcessFilterDependencies(SearchId As String, ObjectName As String, PropertyObjectName As String, PropertyName As String, Properties As KeyValuePairs()) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Edit.ProcessFilterDependencies(SearchId, ObjectName, PropertyObjectName, PropertyName, Properties))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1102(), ex, Response))
        End Try
    End Function

    ''' <summary>
    ''' Returns JsonResult, like the Add actions. ValidateProperty receives the whole Properties
    ''' array together with the single PropertyName.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function ValidateProperty(ObjectName As String, ProcessName As String, ReportName As String, PropertyName As String, Properties As KeyValuePairs()) As JsonResult
        Try
            Return Json(OBRIVIA.UI.Edit.ValidateProperty(ObjectName, ProcessName, ReportName, PropertyName, Properties))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1103(), ex, Response))
        End Try
    End Function

    ''' <summary>
    ''' Dependencies binds to DependencyHelper objects. SaveFilterDependenciesConfig below uses
    ''' DependencyFilterHelper and SearchId instead, so the two saves are separate endpoints with
    ''' different types.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function SaveDependenciesConfig(ObjectName As String, ProcessName As String, ReportName As String, PropertyName As String, Dependencies As DependencyHelper()) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Edit.SaveDependenciesConfig(ObjectName, ProcessName, ReportName, PropertyName, Dependencies))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1104(), ex, Response))
        End Try
    End Function

    <BlacklistCheck, Compress>
    Function SaveFilterDependenciesConfig(SearchId As String, ObjectName As String, PropertyName As String, Dependencies As DependencyFilterHelper()) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Edit.SaveFilterDependenciesConfig(SearchId, ObjectName, PropertyName, Dependencies))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1105(), ex, Response))
        End Try
    End Function

    ''' <summary>
    ''' GetEditConfig needs only ObjectName, in the same shape as
    ''' DocumentManagerController.GetConfig.
    ''' </summary>
    <BlacklistCheck, Compress>
    Function GetEditConfig(ObjectName As String) As ActionResult
        Try
            Return Json(OBRIVIA.UI.Edit.GetEditConfig(ObjectName))
        Catch ex As Exceptions.LocalizedException
            Return Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1106(), ex, Response))
        End Try
    End Function

#End Region


End Class

End Namespace
