Imports OBRIVIA.Data
Imports OBRIVIA.Environment
Imports OBRIVIA.Security
Imports OBRIVIA.Utilities.General

Public Class EnvironmentTests
    Inherits ProgramTest

    ''' <summary>
    ''' Conf and ConfType below read Admin, and shared fields are initialised in the order they are
    ''' written. They must therefore stay after Admin.
    ''' </summary>
    Private Shared ReadOnly Admin As UserSecurityConfig = New UserSecurityConfig(New UserConnectionCollection("ApplicationServices", "DataConnectionString"), "admin")
    Private Shared ReadOnly Conf As String = Admin.ConnectionStrings.ConfConnString
    Private Shared ReadOnly ConfType As eDBType = Admin.ConnectionStrings.ConfConnDbType

    Private Shared Function Tag() As String
        ' The name is "e" plus the first 8 hex digits of a new GUID, so each test gets names of
        ' its own.
        Return Database.Mark("e" & Guid.NewGuid().ToString("N").Substring(0, 8))
    End Function

    <Fact>
    Public Sub EnvironmentGivesOnlyWhatTheUserMaySee()
        Dim t As String = Tag()
        Database.Execute("INSERT INTO Modules (ModuleName, TypeId, Title) VALUES (@p0, 'html', 'Shown'), (@p1, 'html', 'Denied')", t & "shown", t & "denied")
        ' The denial is given to the admin's own user id, so it applies to the Admin config used
        ' below.
        Database.Execute("INSERT INTO SecurityModules (PrincipalType, PrincipalId, ModuleName, CanView) VALUES ('User', @p0, @p1, 0)", Admin.UserId, t & "denied")
        Database.Execute("INSERT INTO Pages (PageName, PageType, ObjectName, InterfaceName, Title, Generic) VALUES (@p0, 'edit', @p2, 'Default', 'Edit', 0), (@p1, 'edit', @p2, 'Default', 'Hidden', 0)", t & "page", t & "hidden", t & "Obj")
        Database.Execute("INSERT INTO SecurityPages (PrincipalType, PrincipalId, PageName, CanView) VALUES ('User', @p0, @p1, 0)", Admin.UserId, t & "hidden")
        Database.Execute("INSERT INTO HelpPages (HelpId, Title, TargetId, HTMLText, HelpOrder) VALUES (@p0, 'Help', 'main', '<p>help</p>', 1)", t & "help")
        Dim env As New EnvironmentSettings(Conf, ConfType, Admin)
        Assert.Equal("Shown", env.GetModule(t & "shown").Title)
        ' A module or page the user may not view comes back as Nothing, not as an error.
        Assert.Null(env.GetModule(t & "denied"))
        Assert.Equal(t & "page", env.GetPage(t & "page").PageName)
        Assert.Null(env.GetPage(t & "hidden"))
        ' The hidden page shares the type, object and interface, so FindPage must skip it and
        ' return the one that can be viewed.
        Assert.Equal(t & "page", env.FindPage(ePageType.Edit, t & "Obj", Nothing, "Default", Admin).PageName)
        Assert.Equal("<p>help</p>", env.GetHelpPage(t & "help").HTMLText)
        Assert.NotNull(env.DefaultTemplates)
    End Sub

    <Fact>
    Public Sub SkinsMergeTheirFilesAndSaveTheirVariables()
        Dim t As String = Tag()
        Database.Execute("INSERT INTO SK_Skin (Skin_Id, Descrip, Css, Script) VALUES (@p0, 'Dark', '', '')", t)
        ' The skin's CSS and variable rows point at the skin through its VT_Timestamp (Skin_VTS),
        ' so the DELETE reaches them by joining on that column.
        Database.AtEnd("DELETE c, v FROM SK_Skin s LEFT JOIN SK_SkinCss c ON c.Skin_VTS = s.VT_Timestamp LEFT JOIN SK_SkinVariable v ON v.Skin_VTS = s.VT_Timestamp WHERE s.Skin_Id = @p0", t)
        ' The child rows take the new skin's VT_Timestamp through INSERT ... SELECT, which is the
        ' link the Skin loads them by.
        Database.Execute("INSERT INTO SK_SkinCss (Skin_VTS, CssId, FileName, InBundle, FileOrder) SELECT VT_Timestamp, 'x', 'dark/x.less', 1, 9 FROM SK_Skin WHERE Skin_Id = @p0", t)
        Database.Execute("INSERT INTO SK_SkinVariable (Skin_VTS, VariableName, VariableType, Variable_Value) SELECT VT_Timestamp, '@primary', 'color', '#000' FROM SK_Skin WHERE Skin_Id = @p0 UNION ALL SELECT VT_Timestamp, '@accent', 'color', '#f00' FROM SK_Skin WHERE Skin_Id = @p0", t)
        Dim skin As Skin = (New Skins(Conf, ConfType)).Item(t)
        Assert.Contains(skin.CssFiles, Function(f) f.FileName = "dark/x.less")
        Assert.Equal("#000", skin.Variables("@primary").VarValue)
        skin.Variables("@primary").VarValue = "#111"
        skin.Variables("@accent").VarValue = "#222"
        ' updateCachedVars saves the changed variable values. A new Skins instance then reads both
        ' new values back.
        Assert.True(skin.updateCachedVars(Conf, ConfType))
        Dim saved As Skin = (New Skins(Conf, ConfType)).Item(t)
        Assert.Equal("#111", saved.Variables("@primary").VarValue)
        Assert.Equal("#222", saved.Variables("@accent").VarValue)
    End Sub

    <Fact>
    Public Sub ToolbarDropsTheButtonsThatTheirQueryDisables()
        Dim t As String = Tag()
        ' "new" has no query and is kept. The query for "del" gives 0, so "del" is dropped. "exp"
        ' is kept. The expected keys follow ButtonOrder.
        Database.Execute("INSERT INTO ToolbarButtons (Toolbar, ButtonId, ButtonOrder, `Text`, TargetId, SQLEnabled, ConnStringId) VALUES (@p0, 'new', 0, 'New', 'main', NULL, NULL), (@p0, 'del', 1, 'Delete', 'main', 'SELECT 0', 'DataConnectionString'), (@p0, 'exp', 2, 'Export', 'main', 'SELECT ''I{currentUserLogin}I'' = ''admin''', 'DataConnectionString')", t)
        Assert.Equal({"new", "exp"}, New ModuleToolbar(t, Conf, ConfType, Admin).Keys.ToArray())
    End Sub

    <Fact>
    Public Sub MasterTableEditsARegisteredTable()
        Dim t As String = Tag()
        ' A real table with an auto-increment key is created. Its Id column is what GetSchema
        ' reports as the key.
        Database.Execute("CREATE TABLE " & t & " (Id int NOT NULL AUTO_INCREMENT PRIMARY KEY, Name varchar(50) NOT NULL)")
        Database.Execute("INSERT INTO MasterTables (TableName, ConnStringId, Descrip) VALUES (@p0, 'DataConnectionString', 'Test')", t)
        Dim table As New MasterTable(t, Admin)
        Assert.True(table.GetSchema("Id").IsKeyField)
        Assert.True(table.GetSettings.canInsert)
        Dim row As BaseCollection = Nothing
        ' Insert fills row ByRef with the saved row, which includes the Id the table generated.
        Assert.True(table.Insert(Props("Name", "Spain"), row))
        Dim id As Object = row("Id")
        ' Update takes the key properties apart from the changed ones.
        Assert.True(table.Update(Props("Id", id), Props("Name", "Peru"), row))
        Assert.Equal("Peru", CStr(table.GetData("Id = " & id.ToString())(0)("Name")))
        Assert.True(table.Delete(Props("Id", id)))
        Assert.Empty(table.GetData())
        ' AspNetUsers is not registered in MasterTables, and reading it throws.
        Assert.ThrowsAny(Of Exception)(Function() New MasterTable("AspNetUsers", Admin).GetData())
    End Sub

    Private Shared Function Props(ParamArray pairs() As Object) As MasterTable.MasterTableProperties
        Dim result As New MasterTable.MasterTableProperties()
        ' The arguments alternate name and value, so ("Id", 5) gives one property Id = 5. An odd
        ' count throws, because pairs(i + 1) then runs past the end.
        For i As Integer = 0 To pairs.Length - 1 Step 2
            result.Add(CStr(pairs(i)), New MasterTable.MasterTableProperty With {.name = CStr(pairs(i)), .value = pairs(i + 1)})
        Next
        Return result
    End Function

    <Fact>
    Public Sub SentinelLogsControllerErrorsAndBlackListHits()
        Dim t As String = Tag()
        ' The test's tag is passed as the last argument and is stored as MoreInfo. This lets the
        ' query find this test's row among earlier entries.
        Sentinel.logControllerErrors(New InvalidOperationException("broken " & t), Sentinel.eErrorSeverity.Error, "EntityController", "Customers", "Id = 1", "DataConnectionString", "Save", "admin", Admin.UserId, t)
        Assert.Equal("Customers", Database.Scalar("SELECT ObjectName FROM ErrorLog WHERE MoreInfo = @p0 AND Message = @p1", t, "broken " & t))
        ' A blacklist hit is logged with the ErrorType "Blacklist Errors" and its own tag.
        Sentinel.logBlackListErrors("Login", New Dictionary(Of String, Object) From {{"UserName", "x; drop"}}, Sentinel.eErrorSeverity.Critical, "ana", "", t & "bl")
        Assert.Equal("Blacklist Errors", Database.Scalar("SELECT ErrorType FROM ErrorLog WHERE MoreInfo = @p0", t & "bl"))
    End Sub

End Class
