' Forwards its bound request values unchanged to the shared methods of Page and returns each
' result as JSON, turning only a LocalizedException into an AjaxError payload. IsObserverModule
' departs from this pattern. When asked to remove an entry, it edits SysController's shared
' observersUsers list under SysController.observersLock. Otherwise it delegates to a new
' SysController that shares this request's ControllerContext. Because read-only session state lets
' one user's requests run concurrently, every access to observersUsers needs that same lock.
Imports OBRIVIA.Exceptions
Imports OBRIVIA.UI
Namespace Controlers.UI
    <System.Web.Mvc.SessionState(System.Web.SessionState.SessionStateBehavior.ReadOnly)>
    Public Class PageController
        Inherits ElvavelController

        <BlacklistCheck, Compress>
        Function GetPageByName(PageName As String, ObjectName As String, ObjectWhere As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(Page.GetPageByName(PageName, ObjectName, ObjectWhere))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1127(), ex, Response))
            End Try
        End Function

        <Compress, BlacklistCheck>
        Function GetModuleManagerModules(PageName As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(Page.GetModuleManagerModules(PageName))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1128(), ex, Response))
            End Try
        End Function

        <Compress, BlacklistCheck>
        Function GetHelpById(HelpId As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(Page.GetHelpById(HelpId))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1129(), ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' IsClone is a non-nullable Boolean and must be in the request. StrType and the object
        ''' strings may be absent and then arrive as Nothing.
        ''' </summary>
        <BlacklistCheck, Compress>
        Function GetPageByObject(StrType As String, ObjectName As String, ObjectWhere As String, IsClone As Boolean) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(Page.GetPageByObject(StrType, ObjectName, ObjectWhere, IsClone))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1130(), ex, Response))
            End Try
        End Function

        <BlacklistCheck, Compress>
        Function GetPageObjectDefaults(StrType As String, ObjectName As String, ObjectWhere As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(Page.GetPageObjectDefaults(StrType, ObjectName, ObjectWhere))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1131(), ex, Response))
            End Try
        End Function

        <BlacklistCheck, Compress>
        Function GetPageTabModules(ObjectName As String, ObjectWhere As String, ModuleName As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(Page.GetPageTabModules(ObjectName, ObjectWhere, ModuleName))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1132(), ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' Modules is bound from the request as an array of Page.ConfigModuleHelper and handed to
        ''' Page.SavePageConfig as it arrives.
        ''' </summary>
        <Compress, BlacklistCheck>
        Function SavePageConfig(PageName As String, LayoutName As String, ObjectName As String, Modules As Page.ConfigModuleHelper()) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(Page.SavePageConfig(PageName, LayoutName, ObjectName, Modules))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1133(), ex, Response))
            End Try
        End Function

        <Compress, BlacklistCheck>
        Function GetExternalAuth(AppName As String) As System.Web.Mvc.ActionResult
            Try
                Return Me.Json(Page.GetExternalAuth(AppName))
            Catch ex As LocalizedException
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1134(), ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' IsObserverModule forwards to SysController's IsObserverModule. It carries neither BlacklistCheck
        ''' nor Compress, so neither filter runs for it. RemoveElement is False when the request
        ''' omits it.
        ''' </summary>
        Function IsObserverModule(UserId As String, ModuleName As String, ObjectName As String, ObjectWhere As String, Optional RemoveElement As Boolean = False) As System.Web.Mvc.ActionResult
            Try
                ' With RemoveElement set, the method answers on its own and never reaches
                ' SysController.IsObserverModule.
                If RemoveElement Then
                    SyncLock SysController.observersLock
                        ' RemoveAll deletes every entry whose four fields all equal the request
                        ' values, so duplicates go together. With no match, the list stays as it
                        ' was and is still returned.
                        SysController.observersUsers.RemoveAll(Function(s) s.userId = UserId AndAlso s.moduleName = ModuleName AndAlso s.objectName = ObjectName AndAlso s.objectWhere = ObjectWhere)
                        ' The list is copied inside the lock, so JSON serialization after the
                        ' Return reads a snapshot rather than the shared list that other requests
                        ' may be changing. Returning from inside SyncLock still releases the lock.
                        Return Me.Json(New List(Of SysController.moduleObserver)(SysController.observersUsers))
                    End SyncLock
                End If
                ' Setting ControllerContext gives the new controller this request's context, so
                ' its Json and Response act on the current request.
                Return New SysController With {.ControllerContext = ControllerContext}.IsObserverModule(UserId, ModuleName, ObjectName, ObjectWhere)
            Catch ex As LocalizedException
                ' A LocalizedException thrown inside SysController.IsObserverModule also lands
                ' here, because that call runs within this Try.
                Return Me.Json(AjaxError.AjaxGenericException(Global.Resources.StringTable.CachedString1135(), ex, Response))
            End Try
        End Function
    End Class
End Namespace
