Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Processing
Imports OBRIVIA.Utilities.General

''' <summary>The data definition process of the app that OfflineTests synchronizes: it keeps the rows it is given.</summary>
Public Class OfflineTestProcesses

    ''' <summary>
    ''' Shared so the test can read what Apply last received after the process has run; each call
    ''' overwrites it.
    ''' </summary>
    Public Shared Given As String()

    ''' <summary>
    ''' Registered by class and method name in ConfigProcesses; it stores the three texts it gets,
    ''' in order, and reports success without touching the entity.
    ''' </summary>
    Public Shared Function Apply(Entity As OBRIVIA.Objects.EntityObject, JsonValue As String, UpdateValue As String, DeleteValue As String, ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        Given = {JsonValue, UpdateValue, DeleteValue}
        Return True
    End Function

End Class

Public Class OfflineTests
    Inherits ProgramTest

    ''' <summary>A process of the given name running the method of Offline.</summary>
    Private Shared Function OfflineProcess(method As String) As String
        ' A process code unique to this run points at OBRIVIA.Offline in OBRIVIA.Processes.dll and
        ' calls the given method.
        Dim name As String = Database.Mark("off" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_file, cpr_class_name, cpr_method_name) VALUES (@p0, 'OBRIVIA.Processes.dll', 'OBRIVIA.Offline', @p1)", name, method)
        Return name
    End Function

    <Fact>
    Public Sub PushMessagesGoToEachDeviceAndAreMarkedSent()
        Dim tag As String = Database.Mark(Guid.NewGuid().ToString("N").Substring(0, 8))
        ' Two devices: an android one with a token and an ios one whose token is an empty string.
        Database.Execute("INSERT INTO AD_PushDevices VALUES (@p0, @p1, @p2, 'android'), (@p3, @p4, '', 'ios')", "d" & tag, "u" & tag, "tok" & tag, "x" & tag, "v" & tag)
        ' The message for the tokenless user gets PushData's DEFAULT; the other carries a title
        ' made unique by the tag.
        Database.Execute("INSERT INTO AD_PushPending (EntityGUID, UserName, Title, PushData) VALUES (@p0, @p1, @p2, 'fx()'), (@p0, @p3, 'none', DEFAULT)", tag, "u" & tag, "Hello " & tag, "v" & tag)
        Dim ret As ProcessManager.ProcessHelper = New ProcessManager(OfflineProcess("SendAllPushMessages"), OBRIVIA.Web.GlobalVars.CreateConfToken("admin")).run(Nothing, Nothing, True)
        Assert.True(ret.Success, If(ret.LastException Is Nothing, "", ret.LastException.ToString()))
        ' Sent messages are read back as JSON files from /tmp/push-sink; Single fails unless
        ' exactly one of them holds this run's device token.
        Dim sent As String = IO.Directory.GetFiles("/tmp/push-sink", "*.json").Select(Function(f) IO.File.ReadAllText(f)).Single(Function(t) t.Contains("tok" & tag))
        Assert.Contains("""sTitle"": ""Hello " & tag & """", sent)
        ' The body's sPushToken is backend-push, not the device token.
        Assert.Contains("""sPushToken"": ""backend-push""", sent)
        ' No message of this run is left without a SendDate; the one that failed is marked as sent
        ' too, and its error is recorded.
        Assert.Equal(0L, CLng(Database.Scalar("SELECT COUNT(*) FROM AD_PushPending WHERE EntityGUID = @p0 AND SendDate IS NULL", tag)))
        Assert.True(IsDBNull(Database.Scalar("SELECT SendError FROM AD_PushPending WHERE UserName = @p0", "u" & tag)))
        Assert.Equal("A device token is missing", Database.Scalar("SELECT SendError FROM AD_PushPending WHERE UserName = @p0", "v" & tag))
    End Sub

    ''' <summary>
    ''' On Mono, SignalR's hub discovery leaves types of some assemblies unloadable; the push is sent in a domain where
    ''' such assemblies were loaded and walked before OBRIVIA.Processes, as on the running host.
    ''' </summary>
    <Fact>
    Public Sub APushIsSentAfterAnAssemblyWithUnloadableTypesWasWalked()
        ' The new domain reuses the current setup information; because the callback runs inside
        ' it, the result comes back through SetData and GetData.
        Dim domain As AppDomain = AppDomain.CreateDomain("push", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            domain.DoCallBack(AddressOf WalkUnloadableAssembliesThenSendPush)
            ' An empty string means SendPush saw no exception.
            Assert.Equal("", domain.GetData("PushError"))
        Finally
            ' The domain is unloaded even when the assert fails.
            AppDomain.Unload(domain)
        End Try
    End Sub

    Private Shared Sub WalkUnloadableAssembliesThenSendPush()
        ' Each type of both assemblies is touched through IsAssignableFrom; TypeLoadException is
        ' ignored because only the walk itself matters here.
        For Each name As String In {"Oracle.ManagedDataAccess", "Microsoft.Owin.Host.SystemWeb"}
            For Each t As Type In Reflection.Assembly.Load(name).GetTypes()
                Try
                    GetType(IDisposable).IsAssignableFrom(t)
                Catch ex As TypeLoadException
                End Try
            Next
        Next
        SendPush()
    End Sub

    ''' <summary>
    ''' NoInlining keeps SendPush a method of its own, so the JIT resolves OBRIVIA.Offline only when
    ''' SendPush is called, after the walk.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Shared Sub SendPush()
        Dim ret As New ProcessManager.ProcessHelper()
        OBRIVIA.Offline.SendPushMessage("tokdomain", "android", "1", "Hello domain", "", "", False, ret)
        ' The exception text, or an empty string, is left in the domain for the outer test to
        ' read.
        AppDomain.CurrentDomain.SetData("PushError", If(ret.LastException Is Nothing, "", ret.LastException.ToString()))
    End Sub

    <Fact>
    Public Sub AnAppGetsItsConfiguration()
        Dim app As String = Database.Mark("app" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Dim logo As String = IO.Path.GetTempFileName()
        ' The logo is a temporary file of three bytes whose path is stored as the app's
        ' FallBackLogo.
        IO.File.WriteAllBytes(logo, {1, 2, 3})
        Database.Execute("INSERT INTO sysOfflineApps (AppName, FallBackLogo) VALUES (@p0, @p1)", app, logo)
        ' Forms are inserted out of order, f2 with FormOrder 2 before f1 with 1; only f1 has
        ' IsGlobalCall set.
        Database.Execute("INSERT INTO sysOfflineForms (AppName, Form, Title, FormOrder, ResourceName, IsGlobalCall) VALUES (@p0, 'f2', 'Second', 2, 'r2', 0), (@p0, 'f1', 'First', 1, 'r1', 1)", app)
        Database.Execute("INSERT INTO sysOfflineImagesConfig (AppName, ObjectName) VALUES (@p0, 'Customers')", app)
        Dim ret As ProcessManager.ProcessHelper = New ProcessManager(OfflineProcess("GetAppConfig"), OBRIVIA.Web.GlobalVars.CreateConfToken("admin")).run(Nothing, {New KeyValuePairs("AppName", app)}, True)
        Assert.True(ret.Success, If(ret.LastException Is Nothing, "", ret.LastException.ToString()))
        Assert.Equal({"f1", "f2"}, CType(ret.Data("FormOrder"), List(Of BaseCollection)).Select(Function(f) CStr(f("Form"))).ToArray())
        Assert.Equal("r1", CType(ret.Data("GlobalCall"), List(Of BaseCollection)).Single()("ResourceName"))
        ' MobileImageConfig comes back as a DataTable, unlike the row lists read above.
        Assert.Equal("Customers", CType(ret.Data("MobileImageConfig"), DataTable).Rows.Cast(Of DataRow)().Single()("ObjectName"))
        ' The row holding FallBackLogo is searched for among all the row lists; it carries the
        ' file's bytes as base64 text, not the path.
        Assert.Equal("AQID", ret.Data.Values.OfType(Of List(Of BaseCollection)).SelectMany(Function(rows) rows).Single(Function(row) row.ContainsKey("FallBackLogo"))("FallBackLogo"))
        IO.File.Delete(logo)
    End Sub

    <Fact>
    Public Sub ASynchronizationAppliesItsRowsDocumentsAndImages()
        Dim tag As String = Database.Mark(Guid.NewGuid().ToString("N").Substring(0, 8))
        ' Apply of OfflineTestProcesses is registered and named as the app's FullName, so
        ' synchronizing calls into it.
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_file, cpr_class_name, cpr_method_name) VALUES (@p0, 'Backend.Tests.VB.dll', 'OfflineTestProcesses', 'Apply')", "apply" & tag)
        Database.Execute("INSERT INTO sysOfflineApps (AppName, FullName) VALUES (@p0, @p1)", "app" & tag, "apply" & tag)
        Dim file As String = IO.Path.GetTempFileName()
        Database.Execute("INSERT INTO ObjectDocuments (DocGuid, ObjectName, ObjectId, Name, FilePath) VALUES (@p0, 'Customers', '1', 'a.txt', @p1)", tag, file)
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        Dim send As New ProcessManager.ProcessHelper With {.ConfToken = token}
        ' The format fills the three state flags; the first call below uses 1/0 for one row and
        ' true/false for the other, so both spellings are sent.
        Dim flags As String = """_isInserted"":""{0}"",""_isUpdated"":""{1}"",""_isDeleted"":""{2}"""
        ' Customers rows Id 1 and Id 2 are both flagged as inserted and filed under the tag as
        ' SyncId.
        Assert.True(OBRIVIA.Offline.sysOfflineSendTable(Nothing, "app" & tag, "[{""Id"":1," & String.Format(flags, 1, 0, 0) & "},{""Id"":2," & String.Format(flags, "true", "false", "false") & "}]", tag, "Customers", "admin", 1, Nothing, send))
        Assert.True(OBRIVIA.Offline.sysOfflineSendTable(Nothing, "app" & tag, "[{""Id"":9," & String.Format(flags, 1, 0, 0) & "}]", tag, "Orders", "admin", 1, Nothing, send))
        ' The ObjectDocuments row inserted above is flagged as deleted; after the sync both that
        ' row and its file must be gone.
        Assert.True(OBRIVIA.Offline.sysOfflineSendTable(Nothing, "app" & tag, "[{""DocGuid"":""" & tag & """,""ObjectName"":""Customers"",""ObjectId"":""1""," & String.Format(flags, 0, 0, 1) & "}]", tag, "ObjectDocuments", "admin", 1, Nothing, send))
        ' An image flagged as inserted and updated, with its content as a base64 data URI; the
        ' sync must store it as a file marked as the main image.
        Assert.True(OBRIVIA.Offline.sysOfflineSendTable(Nothing, "app" & tag, "[{""ObjectName"":""Customers"",""ObjectId"":""" & tag & """,""Name"":""p.png"",""B64"":""data:image/png;base64,AAEC""," & String.Format(flags, 1, 1, 0) & "}]", tag, "ObjectImages", "admin", 1, Nothing, send))
        ' SyncData runs on the sysOfflineSync entity whose SyncId is the tag.
        Dim ret As ProcessManager.ProcessHelper = New ProcessManager(OfflineProcess("SyncData"), token).run(New OBRIVIA.Objects.EntityObject("sysOfflineSync", "SyncId = '" & tag & "'", token), Nothing, True)
        Assert.True(ret.Success, If(ret.LastException Is Nothing, "", ret.LastException.ToString()))
        Assert.Null(ret.WarningMessage)
        ' Given(0) is one JSON object with a property per table: Customers comes first and Orders
        ' follows.
        Assert.StartsWith("{""Customers"":[{""Id"": 1,", OfflineTestProcesses.Given(0))
        Assert.Contains("],""Orders"":[{""Id"": 9,", OfflineTestProcesses.Given(0))
        ' The image row is expected among the updates in Given(1).
        Assert.StartsWith("{""ObjectImages"":[", OfflineTestProcesses.Given(1))
        Assert.Equal(0L, CLng(Database.Scalar("SELECT COUNT(*) FROM ObjectDocuments WHERE DocGuid = @p0", tag)))
        Assert.False(IO.File.Exists(file))
        Dim image As String = CStr(Database.Scalar("SELECT FilePath FROM ObjectImages WHERE ObjectName = 'Customers' AND ObjectId = @p0 AND MainImage = 1", tag))
        Assert.Equal({0, 1, 2}, IO.File.ReadAllBytes(image).Select(Function(b) CInt(b)).ToArray())
        ' The sync row ends marked as synchronized and without an error.
        Assert.Equal(1L, CLng(Database.Scalar("SELECT COUNT(*) FROM sysOfflineSync WHERE SyncId = @p0 AND IsSynchronized = 1 AND IsSyncError = 0", tag)))
    End Sub

    <Fact>
    Public Sub EachTableGetsItsOwnInsertsUpdatesAndDeletes()
        ' This tag is not passed to Database.Mark; the Finally removes the rows it names.
        Dim tag As String = Guid.NewGuid().ToString("N").Substring(0, 8)
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_file, cpr_class_name, cpr_method_name) VALUES (@p0, 'Backend.Tests.VB.dll', 'OfflineTestProcesses', 'Apply')", "apply" & tag)
        Database.Execute("INSERT INTO sysOfflineApps (AppName, FullName) VALUES (@p0, @p1)", "app" & tag, "apply" & tag)
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        Try
            For Each table As String In {"Customers", "Orders"}
                Dim id As Integer = If(table = "Orders", 4, 1)
                ' Each table gets three rows, and row i has only flag i set: Customers sends 1
                ' inserted, 2 updated and 3 deleted, and Orders sends 4, 5 and 6.
                Dim rows As String = String.Join(",", Enumerable.Range(0, 3).Select(Function(i) String.Format("{{""Id"":{0},""_isInserted"":""{1}"",""_isUpdated"":""{2}"",""_isDeleted"":""{3}""}}", id + i, If(i = 0, 1, 0), If(i = 1, 1, 0), If(i = 2, 1, 0))))
                Assert.True(OBRIVIA.Offline.sysOfflineSendTable(Nothing, "app" & tag, "[" & rows & "]", tag, table, "admin", 1, Nothing, New ProcessManager.ProcessHelper With {.ConfToken = token}))
            Next
            Dim ret As ProcessManager.ProcessHelper = New ProcessManager("SyncData", token).run(New OBRIVIA.Objects.EntityObject("sysOfflineSync", "SyncId = '" & tag & "'", token), Nothing, True)
            Assert.True(ret.Success, If(ret.LastException Is Nothing, "", ret.LastException.ToString()))
            ' Given(i) must hold, for each table, only the row with flag i; for example, Given(1)
            ' has Customers [2] and Orders [5].
            For i As Integer = 0 To 2
                Dim given As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(OfflineTestProcesses.Given(i))
                Assert.Equal({1 + i}, given("Customers").Select(Function(r) CInt(r("Id"))).ToArray())
                Assert.Equal({4 + i}, given("Orders").Select(Function(r) CInt(r("Id"))).ToArray())
            Next
        Finally
            ' Everything this test created is removed, whether or not the asserts passed.
            Database.Execute("DELETE FROM sysOfflineSyncTables WHERE SyncId = @p0", tag)
            Database.Execute("DELETE FROM sysOfflineSync WHERE SyncId = @p0", tag)
            Database.Execute("DELETE FROM sysOfflineApps WHERE AppName = @p0", "app" & tag)
            Database.Execute("DELETE FROM ConfigProcesses WHERE codigo = @p0", "apply" & tag)
        End Try
    End Sub

    <Fact>
    Public Sub LocationsOfAnAppNotAllowedAreRefused()
        Dim ret As New ProcessManager.ProcessHelper With {.ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")}
        ' A context made without its constructor: Mono's HttpResponse would turn the configuration to the web's.
        Dim context As System.Web.HttpContext = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(System.Web.HttpContext)), System.Web.HttpContext)
        ' Only ApplicationInstance is set on the bare context; AllowedApps holds just OTHER.
        context.ApplicationInstance = New System.Web.HttpApplication()
        context.ApplicationInstance.Application("AllowedApps") = New List(Of String) From {"OTHER"}
        ' The context is made current for SendLocationData; the Finally clears it again.
        System.Web.HttpContext.Current = context
        Try
            ' Even an empty location array is refused; the ArgumentException is left on the helper
            ' instead of being thrown.
            Assert.False(OBRIVIA.Offline.SendLocationData(New Newtonsoft.Json.Linq.JArray(), "1", ret))
            Assert.IsType(Of ArgumentException)(ret.LastException)
        Finally
            System.Web.HttpContext.Current = Nothing
        End Try
    End Sub

End Class
