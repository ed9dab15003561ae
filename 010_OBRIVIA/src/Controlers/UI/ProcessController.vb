Imports System.Web.Mvc
Imports OBRIVIA.Objects
Imports OBRIVIA.Environment
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Processing
Imports OBRIVIA.Web.GlobalVars


Namespace Controlers.UI

    ''' <summary>
    ''' Exposes two JSON endpoints over named server-side processes, using a read-only session. One
    ''' runs a process's chain, optionally against an object or collection. The other returns a
    ''' process's configuration. Both build a ProcessManager from the process name and the shared
    ''' ConfToken. They turn any exception into a JSON error payload instead of letting it
    ''' propagate.
    ''' </summary>
    <SessionState(System.Web.SessionState.SessionStateBehavior.ReadOnly)>
    Public Class ProcessController
        Inherits ElvavelController

        ''' <summary>
        ''' Execute a Process on server side by name
        ''' </summary>
        ''' <param name="ProcessName">Name of the process</param>
        ''' <param name="ObjectName">Name of the object of current process</param>
        ''' <param name="ObjectWhere">Where of the object</param>
        ''' <param name="LastProcessName">Last process's name</param>
        <Compress>
        <BlacklistCheck>
        Public Function execProcessByName(ProcessName As String, ObjectName As String, ObjectWhere As String,
                                          ProcessParams As KeyValuePairs(), Optional LastProcessName As String = Nothing) As ActionResult
            Try
                ' The chain logic lives in the shared ExecuteProcessChain so other code in the
                ' assembly can run a chain without going through this action.
                Return Json(ExecuteProcessChain(ProcessName, ObjectName, ObjectWhere, ProcessParams, LastProcessName))
            Catch ex As Exception
                Dim translator As New Localization.Translator()
                Dim ErrorMessage As String = String.Empty
                ' The inner exception's message is preferred when it adds something. Otherwise a
                ' translated generic message is formatted with the process name.
                If ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message <> ex.Message Then
                    ErrorMessage = ex.InnerException.Message
                Else
                    ErrorMessage = String.Format(translator.Translate("AdvN_ErrCommonPTR", Localization.eTranslation_Areas.Process), ProcessName)
                End If
                Return Json(AjaxError.AjaxMessageException(ex.Message, ErrorMessage, ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' Runs the process chain of a process, optionally against an object or collection
        ''' </summary>
        Friend Shared Function ExecuteProcessChain(ProcessName As String, ObjectName As String, ObjectWhere As String,
                                                   ProcessParams As KeyValuePairs(), Optional LastProcessName As String = Nothing) As ProcessManager.ProcessHelper
            ' Null name and where are turned into empty strings, so the checks below and the
            ' entity constructors always receive a String.
            If ObjectWhere Is Nothing Then
                ObjectWhere = String.Empty
            End If
            If ObjectName Is Nothing Then
                ObjectName = String.Empty
            End If
            Dim oMng As New ProcessManager(ProcessName, ConfToken)
            Dim oEntity As IEntity = Nothing
            ' In VB, comparing a String with Nothing treats Nothing as "". An empty ObjectName
            ' therefore skips entity creation, and oEntity stays Nothing.
            If ObjectName <> Nothing Then
                ' The object's configuration decides the shape: a collection filtered by
                ' ObjectWhere, or a single EntityObject.
                If Not Util.IsBlank(ObjectName) AndAlso ConfToken.ObjectsConfiguration(ObjectName).IsCollection Then
                    oEntity = New EntityCollection(ObjectName, ObjectWhere, ConfToken)
                Else
                    oEntity = New EntityObject(ObjectName, ObjectWhere, ConfToken)
                End If
            End If
            ' The returned ProcessHelper is what execProcessByName serializes to JSON.
            Return oMng.runProcessChain(oEntity, ProcessParams, LastProcessName)
        End Function

        ''' <summary>
        ''' Get info about current process
        ''' </summary>
        <Compress>
        <BlacklistCheck>
        Public Function getProcessInfoByName(ProcessName As String) As ActionResult
            Try
                Dim oMng As New ProcessManager(ProcessName, ConfToken)
                Return Json(oMng.Config)
            Catch ex As Exception
                ' The failure is logged with the process name and the current user's name and id
                ' before the error is returned.
                Sentinel.logControllerErrors(ex, Sentinel.eErrorSeverity.Error, "UNREADABLE_STRING_1", String.Empty, String.Empty, "UNREADABLE_STRING_2", ProcessName, ConfToken.UserSecurity.UserName, ConfToken.UserSecurity.UserId, String.Empty)
                Return Json(AjaxError.AjaxException("AdvN_ErrDatCMTP", ex, Response))
            End Try
        End Function

    End Class

End Namespace
