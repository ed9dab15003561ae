Imports System.Web
Imports System.Web.Mvc
Imports OBRIVIA.Web

Namespace Controlers.UI
    ''' <summary>
    ''' The read-only session attribute means these actions do not take the ASP.NET session write
    ''' lock, so the editor's parallel ajax calls are not serialized against each other; session
    ''' values can be read here but changes to them are not kept.
    ''' </summary>
    <SessionState(System.Web.SessionState.SessionStateBehavior.ReadOnly)>
    Public Class GipeController
        Inherits ElvavelController


#Region " Load Main Workflow Editor "

        ''' <summary>
        ''' Row shape for GetTemplates: DataTableToTypedList maps each row of the template query
        ''' onto these properties, and the resulting list is what the client receives as JSON.
        ''' </summary>
        <Serializable>
        Public Class GipeTemplateHelper
            Public Property NodeType As Integer
            Public Property NodeIcon As String
            Public Property NodeKey As String
            Public Property NodeDescrip As String
            Public Property NodeOriginId As Integer
            Public Property NodeAreas As String
        End Class

        ''' <summary>
        ''' One entry per stored version of a workflow. GetWorkflowsVersions builds these, and
        ''' loadWorkflow returns them in GipeWorkflow.Versions.
        ''' </summary>
        <Serializable>
        Public Class GipeWorkflowVersion
            Public Property Version As Integer
            Public Property Active As Boolean
        End Class

        ''' <summary>
        ''' Used both as the posted model bound into saveWorkflow and as the JSON result of
        ''' loadWorkflow. WorkflowData holds XML text that CheckWorkflowNodes parses. Versions is
        ''' filled only on load and is not read when saving.
        ''' </summary>
        <Serializable>
        Public Class GipeWorkflow
            Public Property WorkflowId As String
            Public Property Version As Integer
            Public Property ModuleId As String
            Public Property AreaId As String
            Public Property Descrip As String
            Public Property WorkflowData As String
            Public Property Active As Boolean
            Public Property Versions As List(Of GipeWorkflowVersion)
        End Class

        ''' <summary>
        ''' Returns the template list as JSON. Errors are also returned as a JSON payload built by
        ''' AjaxError instead of being thrown, so the client always gets JSON back.
        ''' </summary>
        <BlacklistCheck>
        <Compress>
        Public Function GetTemplates() As ActionResult
            Try
                ' Each action builds its own DataManager with the same arguments. No connection or
                ' state is shared between calls.
                Dim _man As New Data.DataManager(Global.Resources.StringTable.CachedText23(), False, Nothing)
                Dim _dt As DataTable = _man.DataTable(Global.Resources.StringTable.CachedString1013())
                Return Json(Utilities.SQL.SQLUtilities.DataTableToTypedList(Of GipeTemplateHelper)(_dt))
            Catch ex As Exception
                Return Json(AjaxError.AjaxException(Global.Resources.StringTable.CachedString1014(), ex, Response))
            End Try
        End Function
        ''' <summary>
        ''' Saves through a stored procedure, then answers with loadWorkflow for the id and version
        ''' the procedure left in the parameters. The response therefore has the same shape as a
        ''' load, including refreshed node data and the version list.
        ''' </summary>
        <BlacklistCheck>
        <Compress>
        Public Function saveWorkflow(item As GipeWorkflow) As ActionResult
            Try
                Dim _man As New Data.DataManager(Global.Resources.StringTable.CachedText23(), False, Nothing)
                Dim _parameters As New Utilities.General.BaseCollection
                _parameters.Add(Global.Resources.StringTable.CachedString1015(), item.WorkflowId)
                _parameters.Add(Global.Resources.StringTable.GetString736(), item.Version)
                ' An empty or missing AreaId is stored as a database NULL rather than an empty
                ' string. ModuleId below gets the same treatment. loadWorkflow turns NULL back
                ' into an empty string, so the two round-trip.
                If item.AreaId Is Nothing OrElse item.AreaId.Length = 0 Then
                    _parameters.Add(Global.Resources.StringTable.CachedString1016(), DBNull.Value)
                Else
                    _parameters.Add(Global.Resources.StringTable.CachedString1016(), item.AreaId)
                End If
                If item.ModuleId Is Nothing OrElse item.ModuleId.Length = 0 Then
                    _parameters.Add(Global.Resources.StringTable.CachedString1017(), DBNull.Value)
                Else
                    _parameters.Add(Global.Resources.StringTable.CachedString1017(), item.ModuleId)
                End If
                _parameters.Add(Global.Resources.StringTable.CachedText112(), item.Descrip)
                _parameters.Add(Global.Resources.StringTable.CachedString1018(), item.WorkflowData)
                _parameters.Add(Global.Resources.StringTable.CachedString1019(), item.Active)
                ' ExecuteStored returns False on failure and keeps the error in LastException.
                ' That error is rethrown here so the catch block reports it as JSON.
                If _man.ExecuteStored(Global.Resources.StringTable.CachedString1020(), _parameters) Then
                    ' Id and version are read back from the collection after the call. If the
                    ' procedure assigns a new id or version, the reload uses those values instead
                    ' of the posted ones.
                    item.WorkflowId = _parameters.Item(Global.Resources.StringTable.CachedString1015()).ToString
                    item.Version = CInt(_parameters.Item(Global.Resources.StringTable.GetString736()))
                    ' loadWorkflow catches its own errors and returns them as JSON, so a failure
                    ' while reloading still yields a JSON error and does not reach the catch
                    ' below.
                    Return loadWorkflow(item.WorkflowId, item.Version)
                Else
                    Throw _man.LastException
                End If
            Catch ex As Exception
                Return Json(AjaxError.AjaxException(Global.Resources.StringTable.CachedString1021(), ex, Response))
            End Try
        End Function
        ''' <summary>
        ''' A version of -1 selects the active version, and any other value selects that exact
        ''' version number. When the id has no stored versions at all, version 1 is created from a
        ''' template record, saved as active and returned. If nothing matches, an ArgumentException
        ''' is reported as JSON.
        ''' </summary>
        <BlacklistCheck>
        <Compress>
        Public Function loadWorkflow(workflowId As String, version As Integer) As ActionResult
            Try
                Dim _workflow As Objects.EntityObject = Nothing
                ' Single quotes in the id are doubled before being placed into the filter text, so
                ' a quote cannot end the string literal early.
                Dim _workflows As New Objects.EntityCollection(Global.Resources.StringTable.CachedString1022(), String.Format(Global.Resources.StringTable.CachedString1023(), Replace(workflowId, "'", "''")), GlobalVars.ConfToken)
                ' No stored rows for this id is treated as a request to start a new workflow.
                If _workflows.Count = 0 Then
                    'Nuevo workflow
                    Dim _template As New Objects.EntityObject(Global.Resources.StringTable.CachedString1024(), String.Format(Global.Resources.StringTable.CachedString1025(), Replace(workflowId, "'", "''")), GlobalVars.ConfToken)
                    ' IsNew means no template record was loaded for the id, so there is nothing to
                    ' build the new workflow from.
                    If _template.IsNew Then Throw New ArgumentException(Global.Resources.StringTable.CachedString1026())
                    _workflow = New Objects.EntityObject(Global.Resources.StringTable.CachedString1027(), GlobalVars.ConfToken)
                    ' The new workflow's id is copied from the template's field, not from the
                    ' workflowId argument.
                    _workflow.Item(Global.Resources.StringTable.CachedString1015()) = _template.Item(Global.Resources.StringTable.GetString648())
                    _workflow.Item(Global.Resources.StringTable.GetString736()) = 1
                    _workflow.Item(Global.Resources.StringTable.CachedText112()) = _template.Item(Global.Resources.StringTable.CachedString1028())
                    ' The initial workflow XML is the new id placed between two fixed string
                    ' fragments.
                    _workflow.Item(Global.Resources.StringTable.CachedString1018()) = Global.Resources.StringTable.CachedString1029() & _workflow.Item(Global.Resources.StringTable.CachedString1015()).ToString & Global.Resources.StringTable.CachedString1030()
                    _workflow.Item(Global.Resources.StringTable.CachedString1019()) = True
                    ' The new record is persisted before it is returned, so a second call with the
                    ' same id finds it in the stored versions.
                    _workflow.Update(True, Nothing, Nothing)
                Else
                    For Each _row As Objects.EntityObject In _workflows
                        ' The first matching row wins. For example, with rows v1 inactive and v2
                        ' active, -1 picks v2. Asking for version 3 when only v1 and v2 exist
                        ' leaves _workflow as Nothing and fails at the check below. So does -1
                        ' when no row is active.
                        If version = -1 Then
                            If CBool(_row.Item(Global.Resources.StringTable.CachedString1019())) Then
                                _workflow = _row
                                Exit For
                            End If
                        ElseIf CInt(_row.Item(Global.Resources.StringTable.GetString736())) = version Then
                            _workflow = _row
                            Exit For
                        End If
                    Next
                End If
                If _workflow Is Nothing Then Throw New ArgumentException(Global.Resources.StringTable.CachedString1031())
                Dim _result As New GipeWorkflow
                _result.WorkflowId = CStr(_workflow.Item(Global.Resources.StringTable.CachedString1015()))
                _result.Version = CInt(_workflow.Item(Global.Resources.StringTable.GetString736()))
                ' ToString turns a DBNull module or area into an empty string. That empty string
                ' is exactly what saveWorkflow converts back to NULL.
                _result.ModuleId = _workflow.Item(Global.Resources.StringTable.CachedString1017()).ToString
                _result.AreaId = _workflow.Item(Global.Resources.StringTable.CachedString1016()).ToString
                _result.Descrip = _workflow.Item(Global.Resources.StringTable.CachedText112()).ToString
                ' The stored XML is not returned as-is. CheckWorkflowNodes first updates node
                ' attributes from the current relation data.
                _result.WorkflowData = CheckWorkflowNodes(_result.WorkflowId, _result.Version, _workflow.Item(Global.Resources.StringTable.CachedString1018()).ToString)
                _result.Active = CBool(_workflow.Item(Global.Resources.StringTable.CachedString1019()))
                ' The version list is looked up by the requested workflowId argument.
                _result.Versions = GetWorkflowsVersions(workflowId)
                Return Json(_result)
            Catch ex As Exception
                Return Json(AjaxError.AjaxException(Global.Resources.StringTable.CachedString1032(), ex, Response))
            End Try
        End Function
        ''' <summary>
        ''' Lists every stored version with its active flag, in the order the query returns them.
        ''' Any failure is wrapped in an InvalidOperationException with a prefixed message and the
        ''' original as inner exception; loadWorkflow's catch then reports it.
        ''' </summary>
        Private Function GetWorkflowsVersions(workflowId As String) As List(Of GipeWorkflowVersion)
            Try
                Dim _result As New List(Of GipeWorkflowVersion)
                Dim _man As New Data.DataManager(Global.Resources.StringTable.CachedText23(), False, Nothing)
                Dim _versions As DataTable = _man.DataTable(String.Format(Global.Resources.StringTable.CachedString1033(), Replace(workflowId, "'", "''")))
                For Each _version As DataRow In _versions.Rows
                    _result.Add(New GipeWorkflowVersion With {.Version = CInt(_version.Item(Global.Resources.StringTable.GetString736())), .Active = CBool(_version.Item(Global.Resources.StringTable.CachedString1019()))})
                Next
                Return _result
            Catch ex As Exception
                Throw New InvalidOperationException(Global.Resources.StringTable.CachedString1034() & ex.Message, ex)
            End Try
        End Function
        ''' <summary>
        ''' Refreshes one attribute on the nodes of the workflow XML from a stored-procedure result
        ''' for this id and version. A node changes only if a relation row matches its key attribute
        ''' and the node has the expected child element. If the row's column is NULL the attribute
        ''' is removed; otherwise it is added or overwritten with the column text.
        ''' </summary>
        Private Function CheckWorkflowNodes(workflowId As String, version As Integer, workflowData As String) As String
            Try
                Dim _man As New Data.DataManager(Global.Resources.StringTable.CachedText23(), False, Nothing)
                Dim _coll As New Utilities.General.BaseCollection
                _coll.Add(Global.Resources.StringTable.CachedString1015(), workflowId)
                _coll.Add(Global.Resources.StringTable.GetString736(), version)
                Dim _dts As DataTable = Nothing
                ' ExecuteStoredResult fills _dts through the ByRef argument. On failure the
                ' manager's LastException is rethrown before the XML is touched.
                If Not _man.ExecuteStoredResult(Global.Resources.StringTable.CachedString1035(), _coll, _dts) Then Throw _man.LastException
                ' Malformed XML makes XElement.Parse throw, and the error is wrapped by the catch
                ' below.
                Dim _xml = XElement.Parse(workflowData)
                ' Only grandchildren of the root are visited: container elements first, then node
                ' elements inside them, both in the namespace given by the same string table
                ' entry. Nodes at any other depth are left untouched.
                For Each _node As XElement In _xml.Elements(XName.Get(Global.Resources.StringTable.CachedString1036(), Global.Resources.StringTable.CachedText56())).Elements(XName.Get(Global.Resources.StringTable.CachedString1037(), Global.Resources.StringTable.CachedText56()))
                    ' The row filter is built from the node's key attribute value. A node lacking
                    ' that attribute makes the whole call fail. Only the first matching row is
                    ' used.
                    Dim _relation As DataRow = _dts.Select(String.Format(Global.Resources.StringTable.CachedString1038(), _node.Attribute(Global.Resources.StringTable.CachedString1039()).Value)).FirstOrDefault
                    If _relation IsNot Nothing Then
                        Dim _objectId As XElement = _node.Elements(XName.Get(Global.Resources.StringTable.CachedString1040(), Global.Resources.StringTable.CachedText56())).FirstOrDefault
                        If _objectId IsNot Nothing Then
                            ' A NULL column means the node should carry no value, so any existing
                            ' attribute is removed. An absent attribute is simply left absent.
                            If _relation.Item(Global.Resources.StringTable.CachedString1041()).Equals(DBNull.Value) Then
                                If _objectId.Attribute(Global.Resources.StringTable.CachedString1041()) IsNot Nothing Then
                                    _objectId.Attribute(Global.Resources.StringTable.CachedString1041()).Remove()
                                End If
                            Else
                                Dim _node_attr_objid As XAttribute = _objectId.Attribute(Global.Resources.StringTable.CachedString1041())
                                If _node_attr_objid Is Nothing Then
                                    _node_attr_objid = New XAttribute(Global.Resources.StringTable.CachedString1041(), _relation.Item(Global.Resources.StringTable.CachedString1041()).ToString())
                                    _objectId.Add(_node_attr_objid)
                                Else
                                    _node_attr_objid.Value = _relation.Item(Global.Resources.StringTable.CachedString1041()).ToString()
                                End If
                            End If
                        End If
                    End If
                Next
                ' DisableFormatting returns the XML without added indentation or line breaks.
                Return _xml.ToString(SaveOptions.DisableFormatting)
            Catch ex As Exception
                Throw New InvalidOperationException(Global.Resources.StringTable.CachedString1034() & ex.Message, ex)
            End Try
        End Function

        ''' <summary>
        ''' Returns the stored active version as a string. When the lookup yields nothing, or a
        ''' value whose text is empty (which includes DBNull), it returns a fixed fallback string
        ''' instead.
        ''' </summary>
        <BlacklistCheck>
        <Compress>
        Public Function getActiveVersion(workflowId As String) As ActionResult
            Try
                Dim _man As New Data.DataManager(Global.Resources.StringTable.CachedText23(), False, Nothing)
                Dim _version = _man.GetValue(String.Format(Global.Resources.StringTable.CachedString1042(), Replace(workflowId, "'", "''")))
                Dim _result As String = Global.Resources.StringTable.CachedText56()
                If (_version IsNot Nothing) AndAlso _version.ToString.Length > 0 Then
                    _result = CStr(_version)
                End If
                Return Json(_result)
            Catch ex As Exception
                Return Json(AjaxError.AjaxException(Global.Resources.StringTable.CachedString1043(), ex, Response))
            End Try
        End Function
#End Region

#Region " Exec Workflow "
        ''' <summary>
        ''' Runs a stored procedure for the given workflow id and version, and returns true on
        ''' success. A failure is reported through LastException like the save path.
        ''' </summary>
        <Compress>
        <BlacklistCheck>
        Public Function generateWorkflow(workflowId As String, Version As Integer) As ActionResult
            Try
                Dim _man As New Data.DataManager(Global.Resources.StringTable.CachedText23(), False, Nothing)
                Dim _params As New Utilities.General.BaseCollection
                _params.Add(Global.Resources.StringTable.CachedString1015(), workflowId)
                _params.Add(Global.Resources.StringTable.GetString736(), Version)
                If _man.ExecuteStored(Global.Resources.StringTable.CachedString1044(), _params) Then
                    Return Json(True)
                Else
                    Throw _man.LastException
                End If
            Catch ex As Exception
                Return Json(AjaxError.AjaxException(Global.Resources.StringTable.CachedString1045(), ex, Response))
            End Try
        End Function
        ''' <summary>
        ''' Passes the step's parameter key/value pairs to the executor. Like the other step
        ''' actions, its error message is formatted with the step id.
        ''' </summary>
        <BlacklistCheck>
        <Compress>
        Public Function setWorkflowStepParams(ExecId As Integer, StepId As Integer, ProcessParams() As Utilities.General.KeyValuePairs) As ActionResult
            Try
                Gipe.GipeExecutor.SetWorkflowStepParams(ExecId, StepId, ProcessParams)
                Return Json(True)
            Catch ex As Exception
                Return Json(AjaxError.AjaxException(String.Format(Global.Resources.StringTable.CachedString1046(), StepId), ex, Response))
            End Try
        End Function
        ''' <summary>
        ''' Loads an entity by name and filter for a step. It must be an existing record (not IsNew)
        ''' and the current user must be able to view it before it is handed to the executor.
        ''' </summary>
        <Compress>
        <BlacklistCheck>
        Public Function setWorkflowStepEntity(ExecId As Integer, StepId As Integer, objectName As String, objectWhere As String) As ActionResult
            Try
                Dim _obj As New Objects.EntityObject(objectName, objectWhere, Web.GlobalVars.ConfToken)
                If _obj Is Nothing OrElse _obj.IsNew Then Throw New ArgumentException(Global.Resources.StringTable.CachedString1047())
                If Not _obj.CanView Then Throw New InvalidOperationException(LNG.GetErrNoAccessToObject)
                Gipe.GipeExecutor.SetWorkflowStepEntity(ExecId, StepId, _obj)
                Return Json(True)
            Catch ex As Exception
                Return Json(AjaxError.AjaxException(String.Format(Global.Resources.StringTable.CachedString1046(), StepId), ex, Response))
            End Try
        End Function
        ''' <summary>
        ''' Hands the user's response text for a waiting step to the executor and returns true once
        ''' the call completes without error.
        ''' </summary>
        <Compress>
        <BlacklistCheck>
        Public Function setWorkflowStepResponse(execId As Integer, stepId As Integer, userResponse As String) As ActionResult
            Try
                Gipe.GipeExecutor.SetWorkflowStepResponse(execId, stepId, userResponse)
                Return Json(True)
            Catch ex As Exception
                Return Json(AjaxError.AjaxException(String.Format(Global.Resources.StringTable.CachedString1046(), stepId), ex, Response))
            End Try
        End Function
        ''' <summary>
        ''' Asks the executor to abort the given execution at the given step, and returns true once
        ''' the call completes without error.
        ''' </summary>
        <Compress>
        <BlacklistCheck>
        Public Function abortExecution(execId As Integer, stepId As Integer) As ActionResult
            Try
                Gipe.GipeExecutor.AbortExecution(execId, stepId)
                Return Json(True)
            Catch ex As Exception
                Return Json(AjaxError.AjaxException(String.Format(Global.Resources.StringTable.CachedString1046(), stepId), ex, Response))
            End Try
        End Function
        ''' <summary>
        ''' Checks that the requested version exists and is active, then starts a new execution for
        ''' the current user. StartNewExecution receives only the workflow id, so the version
        ''' argument is used only for this check. The returned value is sent to the client.
        ''' </summary>
        <Compress>
        <BlacklistCheck>
        Public Function runWorkflow(workflowId As String, version As Integer) As ActionResult
            Try
                Dim _obj As New Objects.EntityObject(Global.Resources.StringTable.CachedString1022(), String.Format(Global.Resources.StringTable.CachedString1048(), Replace(workflowId, "'", "''"), version), GlobalVars.ConfToken)
                If _obj.IsNew Then Throw New ArgumentException(Global.Resources.StringTable.CachedString1031())
                If Not CBool(_obj.Item(Global.Resources.StringTable.CachedString1019())) Then Throw New InvalidOperationException(Global.Resources.StringTable.CachedString1049())
                ' Both flags are False here. debugWorkflow passes True as the fifth argument to
                ' start a debug execution.
                Return Json(Gipe.GipeExecutor.StartNewExecution(Nothing, GlobalVars.ConfToken, workflowId, GlobalVars.ConfToken.UserSecurity.UserId, False, False))
            Catch ex As Exception
                Return Json(AjaxError.AjaxException(Global.Resources.StringTable.CachedString1032(), ex, Response))
            End Try
        End Function
        <Compress>
        <BlacklistCheck>
        Public Function debugWorkflow(workflowId As String, version As Integer, executionId As Integer, stepOver As Boolean) As ActionResult
            Try
                If executionId = 0 Then
                    Dim _obj As New Objects.EntityObject(Global.Resources.StringTable.CachedString1022(), String.Format(Global.Resources.StringTable.CachedString1048(), Replace(workflowId, "'", "''"), version), GlobalVars.ConfToken)
                    If _obj.IsNew Then Throw New ArgumentException(Global.Resources.StringTable.CachedString1031())
                    If Not CBool(_obj.Item(Global.Resources.StringTable.CachedString1019())) Then Throw New InvalidOperationException(Global.Resources.StringTable.CachedString1049())
                    executionId = Gipe.GipeExecutor.StartNewExecution(Nothing, GlobalVars.ConfToken, workflowId, GlobalVars.ConfToken.UserSecurity.UserId,
                                                               True, False)
                Else
                    Gipe.GipeExecutor.ResumeExecution(executionId, stepOver)
                End If
                Return Json(executionId)
            Catch ex As Exception
                Return Json(AjaxError.AjaxException(Global.Resources.StringTable.CachedString1032(), ex, Response))
            End Try
        End Function

        ''' <summary>
        ''' The execution id arrives as text and is converted with CInt, so a non-numeric value
        ''' fails and is reported as JSON. The result combines next and last step positions from the
        ''' executor with two query results. If GetExecution returns Nothing, the step fields stay
        ''' 0.
        ''' </summary>
        <Compress>
        <BlacklistCheck>
        Public Function getWorkflowExecutionStatus(executionId As String) As ActionResult
            Try
                Dim _man As New Data.DataManager(Global.Resources.StringTable.CachedText23(), False, Nothing)
                Dim _result As New GipeDebugHelper
                Dim _exec As Gipe.GipeExecution = Gipe.GipeExecutor.GetExecution(CInt(executionId))
                'Busco el siguiente elemento a ejecutar (y su workflow asociado si existe)
                If _exec IsNot Nothing Then
                    If _exec.NextStep IsNot Nothing Then
                        ' NextWorkflow takes the step's ExecutionId, the execution the next step
                        ' runs under. LastWorkflow below follows the same pattern.
                        _result.NextStep = _exec.NextStep.GraphId
                        _result.NextWorkflow = _exec.NextStep.ExecutionId
                    End If
                    'Busco el último elemento ejecutado y su workflow asociado si existe
                    If _exec.LastStep IsNot Nothing Then
                        _result.LastWorkflow = _exec.LastStep.ExecutionId
                        _result.LastStep = _exec.LastStep.GraphId
                    End If
                End If
                'Proceso los traces de la ejecución
                _result.Execution = Utilities.SQL.SQLUtilities.DataTableToList(_man.DataTable(String.Format(Global.Resources.StringTable.CachedString1050(), executionId)), GlobalVars.ConfToken)
                ' An execution with no trace rows is reported as an error. An empty node list, by
                ' contrast, is accepted.
                If _result.Execution.Count = 0 Then Throw New ArgumentException(Global.Resources.StringTable.CachedString1051())
                'Proceso los nodos de la ejecución
                _result.Nodes = Utilities.SQL.SQLUtilities.DataTableToList(_man.DataTable(String.Format(Global.Resources.StringTable.CachedString1052(), executionId)), GlobalVars.ConfToken)
                Return Json(_result)
            Catch ex As Exception
                Return Json(AjaxError.AjaxException(Global.Resources.StringTable.CachedString1053(), ex, Response))
            End Try
        End Function
