Imports OBRIVIA.Caching
Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Objects
Imports OBRIVIA.Processing
Imports OBRIVIA.Utilities.General

''' <summary>
''' Each test registers a process row for one SysProcess method through Run and executes it with a
''' configuration token. It then checks both the returned ProcessHelper and the rows, settings,
''' files or mails the method left behind.
''' </summary>
Public Class SysProcessTests
    Inherits ProgramTest

    ''' <summary>Runs the SysProcess method as a configured process of its own name, with the parameters given as name, value, name, value…</summary>
    Private Shared Function Run(method As String, entity As IEntity, token As ConfToken, ParamArray nameValues As Object()) As ProcessManager.ProcessHelper
        ' Eight hex characters of a GUID in "N" format carry no hyphens. Each call therefore gets
        ' its own codigo, so running the same method twice in one test, as the mode toggle does,
        ' does not collide on insert.
        Dim name As String = Database.Mark(method & Guid.NewGuid().ToString("N").Substring(0, 8))
        ' The row names the SysProcess class of the processes assembly and the method, so
        ' ProcessManager finds the method by looking up the process name alone.
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_file, cpr_class_name, cpr_method_name) VALUES (@p0, 'OBRIVIA.Processes.dll', 'OBRIVIA.SysProcess', @p1)", name, method)
        ' Arguments are read in pairs: pair i takes item 2i as the key and item 2i+1 as the value.
        ' Integer division drops an odd trailing item, so five items give two pairs. Values keep
        ' their own type, such as False, Nothing or an Integer.
        Dim params As KeyValuePairs() = Enumerable.Range(0, nameValues.Length \ 2).Select(Function(i) New KeyValuePairs(CStr(nameValues(2 * i)), nameValues(2 * i + 1))).ToArray()
        ' Failures come back as a ProcessHelper with Success False and LastException set, which
        ' the tests below read instead of catching exceptions.
        Return New ProcessManager(name, token).run(entity, params, True)
    End Function

    ''' <summary>
    ''' Gives the failing assertion the process's exception text, or an empty message when the run
    ''' raised none.
    ''' </summary>
    Private Shared Function Failure(ret As ProcessManager.ProcessHelper) As String
        Return If(ret.LastException Is Nothing, "", ret.LastException.ToString())
    End Function

    ''' <summary>A user of the test's own (name n + the tag), with a mail account on the SMTP sink of stubs/.</summary>
    Private Shared Function NewUser(ByRef id As String) As String
        ' This one marked string serves as the mail account id, the user name and the local part
        ' of the address, which ties the three rows together.
        Dim name As String = Database.Mark("sp" & Guid.NewGuid().ToString("N").Substring(0, 8))
        id = Database.Mark(Guid.NewGuid().ToString())
        Database.Execute("INSERT INTO MailAccounts (MailAccountId, Account, VisibleName, SMTPHost, SMTPPort) VALUES (@p0, @p1, 'Sys', '127.0.0.1', 18625)", name, name & "@example.org")
        Database.Execute("INSERT INTO AspNetUsers (Id, UserName, Email, SecurityStamp, CultureId) VALUES (@p0, @p1, @p2, 'x', 'en-US')", id, name, name & "@example.org")
        ' UserSettings is the row that links the user to the mail account, and the mode test later
        ' reads and writes its Mode column.
        Database.Execute("INSERT INTO UserSettings (UserId, MailAccountId) VALUES (@p0, @p1)", id, name)
        Return name
    End Function

    ''' <summary>An object of the test over a table of the catalogue (on ApplicationServices), keyed by keyFields.</summary>
    Private Shared Function NewCatalogueObject(table As String, keyFields As String) As String
        Dim name As String = Database.Mark("c" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Database.Execute("INSERT INTO ConfigObjects (ObjectName, TableName, ConnStringId, KeyFields) VALUES (@p0, @p1, 'ApplicationServices', @p2)", name, table, keyFields)
        ' The cached objects configuration is dropped so the next lookup rereads ConfigObjects and
        ' can resolve the new name.
        MyCache.RemoveItem(OBRIVIA.Globalization.Localization.ObjectsConfigCacheKey)
        Return name
    End Function

    ''' <summary>A request whose server maps the application's paths ("~/...") into the temporary folder.</summary>
    Private Class TempFolderContext
        Inherits Web.HttpContextBase

        Private Class TempFolderServer
            Inherits Web.HttpServerUtilityBase
            Public Overrides Function MapPath(path As String) As String
                ' TrimStart removes every leading "~" and "/", so "~/App_Data/Processes" maps to
                ' App_Data/Processes under the temp path. That is the folder the compile test
                ' inspects.
                Return IO.Path.Combine(IO.Path.GetTempPath(), path.TrimStart("~"c, "/"c))
            End Function
        End Class

        ''' <summary>
        ''' Each context instance gets its own server, created by the property initializer.
        ''' </summary>
        Public Overrides ReadOnly Property Server As Web.HttpServerUtilityBase = New TempFolderServer()
    End Class

    <Fact>
    Public Sub ReloadCacheEmptiesTheCacheAndTheSessions()
        Dim ret As ProcessManager.ProcessHelper = Run("ReloadCache", Nothing, OBRIVIA.Web.GlobalVars.CreateConfToken("admin"))
        Assert.True(ret.Success, Failure(ret))
        ' Reloading is expected to empty the admin's session, so the conf token pass key must be
        ' gone.
        Assert.False(OBRIVIA.Web.MySession.UserSession("admin").ContainsKey(OBRIVIA.Web.MySession.ConfTokenPassKey))
        Assert.Null(MyCache.GetItem(OBRIVIA.Globalization.Localization.ObjectsConfigCacheKey))
        Assert.Equal("Cache reloaded.", ret.SuccessMessage)
    End Sub

    <Fact>
    Public Sub UpdateContextVarSetsTheUsersVariable()
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        Dim ret As ProcessManager.ProcessHelper = Run("UpdateContextVar", Nothing, token, "contextName", "Default_Test", "Value", "7")
        Assert.True(ret.Success, Failure(ret))
        ' The method updates the token's DefaultVars in place, and JSCode repeats the same
        ' assignment for the client.
        Assert.Equal("7", token.UserSecurity.DefaultVars("Default_Test"))
        Assert.Equal("ContextVars['Default_Test'] = '7'", ret.JSCode)
    End Sub

    <Fact>
    Public Sub TheUserChangesLanguageAndTogglesDesignerMode()
        Dim id As String = Nothing
        ' NewUser creates the user with culture en-US, so the change to es-ES is observable.
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken(NewUser(id))
        Dim ret As ProcessManager.ProcessHelper = Run("ChangeCurrentUserLang", Nothing, token, "NewCultureId", "es-ES")
        Assert.True(ret.Success, Failure(ret))
        Assert.Equal("es-ES", Database.Scalar("SELECT CultureId FROM AspNetUsers WHERE Id = @p0", id))
        ' ChangeCurrentUserMode takes no parameters and flips the mode: the first call sets
        ' "developer", and the second call clears it to an empty string.
        Assert.True(Run("ChangeCurrentUserMode", Nothing, token).Success)
        Assert.Equal("developer", Database.Scalar("SELECT Mode FROM UserSettings WHERE UserId = @p0", id))
        Assert.True(Run("ChangeCurrentUserMode", Nothing, token).Success)
        Assert.Equal("", Database.Scalar("SELECT Mode FROM UserSettings WHERE UserId = @p0", id))
    End Sub

    <Fact>
    Public Sub CloneObjectCopiesAnObjectWithItsPropertiesIntoANewCollection()
        ' The single row 'a' lets the test check that the cloned collection reads the same data.
        Dim t As String = ObjectsTests.NewObject()
        Database.Execute("INSERT INTO " & t & " (Name) VALUES ('a')")
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        Dim source As New EntityObject("ConfigObject", "ObjectName = '" & t & "'", token)
        ' Only Properties and Views are copied; every other part of the object is switched off.
        Dim ret As ProcessManager.ProcessHelper = Run("CloneObject", source, token, "ObjID", t, "NewObjID", t & "c", "NewObjDescrip", "Copy", "NewCollectionID", t & "cs",
                                                      "NewCollectionDescrip", "Copies", "Relationships", False, "Properties", True, "PropertiesDependencies", False,
                                                      "Views", True, "Templates", False, "Presets", False, "Search", False, "ImageSettings", False, "DocumentSettings", False)
        Assert.True(ret.Success, Failure(ret))
        Assert.Equal("reloadObjectConfiguration('" & t & "c');", ret.JSCode)
        Assert.Equal(t & "cs", Database.Scalar("SELECT ParentName FROM ConfigObjects WHERE ObjectName = @p0 AND Description = 'Copy'", t & "c"))
        ' Exactly two property rows are expected under the clone's name.
        Assert.Equal(2L, CLng(Database.Scalar("SELECT COUNT(*) FROM ConfigObjectProperties WHERE ObjectName = @p0", t & "c")))
        Dim clone As New EntityCollection(t & "cs", OBRIVIA.Web.GlobalVars.CreateConfToken("admin"))
        Assert.Equal({"a"}, clone.Select(Function(e) CStr(e("Name"))).ToArray())
        ' A second clone to the now-existing name must fail and must leave a single ConfigObjects
        ' row for it.
        Dim again As ProcessManager.ProcessHelper = Run("CloneObject", source, token, "ObjID", t, "NewObjID", t & "c", "NewObjDescrip", "Copy", "NewCollectionID", "")
        Assert.False(again.Success)
        Assert.Equal(1L, CLng(Database.Scalar("SELECT COUNT(*) FROM ConfigObjects WHERE ObjectName = @p0", t & "c")))
    End Sub

    <Fact>
    Public Sub InsertOrUpdateProcessSavesAProcessWhoseCodeCompiles()
        ' A catalogue object over ConfigProcesses, keyed by codigo, lets processes be built and
        ' saved as entities.
        Dim processes As String = NewCatalogueObject("ConfigProcesses", "codigo")
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        Dim process As New EntityObject(processes, token)
        process("codigo") = processes & "Add"
        process("cpr_tp_id") = 6
        process("cpr_class_name") = "Gen" & processes
        process("cpr_method_name") = "Add"
        ' This C# source declares a static class with Add(int A, ref ProcessHelper Ret), which
        ' stores A + 1 in Ret.Data("Sum").
        process("cpr_code") = "public static class Gen" & processes & " { public static bool Add(int A, ref OBRIVIA.Processing.ProcessManager.ProcessHelper Ret) { Ret.Data[""Sum""] = A + 1; return true; } }"
        Dim broken As New EntityObject(processes, token)
        broken("codigo") = processes & "Broken"
        broken("cpr_tp_id") = 6
        ' A class declaration without a name cannot compile, so this process must not be saved.
        broken("cpr_code") = "public static class { }"
        ' Installing this context routes MapPath into the temp folder. The Finally block removes
        ' it even if a run throws, and the assertions wait until after that reset.
        OBRIVIA.Web.HttpContextManager.SetCurrentContext(New TempFolderContext(), "admin")
        Dim ret As ProcessManager.ProcessHelper
        Try
            ret = Run("InsertOrUpdateProcess", process, token)
            Assert.False(Run("InsertOrUpdateProcess", broken, token).Success)
        Finally
            OBRIVIA.Web.HttpContextManager.SetCurrentContext(Nothing, "admin")
        End Try
        Assert.True(ret.Success, Failure(ret))
        Assert.NotEmpty(IO.Directory.GetFiles(IO.Path.Combine(IO.Path.GetTempPath(), "App_Data/Processes")))
        ' Running the saved process by its codigo with A = 1 should give Sum = 1 + 1 = 2.
        Assert.Equal(2, New ProcessManager(processes & "Add", token).run(Nothing, {New KeyValuePairs("A", 1)}).Data("Sum"))
        Assert.Equal(0L, CLng(Database.Scalar("SELECT COUNT(*) FROM ConfigProcesses WHERE codigo = @p0", processes & "Broken")))
    End Sub

    <Fact>
    Public Sub SendMailSendsThroughTheUsersAccountToEachAddress()
        Dim id As String = Nothing
        Dim t As String = ObjectsTests.NewObject()
        Database.Execute("INSERT INTO " & t & " (Name) VALUES ('Ada')")
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken(NewUser(id))
        ' The two addresses are separated by "; ". The {Name} placeholders should be filled from
        ' the entity, so "Hello {Name} t" becomes "Hello Ada t".
        Dim ret As ProcessManager.ProcessHelper = Run("SendMail", New EntityObject(t, "Name = 'Ada'", token), token,
                                                      "EMail", "one" & t & "@example.org; two" & t & "@example.org", "subject", "Hello {Name} " & t, "Body", "Text for {Name}")
        Assert.True(ret.Success, Failure(ret))
        Dim mail As String = Nothing
        ' Delivery to the sink folder is polled up to 20 times, 100 ms apart. Matching on a
        ' subject that contains t ignores mails from other tests.
        For i As Integer = 1 To 20
            mail = IO.Directory.GetFiles("/tmp/smtp-sink", "*.eml").Select(Function(f) IO.File.ReadAllText(f)).FirstOrDefault(Function(m) m.Contains("Hello Ada " & t))
            If mail IsNot Nothing Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.NotNull(mail)
        ' Both recipients are expected in one and the same mail.
        Assert.Contains("one" & t & "@example.org", mail)
        Assert.Contains("two" & t & "@example.org", mail)
        Assert.Contains("Text for Ada", mail)
    End Sub

    <Fact>
    Public Sub ScriptDatabaseWritesTheRowsOfEachTableToTheScriptsFolder()
        Dim t As String = ObjectsTests.NewObject()
        ' The doubled quote stores it's. The script is then expected to escape it as it\'s.
        Database.Execute("INSERT INTO " & t & " (Name) VALUES ('it''s')")
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "scripts" & t)
        IO.Directory.CreateDirectory(folder)
        Try
            MyCache.SaveSetting("ScriptDatabasePath", folder)
            Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
            ' With Mode set to Data and DownloadZip False, the script is written into the folder
            ' named by the ScriptDatabasePath setting.
            Dim ret As ProcessManager.ProcessHelper = Run("ScriptDatabase", New EntityObject("ConfigObject", token), token, "OriginId", Nothing, "Mode", "Data", "DownloadZip", False)
            Assert.True(ret.Success, Failure(ret))
            ' One INSERT per row is expected in <table>.sql, with a backtick-quoted table, every
            ' value quoted (Id '1') and a trailing LF. A leading U+FEFF is trimmed first so a BOM
            ' does not break the comparison.
            Assert.Equal("INSERT INTO `" & t & "` VALUES ('1', 'it\'s');" & vbLf, IO.File.ReadAllText(IO.Path.Combine(folder, t & ".sql")).TrimStart(ChrW(&HFEFF)))
            Assert.StartsWith("showMessage('", ret.JSCode)
        Finally
            ' The configuration reload and the folder deletion run whether or not the assertions
            ' passed.
            OBRIVIA.Config.Reload()
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub UpdateUserWritesTheUserWhenAllowed()
        Dim id As String = Nothing
        Dim name As String = NewUser(id)
        Dim users As String = NewCatalogueObject("AspNetUsers", "Id")
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken(name)
        Dim user As New EntityObject(users, "Id = '" & id & "'", token)
        user("Name") = "Renamed"
        Dim ret As ProcessManager.ProcessHelper = Run("UpdateUser", user, token)
        Assert.True(ret.Success, Failure(ret))
        Assert.Equal("Renamed", Database.Scalar("SELECT Name FROM AspNetUsers WHERE Id = @p0", id))
        ' A successful update is expected to clear that user's session token key.
        Assert.False(OBRIVIA.Web.MySession.UserSession(name).ContainsKey(OBRIVIA.Web.MySession.ConfTokenPassKey))
        ' A SecurityObjects row with CanUpdate 0 for this user on this object is what should
        ' refuse the next update.
        Database.Execute("INSERT INTO SecurityObjects (PrincipalType, PrincipalId, ObjectName, CanUpdate) VALUES ('User', @p0, @p1, 0)", id, users)
        ' The token and entity are rebuilt after the rule is inserted, so the refusal is judged
        ' with the rule in place.
        token = OBRIVIA.Web.GlobalVars.CreateConfToken(name)
        user = New EntityObject(users, "Id = '" & id & "'", token)
        user("Name") = "Refused"
        Dim denied As ProcessManager.ProcessHelper = Run("UpdateUser", user, token)
        Assert.False(denied.Success)
        Assert.Equal("You may not update this record.", denied.LastException.Message)
        Assert.Equal("Renamed", Database.Scalar("SELECT Name FROM AspNetUsers WHERE Id = @p0", id))
    End Sub

    <Fact>
    Public Sub TranslateToFillsTheEmptyTranslationsOfALanguage()
        ' A random origin in 100000 up to Integer.MaxValue − 1 keeps this row apart from existing
        ' translations.
        Dim origin As Integer = New Random().Next(100000, Integer.MaxValue)
        Dim lang As String = Database.Mark("q" & Guid.NewGuid().ToString("N").Substring(0, 6))
        ' @p0 fills both Origin and Translation with "Close <lang>".
        Database.Execute("INSERT INTO Translations (Area, LanguageId, Origin, Translation, OriginId) VALUES ('Buttons', 'en-US', @p0, @p0, @p1)", "Close " & lang, origin)
        Dim ret As ProcessManager.ProcessHelper = Run("TranslateTo", Nothing, OBRIVIA.Web.GlobalVars.CreateConfToken("admin"), "Lang", lang, "OriginId", origin)
        Assert.True(ret.Success, Failure(ret))
        Assert.Equal("1 texts translated.", ret.SuccessMessage)
        ' The expected filled translation is "<lang>: Close <lang>".
        Assert.Equal(lang & ": Close " & lang, Database.Scalar("SELECT Translation FROM Translations WHERE LanguageId = @p0", lang))
    End Sub

    <Fact>
    Public Sub GetPowerBISettingsEmbedsTheReportItsQueriesName()
        Dim report As String = Guid.NewGuid().ToString()
        Dim name As String = Database.Mark("r" & report.Substring(0, 8))
        ' Both reports get workspace w1. The first report's id query returns the GUID, and the
        ' second report's returns 'none'.
        Database.Execute("INSERT INTO PowerBIReports (ReportName, WorkspaceCollection, WorkspaceIdQuery, ReportIdQuery) VALUES (@p0, 'sales', 'SELECT ''w1''', @p1), (@p2, 'sales', 'SELECT ''w1''', 'SELECT ''none''')",
                         name, "SELECT '" & report & "'", name & "x")
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        Dim ret As ProcessManager.ProcessHelper = Run("GetPowerBISettings", Nothing, token, "ReportName", name)
        Assert.True(ret.Success, Failure(ret))
        Assert.Equal(report, ret.Data("Id"))
        ' The embed URL must carry the queried report id, the workspace collection and the
        ' workspace id, and the access token must contain a dot.
        Assert.Contains("reportId=" & report & "&workspaceCollection=sales&workspaceId=w1", CStr(ret.Data("EmbedUrl")))
        Assert.Contains(".", CStr(ret.Data("AccessToken")))
        Dim missing As ProcessManager.ProcessHelper = Run("GetPowerBISettings", Nothing, token, "ReportName", name & "x")
        Assert.False(missing.Success)
        ' A report id query that yields 'none' should fail with a message naming that id.
        Assert.Contains("No report none", missing.LastException.Message)
    End Sub

    <Fact>
    Public Sub EnableWebApiSwitchesTheSetting()
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        Try
            Dim ret As ProcessManager.ProcessHelper = Run("EnableWebApi", Nothing, token, "Enable", True, "RefreshApplication", False)
            Assert.True(ret.Success, Failure(ret))
            ' SuccessMessage is expected to be the literal key UserServerIsOnSetting.
            Assert.Equal("UserServerIsOnSetting", ret.SuccessMessage)
            Assert.Equal("1", Database.Scalar("SELECT Value1 FROM SysSettings WHERE SettingName = 'WebApiEnabled'"))
            OBRIVIA.Web.HttpContextManager.SetCurrentContext(New GoogleTests.AppContext("http://127.0.0.1:1"), "admin")
            ret = Run("WebApiIsEnabled", Nothing, token)
            Assert.True(ret.Success, Failure(ret))
            Assert.False(CBool(ret.Data("UserServerIsOn")))
        Finally
            OBRIVIA.Web.HttpContextManager.SetCurrentContext(Nothing, "admin")
            ' Disabling the API in Finally keeps the setting from leaking into other tests, and
            ' the check after the block confirms "0".
            Assert.True(Run("EnableWebApi", Nothing, token, "Enable", False, "RefreshApplication", False).Success)
        End Try
        Assert.Equal("0", Database.Scalar("SELECT Value1 FROM SysSettings WHERE SettingName = 'WebApiEnabled'"))
    End Sub

End Class
