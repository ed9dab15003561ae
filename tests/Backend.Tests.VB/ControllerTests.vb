Imports System.Net
Imports System.Web.Http.Results
Imports System.Web.Mvc
Imports Newtonsoft.Json.Linq
Imports OBRIVIA.Controlers.UI
Imports OBRIVIA.Processing
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web
Imports OBRIVIA.WebApiControllers

''' <summary>A process that a workflow of ControllerTests runs.</summary>
Public Class WorkflowTestProcesses
    ''' <summary>
    ''' Shape of a process that the catalogue can name: a named argument (Label) and the ByRef
    ''' helper. Label "x" yields "stamped x" in the workflow test, and "api" yields "stamped api"
    ''' through the Web API.
    ''' </summary>
    Public Shared Function Stamp(Label As String, ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        Ret.SuccessMessage = "stamped " & Label
        Return True
    End Function
End Class

''' <summary>A process that an object's save runs after it in ControllerTests.</summary>
Public Class SaveTestProcesses
    ''' <summary>
    ''' Runs after an update. It upper-cases Name and saves the entity again, so updating Name to
    ''' "b" leaves "B" in the table. The result of that second save decides the process's outcome.
    ''' </summary>
    Public Shared Function Upper(Entity As OBRIVIA.Objects.EntityObject, ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        Entity("Name") = CStr(Entity("Name")).ToUpper()
        Return Entity.UpdateProcess(OBRIVIA.Objects.Settings.ObjectSettings.eUpdateType.Standard, Nothing)
    End Function
End Class

''' <summary>The jobs of 010's entity, process, designer and REST controllers, called as the routes call them.</summary>
Public Class ControllerTests
    Inherits SignedInTest

    ''' <summary>
    ''' Each call after Insert finds the row through the ObjectWhere that the insert returned. The
    ''' table holds only that row, so Scalar reads it directly.
    ''' </summary>
    <Fact>
    Public Sub EntityControllerInsertsReadsUpdatesAndDeletes()
        Dim t As String = ObjectsTests.NewObject()
        SignIn()
        Dim c As New EntityController()
        Dim added = Data(Of EntityController.EntityHelper)(c.Insert(t, {Pair("Name", "first")}))
        Assert.Equal(t, added.ObjectName)
        Dim read = Data(Of EntityController.EntityHelper)(c.Read(t, added.ObjectWhere))
        Assert.Equal("first", read.Properties("Name").Value)
        Data(Of EntityController.EntityHelper)(c.Update(t, added.ObjectWhere, {Pair("Name", "second")}))
        Assert.Equal("second", Database.Scalar("SELECT Name FROM " & t))
        Data(Of EntityController.EntityHelper)(c.Delete(t, added.ObjectWhere))
        Assert.Equal(0L, CLng(Database.Scalar("SELECT COUNT(*) FROM " & t)))
    End Sub

    <Fact>
    Public Sub EntityControllerGivesNoRecordOfAnObjectTheUserMayNotView()
        Dim t As String = ObjectsTests.NewObject()
        Database.Execute("INSERT INTO " & t & " (Name) VALUES ('a')")
        ' PrincipalType 'System' with an empty PrincipalId and CanView 0 denies the object to
        ' every user, so GetView answers with a Jerror instead of rows.
        Database.Execute("INSERT INTO SecurityObjects (PrincipalType, PrincipalId, ObjectName, CanView) VALUES ('System', '', @p0, 0)", t)
        SignIn()
        Assert.IsType(Of OBRIVIA.Jerror)(DirectCast(New EntityController().GetView(t, "Name = 'a'", Nothing, Nothing, Nothing, Nothing, Nothing), JsonResult).Data)
    End Sub

    <Fact>
    Public Sub ASaveRunsTheObjectsProcessesBeforeAndAfterIt()
        Dim t As String = ObjectsTests.NewObject()
        Database.Execute("INSERT INTO " & t & " (Name) VALUES ('a')")
        ' Two catalogue entries named after the object, so that they are unique per test: Upper
        ' from this assembly, and Fail from EntityTestProcesses.
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_file, cpr_class_name, cpr_method_name) VALUES (@p0, 'Backend.Tests.VB.dll', 'SaveTestProcesses', 'Upper'), (@p1, 'Backend.Tests.VB.dll', 'EntityTestProcesses', 'Fail')", t & "Upper", t & "Fail")
        ' Upper runs after an update and Fail runs before a delete.
        Database.Execute("UPDATE ConfigObjects SET AfterUpdate = @p1, BeforeDelete = @p2 WHERE ObjectName = @p0", t, t & "Upper", t & "Fail")
        ' Object settings are cached, so the cached configuration is dropped for the new
        ' AfterUpdate/BeforeDelete values to be read.
        OBRIVIA.Caching.MyCache.RemoveItem(OBRIVIA.Globalization.Localization.ObjectsConfigCacheKey)
        SignIn()
        Dim c As New EntityController()
        Data(Of EntityController.EntityHelper)(c.Update(t, "Name = 'a'", {Pair("Name", "b")}))
        Assert.Equal("B", Database.Scalar("SELECT Name FROM " & t))
        ' The refusal of the before-delete process comes back as the Jerror message, and the row
        ' count that follows shows nothing was deleted.
        Assert.Equal("refused B", DirectCast(DirectCast(c.Delete(t, "Name = 'B'"), JsonResult).Data, OBRIVIA.Jerror).message)
        Assert.Equal(1L, CLng(Database.Scalar("SELECT COUNT(*) FROM " & t)))
    End Sub

    <Fact>
    Public Sub AnObjectWithDefaultTransactionOnUndoesASaveWhoseAfterProcessFails()
        Dim t As String = ObjectsTests.NewObject()
        Database.Execute("INSERT INTO " & t & " (Name) VALUES ('a')")
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_file, cpr_class_name, cpr_method_name) VALUES (@p0, 'Backend.Tests.VB.dll', 'EntityTestProcesses', 'Fail')", t & "Fail")
        ' Transaction on (1) must run first. Its failed after-process undoes the update and leaves
        ' "a". The off pass (0) then keeps "b" despite the same failure. In the opposite order the
        ' row would already hold "b" before the on pass.
        For Each transactionOn As Integer In {1, 0}
            Database.Execute("UPDATE ConfigObjects SET AfterUpdate = @p1, DefaultTransactionOn = @p2 WHERE ObjectName = @p0", t, t & "Fail", transactionOn)
            OBRIVIA.Caching.MyCache.RemoveItem(OBRIVIA.Globalization.Localization.ObjectsConfigCacheKey)
            SignIn()
            ' "Id = 1" is the only row, the first auto-increment value of the fresh table.
            Assert.Equal("refused b", DirectCast(DirectCast(New EntityController().Update(t, "Id = 1", {Pair("Name", "b")}), JsonResult).Data, OBRIVIA.Jerror).message)
            Assert.Equal(If(transactionOn = 1, "a", "b"), Database.Scalar("SELECT Name FROM " & t))
        Next
    End Sub

    <Fact>
    Public Sub ProcessControllerRunsAProcessByName()
        Dim t As String = ObjectsTests.NewObject()
        Database.Execute("INSERT INTO " & t & " (Name) VALUES ('a')")
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_file, cpr_class_name, cpr_method_name) VALUES (@p0, 'Backend.Tests.VB.dll', 'EntityTestProcesses', 'Rename')", t & "Rename")
        SignIn()
        ' Runs the catalogue entry t + "Rename" on the row Name = 'a' with NewName "b" and Times
        ' 3; the expected result is "bbb".
        Dim ret = Data(Of ProcessManager.ProcessHelper)(New ProcessController().execProcessByName(t & "Rename", t, "Name = 'a'", {Pair("NewName", "b"), Pair("Times", 3)}))
        Assert.True(ret.Success, If(ret.LastException Is Nothing, "", ret.LastException.ToString()))
        Assert.Equal("bbb", Database.Scalar("SELECT Name FROM " & t))
    End Sub

    ''' <summary>A request whose reply is kept as written (Mono's own HttpResponse would turn the configuration to the web's).</summary>
    Private Class ReplyContext
        Inherits Web.HttpContextBase
        ''' <summary>
        ''' Everything the result writes is collected in Text. ContentType is a plain auto-property,
        ''' so setting it has no other effect.
        ''' </summary>
        Friend Class Reply
            Inherits Web.HttpResponseBase
            Public ReadOnly Text As New System.Text.StringBuilder()
            Public Overrides Property ContentType As String
            Public Overrides Sub Write(s As String)
                Text.Append(s)
            End Sub
        End Class
        ''' <summary>
        ''' A single Reply per context, so Written reads the very instance that ExecuteResult wrote
        ''' to.
        ''' </summary>
        Public Overrides ReadOnly Property Response As Web.HttpResponseBase = New Reply()
    End Class

    ''' <summary>What an action's reply writes, as the client reads it.</summary>
    Private Shared Function Written(result As ActionResult) As JObject
        Dim context As New ReplyContext()
        ' Runs the result as MVC would, with empty route data and a ProcessController as the
        ' controller. The written text must be a single JSON object for JObject.Parse to accept
        ' it.
        result.ExecuteResult(New ControllerContext(context, New Web.Routing.RouteData(), New ProcessController()))
        Return JObject.Parse(DirectCast(context.Response, ReplyContext.Reply).Text.ToString())
    End Function

    ''' <summary>Runs test on a process of the catalogue made for it (method of cls in file, also for the Web API), then removes it.</summary>
    Private Shared Sub WithProcess(file As String, cls As String, method As String, test As Action(Of String))
        ' Method name plus 8 hex digits keeps catalogue entries of different tests apart.
        Dim name As String = method & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' hcp_api_can_view = 1 lets WA_EntityController.ExecProcess run the entry as well.
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_file, cpr_class_name, cpr_method_name, hcp_api_can_view) VALUES (@p0, @p1, @p2, @p3, 1)", name, file, cls, method)
        Try
            SignIn()
            test(name)
        Finally
            ' The entry holds no marked name, so it is deleted here, even when the test fails.
            Database.Execute("DELETE FROM ConfigProcesses WHERE codigo = @p0", name)
        End Try
    End Sub

    <Fact>
    Public Sub AProcessAnswersItsTablesOrItsFailureWithoutTheToken()
        WithProcess("OBRIVIA.Processes.dll", "OBRIVIA.Offline", "GetAppConfig",
            Sub(name)
                ' An AppName that no app has gives success with no forms. A null
                ' reply("ConfToken") means that property was not written at all.
                Dim reply As JObject = Written(New ProcessController().execProcessByName(name, Nothing, Nothing, {Pair("AppName", name)}))
                Assert.True(CBool(reply("Success")))
                Assert.Empty(reply("Data")("Forms"))
                Assert.Null(reply("ConfToken"))
                ' A name missing from the catalogue fails, and the failure text is written as
                ' LastException.Message.
                reply = Written(New ProcessController().execProcessByName(name & "x", Nothing, Nothing, Nothing))
                Assert.False(CBool(reply("Success")))
                Assert.Equal("Process " & name & "x names no class and method", CStr(reply("LastException")("Message")))
            End Sub)
    End Sub

    <Fact>
    Public Sub AProcessHandsBackWhatItReadsIntoItsByRefArguments()
        ' options, named, is not taken for the response that the request leaves out.
        WithProcess("OBRIVIA.Processes.dll", "OBRIVIA.SendinBlue", "GetLists",
            Sub(name)
                ' Data carries the process's ByRef arguments by name, so "response", filled in by
                ' the process, comes back with its status code and body.
                Dim reply As JObject = Written(New ProcessController().execProcessByName(name, Nothing, Nothing, {Pair("options", "{}")}))
                Assert.True(CBool(reply("Success")), reply.ToString())
                Assert.Equal(200, CInt(reply("Data")("response")("StatusCode")))
                Assert.NotNull(JObject.Parse(CStr(reply("Data")("response")("Content")))("lists"))
            End Sub)
    End Sub

    <Fact>
    Public Sub WebApiHandsItsJsonValuesToTheProcessAsTheirTypes()
        ' JSON text in a string for a JObject, and blank text for a number (no folder).
        WithProcess("OBRIVIA.Processes.dll", "OBRIVIA.SendinBlue", "GetLists",
            Sub(name)
                ' The Web API must answer with Ok carrying the ProcessHelper; the exception text
                ' is shown when Success is false.
                Dim ok = Assert.IsType(Of OkNegotiatedContentResult(Of ProcessManager.ProcessHelper))(New WA_EntityController().ExecProcess(name, JObject.Parse("{""options"": ""{\""limit\"": 10}"", ""folderId"": """"}")))
                Assert.True(ok.Content.Success, If(ok.Content.LastException Is Nothing, "", ok.Content.LastException.ToString()))
            End Sub)
    End Sub

    <Fact>
    Public Sub AProcessThatReturnsNoBooleanKeepsTheFailureItSet()
        WithProcess("OBRIVIA.Processes.dll", "OBRIVIA.SysProcess", "UnlockKeyFieldsLoadProcess",
            Sub(name)
                ' Called with no arguments, the process fails, and the written reply keeps Success
                ' false and the message it set.
                Dim reply As JObject = Written(New ProcessController().execProcessByName(name, Nothing, Nothing, Nothing))
                Assert.False(CBool(reply("Success")))
                Assert.NotNull(reply("LastException")("Message"))
            End Sub)
    End Sub

    <Fact>
    Public Sub WebApiAnswersTheProcessByItsProperties()
        WithProcess("Backend.Tests.VB.dll", "WorkflowTestProcesses", "Stamp",
            Sub(name)
                Dim ok = Assert.IsType(Of OkNegotiatedContentResult(Of ProcessManager.ProcessHelper))(New WA_EntityController().ExecProcess(name, JObject.Parse("{""Label"": ""api""}")))
                ' Serialises the content with the Web API formatter's own settings, so the checks
                ' see the JSON a client would receive, including the absence of ConfToken.
                Dim reply As JObject = JObject.FromObject(ok.Content, Newtonsoft.Json.JsonSerializer.Create(New Net.Http.Formatting.JsonMediaTypeFormatter().SerializerSettings))
                Assert.True(CBool(reply("Success")))
                Assert.Equal("stamped api", CStr(reply("SuccessMessage")))
                Assert.Null(reply("ConfToken"))
            End Sub)
    End Sub

    <Fact>
    Public Sub AnEmptyParameterValueIsBoundAsEmpty()
        ' Binds a KeyValuePairs array named p from form-style keys, "p[0].Key" = "Lote" and
        ' "p[0].Value" = "". The assertion requires the empty value to arrive as "" and not as
        ' Nothing.
        Dim context As New ModelBindingContext With {.ModelName = "p", .ModelMetadata = ModelMetadataProviders.Current.GetMetadataForType(Nothing, GetType(KeyValuePairs())),
            .ValueProvider = New DictionaryValueProvider(Of Object)(New Dictionary(Of String, Object) From {{"p[0].Key", "Lote"}, {"p[0].Value", ""}}, Globalization.CultureInfo.InvariantCulture)}
        Assert.Equal("", DirectCast(New DefaultModelBinder().BindModel(New ControllerContext(), context), KeyValuePairs())(0).Value)
    End Sub

    <Fact>
    Public Sub SysControllerShowsAndSavesViewsAndReloadsTheCachesForADesigner()
        Dim t As String = ObjectsTests.NewObject()
        SignIn()
        Dim c As New SysController()
        ' With no view name, the default view "All" is returned.
        Assert.Equal("All", Data(Of OBRIVIA.Objects.Settings.ObjectDataViewSettings)(c.getView(t, Nothing)).Name)
        Dim column As New SysController.FilterSaveHelper With {.ObjectName = t, .PropertyName = "Name", .Size = 6, .Order = 1, .Label = "N", .PropertySearchType = "text"}
        ' Saves view "Short" with one column and its SQL; the column's Label is then stored per
        ' object and view name.
        Assert.Equal("Short", Data(Of OBRIVIA.Objects.Settings.ObjectDataViewSettings)(c.saveView(t, "Short", "save", {column}, "SELECT Id, Name FROM " & t)).Name)
        Assert.Equal("N", Database.Scalar("SELECT Label FROM ConfigObjectViewProperties WHERE ObjectName = @p0 AND ViewName = 'Short'", t))
        Assert.True(Data(Of Boolean)(c.resetSkinCacheVars()))
    End Sub

    <Fact>
    Public Sub SysControllerTriesTheSqlOfAViewOnlyForADesigner()
        Dim t As String = ObjectsTests.NewObject()
        ' A marked plain user without designer rights, so validateView refuses him with a security
        ' message. The signed-in administrator may try the same SQL.
        Dim user As String = Database.Mark("u" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Database.Execute("INSERT INTO AspNetUsers (Id, UserName) VALUES (@p0, @p0)", user)
        SignIn(user)
        Dim refused = DirectCast(DirectCast(New SysController().validateView(t, "SELECT Id, Name FROM " & t), JsonResult).Data, OBRIVIA.Jerror)
        Assert.Equal(OBRIVIA.AjaxError.EajaxExceptionType.SecurityMsg, refused.msgtype)
        SignIn()
        Assert.True(Data(Of Boolean)(New SysController().validateView(t, "SELECT Id, Name FROM " & t)))
    End Sub

    <Fact>
    Public Sub SysControllerOffersASearchThatTheDesignerSaves()
        Dim t As String = ObjectsTests.NewObject()
        SignIn()
        Dim c As New SysController()
        Dim id As String = Guid.NewGuid().ToString()
        Dim column As New SysController.FilterSaveHelper With {.ObjectName = t, .PropertyName = "Name", .ObjectPath = t, .Order = 1, .Label = "N"}
        Try
            ' saveFilter answers with the search id it was given, and the search is then offered
            ' for the related object t + "s".
            Assert.Equal(id, Data(Of String)(c.saveFilter(id, "By name", t & "s", "search", False, {column})))
            Assert.True(Data(Of BaseCollection)(c.SearchObjects("Bet", False, t & "s")).ContainsKey(id))
        Finally
            ' The search rows and the config rows for t and t + "s" are deleted by name, and table
            ' t is dropped, even when an assertion fails.
            Database.Execute("DELETE FROM SearchCriterias WHERE SearchId = @p0; DELETE FROM ConfigObjectSearchProperties WHERE SearchId = @p0; DELETE FROM ConfigObjectSearches WHERE SearchId = @p0", id)
            Database.Execute("DELETE FROM ConfigObjects WHERE ObjectName IN (@p0, @p1); DELETE FROM ConfigObjectProperties WHERE ObjectName = @p0; DELETE FROM ConfigObjectViews WHERE ObjectName = @p0; DELETE FROM ConfigObjectRelations WHERE ParentName = @p0; DROP TABLE " & t, t, t & "s")
        End Try
    End Sub

    <Fact>
    Public Sub RestReadsAnEntityOnlyWithTheWebApiRight()
        Dim t As String = ObjectsTests.NewObject()
        Database.Execute("INSERT INTO " & t & " (Name) VALUES ('rest')")
        Dim id As String = Database.Scalar("SELECT Id FROM " & t).ToString()
        SignIn()
        ' Without WebAPICanView the REST read is refused with 401.
        Dim refused = Assert.IsType(Of NegotiatedContentResult(Of String))(New WA_EntityController().GetEntity(t, id))
        Assert.Equal(HttpStatusCode.Unauthorized, refused.StatusCode)
        ' Grants the Web API right, then drops the cached configuration and signs in again so the
        ' grant is read.
        Database.Execute("UPDATE ConfigObjects SET WebAPICanView = 1 WHERE ObjectName = @p0", t)
        OBRIVIA.Caching.MyCache.RemoveItem(OBRIVIA.Globalization.Localization.ObjectsConfigCacheKey)
        SignIn()
        Dim ok = Assert.IsType(Of OkNegotiatedContentResult(Of WA_EntityController.WebApiHelper))(New WA_EntityController().GetEntity(t, id))
        Assert.Equal("rest", ok.Content.Properties("Name").Value)
        ' A where on a column the table lacks fails with 500 instead of an empty answer.
        Dim failed = Assert.IsType(Of NegotiatedContentResult(Of String))(New WA_EntityController().GetEntity(t, "", "NoColumn = 1"))
        Assert.Equal(HttpStatusCode.InternalServerError, failed.StatusCode)
    End Sub

    <Fact>
    Public Sub AGuestWebhookRunsItsProcessOnItsRow()
        Dim t As String = ObjectsTests.NewObject()
        Database.Execute("INSERT INTO " & t & " (Name) VALUES ('hook')")
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_file, cpr_class_name, cpr_method_name) VALUES (@p0, 'Backend.Tests.VB.dll', 'EntityTestProcesses', 'Notify')", t & "Notify")
        ' The webhook id and the object name are both t. The webhook names its row by a where
        ' clause, allows guests and runs as the user 'admin'.
        Database.Execute("INSERT INTO WebHooks (WebHookId, ProcessName, ObjectName, ObjectWhere, AllowGuest, GuestUserName) VALUES (@p0, @p1, @p0, 'Name = ''hook''', 1, 'admin')", t, t & "Notify")
        SignIn()
        ' The answer is a BaseCollection whose Success and Message come from the Notify process
        ' run on that row.
        Dim result = Assert.IsType(Of JsonResult(Of Object))(New OBRIVIA.WebHooksControllers.WHController().GuestWebHook(t))
        Dim answer = DirectCast(result.Content, BaseCollection)
        Assert.True(CBool(answer("Success")), CStr(answer("Message")))
        Assert.Equal("saved hook", answer("Message"))
    End Sub

    <Fact>
    Public Sub ANewWorkflowOpensFromItsProcess()
        Dim wf As String = "wf" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' A catalogue entry with cpr_tp_id 11 and no class or method.
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_descrip, cpr_tp_id) VALUES (@p0, 'New one', 11)", wf)
        SignIn()
        Try
            ' Version -1 opens a new workflow: version 1, empty area and module, and the entry's
            ' description.
            Dim opened = Data(Of GipeController.GipeWorkflow)(New GipeController().loadWorkflow(wf, -1))
            Assert.Equal({"1", "", "", "New one"}, {opened.Version.ToString(), opened.AreaId, opened.ModuleId, opened.Descrip})
        Finally
            ' wf is not marked, so the rows it leaves are deleted here.
            Database.Execute("DELETE FROM GipeWorkflows WHERE WorkflowId = @p0", wf)
            Database.Execute("DELETE FROM ConfigProcesses WHERE codigo = @p0", wf)
        End Try
    End Sub

    <Fact>
    Public Sub AWorkflowRunsItsProcessAndWaitsForTheAnswer()
        Dim wf As String = Database.Mark("wf" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_descrip, cpr_tp_id) VALUES (@p0, 'Workflow', 11)", wf)
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_file, cpr_class_name, cpr_method_name) VALUES (@p0, 'Backend.Tests.VB.dll', 'WorkflowTestProcesses', 'Stamp')", wf & "Stamp")
        ' Graph start(1) → process(2), which runs the Stamp entry with Label 'x' → question(3) →
        ' end(4).
        Dim xml As String = "<Workflow Id='" & wf & "'><Nodes><Node Id='1' Type='start' Next='2' />" &
            "<Node Id='2' Type='process' Name='" & wf & "Stamp' Next='3'><Param Name='Label' Value='x' /></Node>" &
            "<Node Id='3' Type='question' Text='Go on?' Next='4' /><Node Id='4' Type='end' /></Nodes></Workflow>"
        Dim hidden As String = ObjectsTests.NewObject()
        Database.Execute("INSERT INTO " & hidden & " (Name) VALUES ('a')")
        Database.Execute("INSERT INTO SecurityObjects (PrincipalType, PrincipalId, ObjectName, CanView) VALUES ('System', '', @p0, 0)", hidden)
        SignIn()
        Dim c As New GipeController()
        ' Saving from version 0 returns the stored workflow, and generateWorkflow is asked for
        ' that returned version.
        Dim saved = Data(Of GipeController.GipeWorkflow)(c.saveWorkflow(New GipeController.GipeWorkflow With {.WorkflowId = wf, .Version = 0, .AreaId = "a", .ModuleId = "m", .Descrip = "Test", .WorkflowData = xml, .Active = True}))
        Assert.True(Data(Of Boolean)(c.generateWorkflow(wf, saved.Version)))
        ' The run goes through the process node and stops at the question, so it is "waiting" on
        ' graph node 3, and step 2 has stored "stamped x".
        Dim id As Integer = OBRIVIA.Gipe.GipeExecutor.StartNewExecution(Nothing, GlobalVars.ConfToken, wf, "admin", False, False)
        ' Step rows are keyed by the execution id, so their cleanup is registered with it.
        Database.AtEnd("DELETE FROM GipeExecutionSteps WHERE ExecutionId = @p0", id)
        Dim run As OBRIVIA.Gipe.GipeExecution = OBRIVIA.Gipe.GipeExecutor.GetExecution(id)
        Assert.Equal("waiting", run.Status)
        Assert.Equal(3, run.NextStep.GraphId)
        Assert.Equal("stamped x", Database.Scalar("SELECT Message FROM GipeExecutionSteps WHERE ExecutionId = @p0 AND GraphId = 2", id))
        ' Attaching a row of an object the user may not view is refused, and the run stays
        ' waiting.
        Assert.IsType(Of OBRIVIA.Jerror)(DirectCast(c.setWorkflowStepEntity(id, run.NextStep.StepId, hidden, "Name = 'a'"), JsonResult).Data)
        Assert.Equal("waiting", OBRIVIA.Gipe.GipeExecutor.GetExecution(id).Status)
        ' Answering the question lets the run reach the end node, so it is "finished".
        OBRIVIA.Gipe.GipeExecutor.SetWorkflowStepResponse(id, run.NextStep.StepId, "yes")
        Assert.Equal("finished", OBRIVIA.Gipe.GipeExecutor.GetExecution(id).Status)
    End Sub

End Class