#End Region

#Region " Properties Editor "
        ''' <summary>
        ''' One editable parameter per entity property or process parameter, as listed by
        ''' getNodeRelations.
        ''' </summary>
        <Serializable>
        Public Class GipeParameterHelper
            Public Property ParamName As String
            Public Property ParamType As String
            Public Property ParamLabel As String
        End Class
        ''' <summary>
        ''' Status payload for the debugger. The step and workflow integers default to 0 when the
        ''' executor reports no next or last step.
        ''' </summary>
        <Serializable>
        Public Class GipeDebugHelper
            Public Property Execution As List(Of Utilities.General.BaseCollection)
            Public Property Nodes As List(Of Utilities.General.BaseCollection)
            Public Property NextStep As Integer
            Public Property NextWorkflow As Integer
            Public Property LastWorkflow As Integer
            Public Property LastStep As Integer
        End Class
        ''' <summary>
        ''' Lists the parameters a node exposes. The node type is lowercased before comparing with
        ''' the string table entries. One type lists the named entity's properties, all with the
        ''' same fixed type; two other types list the named process's parameters with their
        ''' uppercased IO type. Any other type returns an empty list, and a null type fails and is
        ''' reported as JSON.
        ''' </summary>
        <BlacklistCheck>
        <Compress>
        Public Function getNodeRelations(nodeType As String, nodeName As String) As ActionResult
            Try
                Dim _result As New List(Of GipeParameterHelper)
                Select Case nodeType.ToLower()
                    Case Global.Resources.StringTable.CachedText300()
                        ' Properties come from the configuration of the entity named by nodeName,
                        ' in the order the Properties dictionary enumerates them.
                        For Each _property As Objects.Settings.ObjectProperty In GlobalVars.ConfToken.ObjectsConfiguration(nodeName).Properties.Values
                            Dim _param As New GipeParameterHelper
                            _param.ParamName = _property.Name
                            _param.ParamType = Global.Resources.StringTable.CachedString1056()
                            _param.ParamLabel = _property.Label
                            _result.Add(_param)
                        Next
                    Case Global.Resources.StringTable.CachedString1054(), Global.Resources.StringTable.CachedString1055()
                        'Debo crear un ProcessManager con el objeto qeu hay en el nodo y sacar todos los parámetros
                        Dim processManager As New Processing.ProcessManager(nodeName, GlobalVars.ConfToken)
                        For Each processParam As Objects.Settings.ProcessParam In processManager.Config.Params.Values
                            Dim _param As New GipeParameterHelper
                            _param.ParamName = processParam.Name
                            ' IO types are uppercased, so the client sees a single case whatever
                            ' the configuration holds.
                            _param.ParamType = processParam.IOTypeId.ToUpper
                            _param.ParamLabel = processParam.Label
                            _result.Add(_param)
                        Next
                End Select
                Return Json(_result)
            Catch ex As Exception
                Return Json(AjaxError.AjaxException(Global.Resources.StringTable.CachedString1057(), ex, Response))
            End Try
        End Function
#End Region
    End Class
End Namespace
