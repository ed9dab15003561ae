Imports System.Data.Common
Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Data
Imports OBRIVIA.Objects
Imports OBRIVIA.Processing
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

Namespace Gipe

    ''' <summary>A step of a workflow run: the run and the node (graph id) and step it stands on.</summary>
    Public Class GipeStep
        ''' <summary>
        ''' ExecutionId is the run that stands at the step. In GetExecution this can be a sub-run,
        ''' not the run that was asked for.
        ''' </summary>
        Public Property ExecutionId As Integer
        ''' <summary>
        ''' GraphId is the node's Id in the workflow's XML, which RunProcess compares as text.
        ''' StepId is the key of the row in GipeWorkflowSteps.
        ''' </summary>
        Public Property GraphId As Integer
        Public Property StepId As Integer
    End Class

    ''' <summary>A workflow run: the step it goes on at (in its deepest open sub-run) and the last one done.</summary>
    Public Class GipeExecution
        ''' <summary>
        ''' This is the id that was asked for, even when NextStep lies in a sub-run of it.
        ''' </summary>
        Public Property ExecutionId As Integer
        Public Property WorkflowId As String
        Public Property Version As Integer
        ''' <summary>
        ''' Status is the run's own stored status, as written by the code below: running, paused,
        ''' waiting, finished, failed or aborted.
        ''' </summary>
        Public Property Status As String
        ''' <summary>
        ''' NextStep stays Nothing when the run's NextStepId is DBNull.
        ''' </summary>
        Public Property NextStep As GipeStep
        ''' <summary>
        ''' LastStep stays Nothing while no step in the tree is done.
        ''' </summary>
        Public Property LastStep As GipeStep
    End Class

    ''' <summary>
    ''' Runs the generated steps of a workflow's active version (tables and procedures of database/010_api.sql):
    ''' start and end nodes, processes, sub-workflows, and the nodes that wait for the user (a row, the parameters
    ''' of a process, an answer). A debug run pauses before each step. Every change goes through Gipe_StartExecution
    ''' and Gipe_SetStep.
    ''' </summary>
    Public NotInheritable Class GipeExecutor

        ''' <summary>
        ''' Each helper below makes a new DataManager on this connection for every call, so no
        ''' connection or transaction spans several calls.
        ''' </summary>
        Private Const ConnId As String = "ApplicationServices"
        ''' <summary>
        ''' RunSteps, ResumeExecution and GetExecution stop when NextStepId is DBNull.
        ''' </summary>
        Private Const RunSql As String = "SELECT e.ExecutionId, e.RootExecutionId, e.ParentExecutionId, e.ParentStepId, e.WorkflowId, e.Version, e.UserId, e.ObjectName, e.ObjectWhere, e.Debug, e.Status, e.NextStepId FROM GipeExecutions e WHERE e.ExecutionId = @ExecutionId"
        Private Const StepSql As String = "SELECT s.StepId, s.GraphId, s.NodeType, s.Name, s.NextGraphId, s.NextNoGraphId, s.Text, s.WorkflowId, s.Version FROM GipeWorkflowSteps s WHERE s.StepId = @StepId"
        ''' <summary>
        ''' A graph id is looked up only within the same workflow id and version. This keeps a run
        ''' on the steps of the version it started with.
        ''' </summary>
        Private Const NextSql As String = "SELECT s.StepId FROM GipeWorkflowSteps s WHERE s.WorkflowId = @WorkflowId AND s.Version = @Version AND s.GraphId = @GraphId"

        ''' <summary>
        ''' Only shared members exist, so no instance is made.
        ''' </summary>
        Private Sub New()
        End Sub

#Region " Data "
        Private Shared Function Query(sql As String, ParamArray nameValues() As Object) As DataTable
            Dim dm As New DataManager(ConnId, False, Nothing)
            Dim ps As New List(Of DbParameter)
            For i As Integer = 0 To nameValues.Length - 1 Step 2
                ' A command is created only so that its CreateParameter gives the provider's
                ' parameter type. Its connection is disposed at once unless the manager keeps it
                ' open, and the parameter outlives the command.
                Using cmd As DbCommand = dm.Command(String.Empty)
                    Dim p As DbParameter = cmd.CreateParameter()
                    p.ParameterName = "@" & CStr(nameValues(i))
                    ' Nothing is sent as DBNull, so the provider passes SQL NULL.
                    p.Value = If(nameValues(i + 1), DBNull.Value)
                    ps.Add(p)
                    If cmd.Connection IsNot Nothing AndAlso Not dm.KeepOpen Then cmd.Connection.Dispose()
                End Using
            Next
            Dim dt As DataTable = dm.DataTable(sql, ps)
            ' A failure recorded in LastException is rethrown, so no caller goes on with the table
            ' of a failed query.
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            Return dt
        End Function

        Private Shared Function FirstRow(sql As String, ParamArray nameValues() As Object) As DataRow
            Dim dt As DataTable = Query(sql, nameValues)
            ' Nothing is returned when no row matches, and only the first row is used when several
            ' do.
            Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0))
        End Function

        Private Shared Function Stored(name As String, args As BaseCollection) As BaseCollection
            Dim dm As New DataManager(ConnId, False, Nothing)
            ' A False result from ExecuteStored is turned into the manager's LastException.
            If Not dm.ExecuteStored(name, args) Then Throw dm.LastException
            ' The same collection is returned, so values the call leaves in it can be read back,
            ' as Start does with ExecutionId.
            Return args
        End Function

        ''' <summary>
        ''' Nothing becomes DBNull for stored-procedure arguments, and every other value passes
        ''' through unchanged.
        ''' </summary>
        Private Shared Function Value(v As Object) As Object
            Return If(v, DBNull.Value)
        End Function

        ''' <summary>Records the step's state and the run's (Gipe_SetStep); Nothing values are kept as they are.</summary>
        Private Shared Sub SetStep(execId As Integer, stepId As Integer, status As String, execStatus As String, nextStepId As Object,
                                   Optional params As String = Nothing, Optional objectName As String = Nothing,
                                   Optional objectWhere As String = Nothing, Optional response As String = Nothing, Optional message As String = Nothing)
            ' The step's status and the run's status are separate arguments. For example, a start
            ' step of a debug run is recorded as step "done" and run "paused".
            Dim args As New BaseCollection
            args.Add("ExecutionId", execId) : args.Add("StepId", stepId) : args.Add("Status", status)
            args.Add("Params", Value(params)) : args.Add("ObjectName", Value(objectName)) : args.Add("ObjectWhere", Value(objectWhere))
            args.Add("Response", Value(response)) : args.Add("Message", Value(message))
            ' NextStepId is where the run goes on. Waiting and running steps pass their own id, so
            ' the run stays on them.
            args.Add("ExecutionStatus", execStatus) : args.Add("NextStepId", Value(nextStepId))
            Stored("Gipe_SetStep", args)
        End Sub

        ''' <summary>The step after step (its NextGraphId, or NextNoGraphId when no), DBNull when there is none.</summary>
        Private Shared Function NextStep(stepRow As DataRow, Optional no As Boolean = False) As Object
            ' NextGraphId is used unless the no branch is asked for and exists. A question node
            ' without a NextNoGraphId therefore leads the same way for both answers.
            Dim graph As Object = stepRow(If(no AndAlso Not IsDBNull(stepRow("NextNoGraphId")), "NextNoGraphId", "NextGraphId"))
            If IsDBNull(graph) Then Return DBNull.Value
            ' Example: a step of workflow W, version 2, whose next graph id is 5 gives the StepId
            ' of node 5 in W version 2. DBNull is returned if no step matches.
            Dim r As DataRow = FirstRow(NextSql, "WorkflowId", stepRow("WorkflowId"), "Version", stepRow("Version"), "GraphId", graph)
            Return If(r Is Nothing, DBNull.Value, r("StepId"))
        End Function

        Private Shared Function Start(workflowId As String, userId As String, objectName As Object, objectWhere As Object, debug As Boolean,
                                      parentExec As Object, parentStep As Object) As Integer
            Dim args As New BaseCollection
            ' A sub-run gets its parent's execution and step ids, which ContinueParent later reads
            ' to hand control back.
            args.Add("WorkflowId", workflowId) : args.Add("UserId", Value(userId))
            args.Add("ObjectName", Value(objectName)) : args.Add("ObjectWhere", Value(objectWhere)) : args.Add("Debug", debug)
            args.Add("ParentExecutionId", Value(parentExec)) : args.Add("ParentStepId", Value(parentStep))
            ' Both are passed empty, and ExecutionId is read back from the collection after the
            ' procedure runs.
            args.Add("ExecutionId", DBNull.Value) : args.Add("NextStepId", DBNull.Value)
            Return CInt(Stored("Gipe_StartExecution", args)("ExecutionId"))
        End Function

        ''' <summary>The run, checked to wait at stepId for the user.</summary>
        Private Shared Function WaitingRun(execId As Integer, stepId As Integer) As DataRow
            Dim run As DataRow = FirstRow(RunSql, "ExecutionId", execId)
            ' Four checks must all pass: the run exists, its NextStepId is set, it equals stepId,
            ' and a trace row of that step has status 'waiting'. An answer for a step the run has
            ' already left is refused.
            If run Is Nothing OrElse IsDBNull(run("NextStepId")) OrElse CInt(run("NextStepId")) <> stepId OrElse
               CLng(Query("SELECT COUNT(*) AS n FROM GipeExecutionSteps t WHERE t.ExecutionId = @e AND t.StepId = @s AND t.Status = 'waiting'", "e", execId, "s", stepId).Rows(0)(0)) = 0 Then
                Throw New InvalidOperationException("The run " & execId & " does not wait at step " & stepId)
            End If
            Return run
        End Function
#End Region

#Region " Running "
        Public Shared Function StartNewExecution(entity As IEntity, token As ConfToken, workflowId As String, userId As String,
                                                 debug As Boolean, inBackground As Boolean) As Integer
            Dim objectName As String = Nothing, objectWhere As String = Nothing
            If entity IsNot Nothing Then
                objectName = entity.Name
                ' An EntityObject is stored by its key where-string, so the run refers to that one
                ' row. Other entities keep their ObjectWhere.
                objectWhere = If(TypeOf entity Is EntityObject, DirectCast(entity, EntityObject).KeyWhereString, entity.ObjectWhere)
            End If
            Dim id As Integer = Start(workflowId, userId, objectName, objectWhere, debug, Nothing, Nothing)
            ' A debug run's steps are not run here. ResumeExecution moves it one step per call.
            If Not debug Then
                If inBackground Then
                    ' The id is returned at once while the steps go on in the worker thread with
                    ' the caller's token.
                    Dim worker As New Threading.Thread(Sub() RunSteps(id, token, Nothing, False))
                    worker.Start()
                Else
                    RunSteps(id, token, Nothing, False)
                End If
            End If
            Return id
        End Function

        ''' <summary>
        ''' Runs the run's steps while it is running (resumeRun: also the first step of a paused or waiting run); a debug
        ''' run pauses again after each step, a sub-workflow step starts its run (paused in a debug run unless stepOver).
        ''' </summary>
        Private Shared Sub RunSteps(execId As Integer, token As ConfToken, userParams As KeyValuePairs(), resumeRun As Boolean, Optional stepOver As Boolean = True)
            Do
                ' The run row is read again on each pass, so the loop sees what SetStep, an abort
                ' or a sub-run changed.
                Dim run As DataRow = FirstRow(RunSql, "ExecutionId", execId)
                If run Is Nothing OrElse IsDBNull(run("NextStepId")) Then Exit Do
                Dim status As String = CStr(run("Status"))
                ' resumeRun lets only the first pass run a run that is not "running". It is then
                ' cleared, so later passes need status "running".
                If status <> "running" AndAlso Not resumeRun Then Exit Do
                resumeRun = False
                Dim stepRow As DataRow = FirstRow(StepSql, "StepId", run("NextStepId"))
                Dim stepId As Integer = CInt(stepRow("StepId"))
                Dim debug As Boolean = CBool(run("Debug"))
                ' goOn is the run status after a completed step. In debug it is "paused", so the
                ' loop and the user's resume alternate.
                Dim goOn As String = If(debug, "paused", "running")
                Select Case CStr(stepRow("NodeType")).ToLowerInvariant()
                    Case "start"
                        SetStep(execId, stepId, "done", goOn, NextStep(stepRow))
                    Case "end"
                        SetStep(execId, stepId, "done", "finished", DBNull.Value)
                        ' The finished run hands control to its parent. For a root run,
                        ' ContinueParent returns at once.
                        ContinueParent(run, token, "done")
                        Exit Do
                    Case "object", "question"
                        ' The run stays on this step with the node's Text as message, until
                        ' SetWorkflowStepEntity or SetWorkflowStepResponse answers it.
                        SetStep(execId, stepId, "waiting", "waiting", stepId, message:=If(IsDBNull(stepRow("Text")), Nothing, CStr(stepRow("Text"))))
                        Exit Do
                    Case "process"
                        Dim name As String = CStr(stepRow("Name"))
                        ' A process whose configuration asks for parameters waits here.
                        ' SetWorkflowStepParams resumes with a non-Nothing array, even an empty
                        ' one, so the second pass runs the process.
                        If userParams Is Nothing AndAlso (New Objects.Settings.ProcessConfig(name)).GipeParams Then
                            SetStep(execId, stepId, "waiting", "waiting", stepId)
                            Exit Do
                        End If
                        ' A failed process has already marked its run failed in RunProcess. Here
                        ' the failure is passed up the tree.
                        If Not RunProcess(run, stepRow, token, userParams, goOn) Then
                            ContinueParent(run, token, "failed")
                            Exit Do
                        End If
                        ' The user's parameters belong to this one step. Clearing them makes a
                        ' later process step in the same loop ask again.
                        userParams = Nothing
                    Case "workflow"
                        ' The parent stays "running" on the workflow step until the sub-run
                        ' returns through ContinueParent.
                        SetStep(execId, stepId, "running", "running", stepId)
                        Dim subId As Integer = Start(CStr(stepRow("Name")), CStr(If(IsDBNull(run("UserId")), Nothing, run("UserId"))), run("ObjectName"), run("ObjectWhere"),
                                                     debug AndAlso Not stepOver, execId, stepId)
                        Dim subRun As DataRow = FirstRow(RunSql, "ExecutionId", subId)
                        ' A sub-run that is already "finished" right after starting returns
                        ' control at once. Otherwise its steps run here, one call deeper.
                        If CStr(subRun("Status")) = "finished" Then
                            ContinueParent(subRun, token, "done")
                        Else
                            RunSteps(subId, token, Nothing, False)
                        End If
                        ' This loop stops, because ContinueParent resumes the parent by calling
                        ' RunSteps itself. The call depth therefore grows with each nested
                        ' sub-workflow.
                        Exit Do
                    Case Else
                        ' The run fails with the node type in its message. Unlike a failed
                        ' process, no ContinueParent call follows here.
                        SetStep(execId, stepId, "failed", "failed", DBNull.Value, message:="Unknown node type " & CStr(stepRow("NodeType")))
                        Exit Do
                End Select
                ' A debug run runs exactly one step per call.
                If debug Then Exit Do
            Loop
        End Sub

        ''' <summary>Runs a process step with its node's parameters and the user's; False when it failed.</summary>
        Private Shared Function RunProcess(run As DataRow, stepRow As DataRow, token As ConfToken, userParams As KeyValuePairs(), goOn As String) As Boolean
            Dim execId As Integer = CInt(run("ExecutionId"))
            Dim stepId As Integer = CInt(stepRow("StepId"))
            Dim entity As IEntity = Nothing
            ' The entity is rebuilt from the run's ObjectName and ObjectWhere. An object
            ' configured as a collection gives an EntityCollection, any other an EntityObject.
            If Not IsDBNull(run("ObjectName")) AndAlso Not Util.IsBlank(run("ObjectName")) Then
                Dim objectName As String = CStr(run("ObjectName"))
                Dim where As String = If(IsDBNull(run("ObjectWhere")), String.Empty, CStr(run("ObjectWhere")))
                entity = If(token.ObjectsConfiguration(objectName).IsCollection, CType(New EntityCollection(objectName, where, token), IEntity), New EntityObject(objectName, where, token))
            End If
            Dim params As New List(Of KeyValuePairs)
            ' The node's parameters come from the XML of the exact workflow version that the step
            ' belongs to.
            Dim data As Object = FirstRow("SELECT w.WorkflowData FROM GipeWorkflows w WHERE w.WorkflowId = @WorkflowId AND w.Version = @Version", "WorkflowId", stepRow("WorkflowId"), "Version", stepRow("Version"))("WorkflowData")
            ' Node Id attributes are compared as strings to the step's GraphId. No match leaves
            ' only the user's parameters.
            Dim node As XElement = XElement.Parse(CStr(data)).Descendants("Node").FirstOrDefault(Function(n) CStr(n.Attribute("Id")) = CStr(stepRow("GraphId")))
            If node IsNot Nothing Then
                For Each p As XElement In node.Elements("Param")
                    Dim v As String = CStr(p.Attribute("Value"))
                    ' Values go through ParseString only when the entity is a single EntityObject.
                    ' For a collection or no entity they are kept as written.
                    If TypeOf entity Is EntityObject Then v = DirectCast(entity, EntityObject).ParseString(v, False)
                    params.Add(New KeyValuePairs With {.Key = CStr(p.Attribute("Name")), .Value = v})
                Next
            End If
            For Each kv As KeyValuePairs In If(userParams, New KeyValuePairs() {})
                ' A user value replaces the node's value with the same key, ignoring case. For
                ' example, node Amount=1 and user amount=5 leave one amount=5, added at the end of
                ' the list.
                params.RemoveAll(Function(p) String.Equals(p.Key, kv.Key, StringComparison.OrdinalIgnoreCase))
                params.Add(kv)
            Next
            ' The merged parameters are recorded as JSON before the process runs.
            SetStep(execId, stepId, "running", "running", stepId, params:=Newtonsoft.Json.JsonConvert.SerializeObject(params))
            Dim ret As ProcessManager.ProcessHelper = New ProcessManager(CStr(stepRow("Name")), token).run(entity, params.ToArray(), True)
            If ret.Success Then
                SetStep(execId, stepId, "done", goOn, NextStep(stepRow), message:=ret.SuccessMessage)
            Else
                ' A failure without an exception is recorded with the message "failed".
                SetStep(execId, stepId, "failed", "failed", DBNull.Value, message:=If(ret.LastException Is Nothing, "failed", ret.LastException.Message))
            End If
            Return ret.Success
        End Function

        ''' <summary>A sub-run that ended (done) goes on in its parent; one that failed or was aborted ends its parent so.</summary>
        Private Shared Sub ContinueParent(run As DataRow, token As ConfToken, outcome As String)
            ' A root run has no parent to go on in.
            If IsDBNull(run("ParentExecutionId")) Then Return
            Dim parentId As Integer = CInt(run("ParentExecutionId"))
            Dim parent As DataRow = FirstRow(RunSql, "ExecutionId", parentId)
            Dim stepRow As DataRow = FirstRow(StepSql, "StepId", run("ParentStepId"))
            If outcome = "done" Then
                ' The parent's workflow step becomes done, and the parent moves to the next step
                ' (paused in debug) before its steps run.
                SetStep(parentId, CInt(stepRow("StepId")), "done", If(CBool(parent("Debug")), "paused", "running"), NextStep(stepRow))
                RunSteps(parentId, token, Nothing, False)
            Else
                ' A failed or aborted outcome is written to the parent's step and run, then passed
                ' up again until the root is reached.
                SetStep(parentId, CInt(stepRow("StepId")), outcome, outcome, DBNull.Value)
                ContinueParent(parent, token, outcome)
            End If
        End Sub
#End Region

#Region " The user's calls "
        ''' <summary>Resumes a paused (debug) run, its deepest paused sub-run first, for one step.</summary>
        Public Shared Sub ResumeExecution(executionId As Integer, stepOver As Boolean)
            ' Each pass moves to the newest paused child. For example, root 10 with paused child
            ' 12, which has paused child 15, resumes 15.
            Dim id As Integer = executionId
            Do
                Dim child As DataRow = FirstRow("SELECT e.ExecutionId FROM GipeExecutions e WHERE e.ParentExecutionId = @p AND e.Status = 'paused' ORDER BY e.ExecutionId DESC LIMIT 1", "p", id)
                If child Is Nothing Then Exit Do
                id = CInt(child("ExecutionId"))
            Loop
            Dim run As DataRow = FirstRow(RunSql, "ExecutionId", id)
            ' The check is made after the walk, on the run that will actually move.
            If run Is Nothing OrElse CStr(run("Status")) <> "paused" Then Throw New InvalidOperationException("The run " & executionId & " is not paused")
            ' The token comes from GlobalVars, as in all the user's calls here.
            RunSteps(id, GlobalVars.ConfToken, Nothing, True, stepOver)
        End Sub

        Public Shared Sub SetWorkflowStepParams(execId As Integer, stepId As Integer, params As KeyValuePairs())
            ' WaitingRun is called only for its checks, which throw if the run does not wait at
            ' this step.
            WaitingRun(execId, stepId)
            SetStep(execId, stepId, "running", "running", stepId, params:=Newtonsoft.Json.JsonConvert.SerializeObject(params))
            ' An empty array, rather than Nothing, keeps the GipeParams check from making the step
            ' wait again.
            RunSteps(execId, GlobalVars.ConfToken, If(params, New KeyValuePairs() {}), True)
        End Sub

        Public Shared Sub SetWorkflowStepEntity(execId As Integer, stepId As Integer, entity As EntityObject)
            Dim run As DataRow = WaitingRun(execId, stepId)
            ' The chosen row becomes the run's object for later steps, and the run moves past this
            ' step.
            SetStep(execId, stepId, "done", If(CBool(run("Debug")), "paused", "running"), NextStep(FirstRow(StepSql, "StepId", stepId)),
                    objectName:=entity.Name, objectWhere:=entity.KeyWhereString)
            ' resumeRun is False, so a debug run now "paused" stops at once and waits for
            ' ResumeExecution.
            RunSteps(execId, GlobalVars.ConfToken, Nothing, False)
        End Sub

        Public Shared Sub SetWorkflowStepResponse(execId As Integer, stepId As Integer, response As String)
            Dim run As DataRow = WaitingRun(execId, stepId)
            ' After trimming, "no", "false" or "0" in any case selects the no branch. Any other
            ' answer, Nothing included, takes the main branch.
            Dim no As Boolean = {"no", "false", "0"}.Contains(If(response, String.Empty).Trim().ToLowerInvariant())
            SetStep(execId, stepId, "done", If(CBool(run("Debug")), "paused", "running"), NextStep(FirstRow(StepSql, "StepId", stepId), no), response:=response)
            RunSteps(execId, GlobalVars.ConfToken, Nothing, False)
        End Sub

        ''' <summary>Aborts the run at stepId and every open run of its tree.</summary>
        Public Shared Sub AbortExecution(execId As Integer, stepId As Integer)
            ' The named step is aborted first.
            SetStep(execId, stepId, "aborted", "aborted", DBNull.Value)
            ' The join on RootExecutionId finds every run of the same tree: parents, siblings and
            ' children. Each one still open with a next step is aborted at the step it stands on.
            For Each r As DataRow In Query("SELECT o.ExecutionId, o.NextStepId FROM GipeExecutions o JOIN GipeExecutions e ON e.RootExecutionId = o.RootExecutionId WHERE e.ExecutionId = @e AND o.Status IN ('running', 'waiting', 'paused') AND o.NextStepId IS NOT NULL", "e", execId).Rows
                SetStep(CInt(r("ExecutionId")), CInt(r("NextStepId")), "aborted", "aborted", DBNull.Value)
            Next
        End Sub

        ''' <summary>The run with the step it goes on at (in its deepest open sub-run) and the last step done in its tree.</summary>
        Public Shared Function GetExecution(executionId As Integer) As GipeExecution
            Dim run As DataRow = FirstRow(RunSql, "ExecutionId", executionId)
            If run Is Nothing Then Return Nothing
            Dim result As New GipeExecution With {.ExecutionId = executionId, .WorkflowId = CStr(run("WorkflowId")), .Version = CInt(run("Version")), .Status = CStr(run("Status"))}
            Dim current As DataRow = run
            ' From each run, the newest open child started at the step that run stands on is
            ' followed. The walk stops at a run with no such child, and that run's step is the
            ' NextStep.
            Do While Not IsDBNull(current("NextStepId"))
                Dim child As DataRow = FirstRow("SELECT e.ExecutionId FROM GipeExecutions e WHERE e.ParentExecutionId = @p AND e.ParentStepId = @s AND e.Status IN ('running', 'waiting', 'paused') ORDER BY e.ExecutionId DESC LIMIT 1",
                                                "p", current("ExecutionId"), "s", current("NextStepId"))
                If child Is Nothing Then
                    Dim stepRow As DataRow = FirstRow(StepSql, "StepId", current("NextStepId"))
                    result.NextStep = New GipeStep With {.ExecutionId = CInt(current("ExecutionId")), .StepId = CInt(stepRow("StepId")), .GraphId = CInt(stepRow("GraphId"))}
                    Exit Do
                End If
                current = FirstRow(RunSql, "ExecutionId", child("ExecutionId"))
            Loop
            ' Done steps are taken from runs whose RootExecutionId is the id asked for. The one
            ' with the highest TraceId is the LastStep.
            Dim last As DataRow = FirstRow("SELECT t.ExecutionId, t.StepId, t.GraphId FROM GipeExecutionSteps t JOIN GipeExecutions e ON e.ExecutionId = t.ExecutionId WHERE e.RootExecutionId = @r AND t.Status = 'done' ORDER BY t.TraceId DESC LIMIT 1", "r", executionId)
            If last IsNot Nothing Then result.LastStep = New GipeStep With {.ExecutionId = CInt(last("ExecutionId")), .StepId = CInt(last("StepId")), .GraphId = CInt(last("GraphId"))}
            Return result
        End Function
#End Region

    End Class

End Namespace
