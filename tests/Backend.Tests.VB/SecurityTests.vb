Imports OBRIVIA
Imports OBRIVIA.Data
Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.Security

''' <summary>
''' Each test makes its own user and role through NewUser, inserts permission rows for them, and
''' then loads a UserSecurityConfig to read the permissions back.
''' </summary>
Public Class SecurityTests
    Inherits ProgramTest

    ''' <summary>The settings of an object on a table, as 012's ObjectSettings hands them to the checks.</summary>
    Private Class TableObject
        Implements IObjectSettings
        ''' <summary>
        ''' Only ObjectName and TableName vary; every other member is fixed, with CanView true and
        ''' an empty Where.
        ''' </summary>
        Public Property ObjectName As String Implements IObjectSettings.ObjectName
        Public Property TableName As String Implements IObjectSettings.TableName
        Public ReadOnly Property IsCollection As Boolean = False Implements IObjectSettings.IsCollection
        Public ReadOnly Property Where As String = "" Implements IObjectSettings.Where
        Public ReadOnly Property Schema As String = "" Implements IObjectSettings.Schema
        Public ReadOnly Property ConnStringId As String = "ApplicationServices" Implements IObjectSettings.ConnStringId
        Public ReadOnly Property CanView As Boolean = True Implements IObjectSettings.CanView
    End Class

    ''' <summary>A user of the test's own in a role of its own, with the profile the program seeds.</summary>
    Private Shared Function NewUser(ByRef roleId As String, Optional suffix As String = "") As String
        ' The role id comes back through roleId. The user name is "s" plus the first eight
        ' characters of the id, followed by the suffix, which lets a name contain a quote. The
        ' seeded 'Default' profile is the one ProfileGivesTheInterfaceAndItsMenu expects.
        Dim id As String = Database.Mark(Guid.NewGuid().ToString())
        roleId = Database.Mark(Guid.NewGuid().ToString())
        Dim name As String = Database.Mark("s" & id.Substring(0, 8)) & suffix
        Database.Execute("INSERT INTO AspNetRoles (Id, Name) VALUES (@p0, @p1)", roleId, "r" & roleId.Substring(0, 8))
        Database.Execute("INSERT INTO AspNetUsers (Id, UserName, Email, RoleId, ProfileName, SecurityStamp) VALUES (@p0, @p1, @p2, @p3, 'Default', 'x')", id, name, name & "@example.org", roleId)
        Return name
    End Function

    Private Shared Function Load(userName As String) As UserSecurityConfig
        ' The config is loaded over the two connection ids ApplicationServices and
        ' DataConnectionString.
        Return New UserSecurityConfig(New UserConnectionCollection("ApplicationServices", "DataConnectionString"), userName)
    End Function

    <Fact>
    Public Sub PermissionsComeFromUserRoleAndSystemRows()
        Dim roleId As String = Nothing
        Dim name As String = NewUser(roleId)
        Dim tag As String = name
        ' These inserts give no column list, so the values follow each table's column order, and
        ' the last one is the permission flag (0 denies).
        Database.Execute("INSERT INTO SecurityPages VALUES ('Role', @p0, @p1, 0)", roleId, "PageA" & tag)
        ' A 'System' row with an empty principal applies to the new user too, so the report cannot
        ' be printed.
        Database.Execute("INSERT INTO SecurityReports VALUES ('System', '', @p0, 0)", "Rep" & tag)
        ' The five flags 1, 0, 1, 1, 1 are read back by the asserts below as view allowed, insert
        ' denied, and delete and print allowed.
        Database.Execute("INSERT INTO SecurityMasterTables VALUES ('Role', @p0, @p1, 1, 0, 1, 1, 1)", roleId, "Countries" & tag)
        ' The view filter carries the current-login placeholder, so the object can be viewed only
        ' where UserName equals the user's own name; a row for 'admin' is refused.
        Database.Execute("INSERT INTO SecurityObjects (PrincipalType, PrincipalId, ObjectName, CanView, ViewFilter, CanPrint) VALUES ('Role', @p0, @p1, 1, 'UserName = ''I{currentUserLogin}I''', 0)", roleId, "Users" & tag)
        Database.Execute("INSERT INTO SecurityProcesses VALUES ('Role', @p0, @p1, 'Reset', 0, NULL)", roleId, "Users" & tag)
        Dim user As UserSecurityConfig = Load(name)
        Assert.Equal(roleId, user.RoleId)
        Assert.False(user.CanViewPage("PageA" & tag))
        ' PageB has no row, and a page with no row is allowed.
        Assert.True(user.CanViewPage("PageB" & tag))
        Assert.False(user.CanPrintReport("Rep" & tag))
        Assert.True(user.CanViewMasterTable("Countries" & tag))
        Assert.False(user.CanInsertMasterTable("Countries" & tag))
        Assert.True(user.CanDeleteMasterTable("Countries" & tag))
        Assert.True(user.CanPrintMasterTable("Countries" & tag))
        Dim users As New TableObject With {.ObjectName = "Users" & tag, .TableName = "AspNetUsers"}
        Assert.True(user.CanViewObject(users, "UserName = '" & name & "'", Nothing))
        Assert.False(user.CanViewObject(users, "UserName = 'admin'", Nothing))
        Assert.False(user.CanPrintObject(users))
        Assert.False(user.CanRunProcess(users, "Reset"))
        ' Only the process named in a row (Reset) is denied; Other has no row and is allowed.
        Assert.True(user.CanRunProcess(users, "Other"))
    End Sub

    <Fact>
    Public Sub AUserConfigurationSurvivesSerialization()
        Dim roleId As String = Nothing
        Dim name As String = NewUser(roleId)
        Database.Execute("INSERT INTO SecurityPages VALUES ('Role', @p0, @p1, 0)", roleId, "Page" & name)
        Dim info As New Runtime.Serialization.SerializationInfo(GetType(UserSecurityConfig), New Runtime.Serialization.FormatterConverter())
        Dim context As New Runtime.Serialization.StreamingContext(Runtime.Serialization.StreamingContextStates.All)
        ' GetObjectData fills the info, and the RestoredUser subclass reads it back through the
        ' base deserialization constructor. The role id and the page denial both survive the round
        ' trip.
        Load(name).GetObjectData(info, context)
        Dim back As New RestoredUser(info, context)
        Assert.Equal(roleId, back.RoleId)
        Assert.False(back.CanViewPage("Page" & name))
    End Sub

    ''' <summary>A user configuration read back through its deserialization constructor.</summary>
    Private Class RestoredUser
        Inherits UserSecurityConfig
        Public Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    <Fact>
    Public Sub AnAdministratorSetsAPermission()
        Dim admin As UserSecurityConfig = Load("admin")
        Assert.True(admin.IsAdministrator)
        Dim page As String = Database.Mark("Page" & Guid.NewGuid().ToString("N").Substring(0, 8))
        ' The administrator stores CanView False as 0 on the page row for its own role. The same
        ' call made by a plain user throws a LocalizedException.
        Assert.True(admin.SetSecurity("Page", page, "", "CanView", "False", admin.RoleId, ""))
        Assert.Equal(0, CInt(Database.Scalar("SELECT CanView FROM SecurityPages WHERE PageName = @p0 AND PrincipalId = @p1", page, admin.RoleId)))
        Dim roleId As String = Nothing
        Dim plain As UserSecurityConfig = Load(NewUser(roleId))
        Assert.Throws(Of Exceptions.LocalizedException)(Function() plain.SetSecurity("Page", page, "", "CanView", "True", roleId, ""))
    End Sub

    <Fact>
    Public Sub ContextVariablesFillSqlAndTexts()
        Dim roleId As String = Nothing
        Dim name As String = NewUser(roleId)
        Dim var As String = Database.Mark("v" & Guid.NewGuid().ToString("N").Substring(0, 8))
        ' The variable's sentence runs on DataConnectionString with the login placeholder filled
        ' in, so the variable's value is the fixed prefix followed by the user's name.
        Database.Execute("INSERT INTO ContextVars (VarName, Sentence, ConnStringId) VALUES (@p0, 'SELECT CONCAT(''ACME-'', ''I{currentUserLogin}I'')', 'DataConnectionString')", var)
        Dim user As UserSecurityConfig = Load(name)
        Assert.Equal("ACME-" & name, user(var))
        Assert.Equal("login " & name, user.ParseDefaultVars("login I{currentUserLogin}I"))
        Assert.Equal("x = '" & roleId & "'", user.ReplaceVars("x = 'I{currentRoleId}I'"))
        ' The name ends in o'k. The variable still resolves, so the quote survives in the
        ' sentence, and ReplaceVars doubles it inside the quoted literal.
        Dim quoted As String = NewUser(roleId, "o'k")
        Assert.Equal("ACME-" & quoted, Load(quoted)(var))
        Assert.Equal("x = '" & quoted.Replace("'", "''") & "'", Load(quoted).ReplaceVars("x = 'I{currentUserLogin}I'"))
    End Sub

    <Fact>
    Public Sub ProfileGivesTheInterfaceAndItsMenu()
        Dim roleId As String = Nothing
        Dim name As String = NewUser(roleId)
        Dim user As UserSecurityConfig = Load(name)
        Dim web = user.Profile.WebInterface
        Assert.Equal("Default", web.InterfaceName)
        Dim group As String = Database.Mark("g" & Guid.NewGuid().ToString("N").Substring(0, 8))
        ' One group under 'main' with two children; a SecurityNodes row then denies the role the
        ' second child ('Hidden').
        Database.Execute("INSERT INTO NavigationNodes (NodeId, ParentNodeId, NodeOrder, Title, NodeType) VALUES (@p0, 'main', 0, 'Group', 'group'), (@p1, @p0, 0, 'Child', 'text'), (@p2, @p0, 1, 'Hidden', 'text')", group, group & "c", group & "h")
        Database.Execute("INSERT INTO SecurityNodes VALUES ('Role', @p0, @p1, 0)", roleId, group & "h")
        Dim nodes = web.GetNodes(group, Load(name), True, False)
        Dim titles As New List(Of String)
        ' Walks two levels, the groups and their children, so a hidden node would show up as an
        ' extra title.
        For Each node In nodes.Values
            titles.Add(node.Title)
            For Each child In node.ChildNodes.Values
                titles.Add(child.Title)
            Next
        Next
        Assert.Equal({"Group", "Child"}, titles.ToArray())
    End Sub

    <Fact>
    Public Sub ImpersonationStaysOffThroughItsSetting()
        Dim impersonation As New Impersonate()
        ' startImpersonation returns True, yet the process identity stays the environment's user,
        ' as compared after the domain's backslash.
        Assert.True(impersonation.startImpersonation())
        Assert.Equal(System.Environment.UserName, Global.System.Security.Principal.WindowsIdentity.GetCurrent().Name.Split("\"c).Last())
    End Sub

    <Fact>
    Public Sub BlackListRefusesWhatItListsAndIpLockoutHoldsUntilExpiry()
        ' In MySQL, LAST_INSERT_ID after a multi-row insert gives the first row's id, so the
        ' cleanup removes that row and the next one.
        Dim rule As Object = Database.Scalar("INSERT INTO BlackListBasic (MethodName, ParamName, ExcludeList, ExcludeRegEx) VALUES ('Login', 'UserName', 'drop|exec', NULL), (NULL, 'Comment', NULL, '<script'); SELECT LAST_INSERT_ID()")
        Database.AtEnd("DELETE FROM BlackListBasic WHERE RuleId IN (@p0, @p0 + 1)", rule)
        Dim list As New BlackList("BlackListBasic")
        Assert.False(list.Check("Login", New Dictionary(Of String, Object) From {{"UserName", "x; drop table"}}))
        Assert.Contains("drop", list.LastError)
        ' The listed word inside a longer one ("dropper") passes, while "x; drop table" is refused
        ' and LastError names the word.
        Assert.True(list.Check("Login", New Dictionary(Of String, Object) From {{"UserName", "dropper"}}))
        ' The rule with a NULL method applies to any method, here matching its regular expression.
        Assert.False(list.Check("Other", New Dictionary(Of String, Object) From {{"Comment", "hi <script>"}}))
        ' A parameter that no rule names passes, even when its name contains a quote.
        Assert.True(list.Check("Login", New Dictionary(Of String, Object) From {{"User's", "x"}}))
        ' A random 10.x.y. prefix keeps these addresses apart from other runs; the cleanup deletes
        ' by that prefix.
        Dim net As String = "10." & New Random().Next(1, 250) & "." & New Random().Next(1, 250) & "."
        Database.AtEnd("DELETE FROM IPLockout WHERE IPAddress LIKE @p0", net & "%")
        Database.Execute("INSERT INTO IPLockout (IPAddress, LockoutStart, LockoutExpiry) VALUES (@p0, NOW() - INTERVAL 1 HOUR, NULL), (@p1, NOW() - INTERVAL 2 HOUR, NOW() - INTERVAL 1 HOUR), (@p2, NOW() + INTERVAL 1 HOUR, NULL)", net & "1", net & "2", net & "3")
        ' Only .1 is blocked: it started an hour ago with no expiry. .2 expired an hour ago, .3
        ' starts in an hour, and .4 has no row.
        Assert.True(IPLockout.IsIPBlocked(net & "1"))
        Assert.False(IPLockout.IsIPBlocked(net & "2"))
        Assert.False(IPLockout.IsIPBlocked(net & "3"))
        Assert.False(IPLockout.IsIPBlocked(net & "4"))
    End Sub

End Class
