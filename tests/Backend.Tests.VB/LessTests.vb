Imports dotless.Core.configuration
Imports OBRIVIA.Caching
Imports OBRIVIA.Plugins.Less
Imports OBRIVIA.Web

Public Class LessTests
    Inherits SignedInTest

    Private Shared Function Tag() As String
        ' The tag serves both as a skin id and as a prefix for variable names, so the rows of each
        ' test do not collide with those of other tests.
        Return Database.Mark("l" & Guid.NewGuid().ToString("N").Substring(0, 8))
    End Function

    ''' <summary>Adds variables (name, value, ...) to a skin and drops the cached skins.</summary>
    Private Shared Sub AddVariables(skinId As String, ParamArray pairs() As String)
        ' pairs must have an even length, taken as name, value, name, value. An odd length makes
        ' pairs(i + 1) read past the end.
        For i As Integer = 0 To pairs.Length - 1 Step 2
            ' The INSERT ... SELECT copies the skin's VT_Timestamp into each row. If no SK_Skin
            ' row exists with that id, nothing is inserted.
            Database.Execute("INSERT INTO SK_SkinVariable (Skin_VTS, VariableName, VariableType, Variable_Value) SELECT VT_Timestamp, @p1, 'text', @p2 FROM SK_Skin WHERE Skin_Id = @p0", skinId, pairs(i), pairs(i + 1))
        Next
        ' Dropping "Skins" from the cache makes the next compile read the variables just added.
        MyCache.RemoveItem("Skins")
    End Sub

    ''' <summary>A user of the test's own whose web interface uses skin t, in mode mode.</summary>
    Private Shared Function NewUserWithSkin(t As String, mode As String) As String
        ' The tag t is used as skin, interface, profile and user name at once, so the user's chain
        ' from profile to interface to skin resolves to skin t.
        Dim id As String = Database.Mark(Guid.NewGuid().ToString())
        Database.Execute("INSERT INTO SK_Skin (Skin_Id, Descrip, Css, Script) VALUES (@p0, 'Test', '', '')", t)
        Database.Execute("INSERT INTO UserInterfaces (InterfaceName, Skin, MainNavigateId, NavigateId) VALUES (@p0, @p0, 'main', 'navigation')", t)
        Database.Execute("INSERT INTO UserProfiles (ProfileName, WebInterface) VALUES (@p0, @p0)", t)
        Database.Execute("INSERT INTO AspNetUsers (Id, UserName, Email, ProfileName, SecurityStamp) VALUES (@p0, @p1, @p2, @p1, 'x')", id, t, t & "@example.org")
        ' The mode chosen here decides which variable is used. In the test below, "dark" makes
        ' main resolve to the value of main_dark.
        Database.Execute("INSERT INTO UserSettings (UserId, Mode) VALUES (@p0, @p1)", id, mode)
        Return t
    End Function

    Private Shared Function Compile(less As String) As String
        ' The plugin collection provides theme-color, theme-size and resolve-url, as the expected
        ' output of the tests shows.
        Dim config As New DotlessConfiguration()
        config.Plugins.Add(New LessPluginsCollection())
        Return dotless.Core.Less.Parse(less, config)
    End Function

    ''' <summary>
    ''' The web application's own domain, as the ASP.NET host makes it, under its virtual path. VirtualPathUtility
    ''' reads that path there; on its first use Mono also swaps the configuration for the web one, which would take
    ''' the test configuration away from the tests that run after it in the tests' domain.
    ''' </summary>
    Public Class WebApplication
        Inherits MarshalByRefObject

        Public Sub New()
            ' This constructor runs inside the new domain, because CreateInstanceAndUnwrap builds
            ' the object there.
            System.Web.Util.HttpEncoder.Current = New System.Web.Util.HttpEncoder()
        End Sub

        Public Function Compile(userName As String, less As String) As String
            ' The sign-in happens in the web domain only, so the test domain stays signed out.
            If userName IsNot Nothing Then SignIn(userName)
            Return LessTests.Compile(less)
        End Function
    End Class

    Private Shared Function CompileUnder(virtualPath As String, userName As String, less As String) As String
        ' The new domain gets the same base directory and configuration file as the test domain,
        ' so it loads the same assemblies and settings.
        Dim setup As New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory,
                                              .ConfigurationFile = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile}
        Dim domain As AppDomain = AppDomain.CreateDomain("web" & virtualPath, Nothing, setup)
        Try
            ' ".appVPath" must be set before anything in the domain reads the virtual path. This
            ' is why it comes before the instance is created.
            domain.SetData(".appVPath", virtualPath)
            ' WebApplication inherits MarshalByRefObject, so app is a proxy. The arguments and the
            ' string result of Compile cross the domain boundary.
            Dim app = DirectCast(domain.CreateInstanceAndUnwrap(GetType(WebApplication).Assembly.FullName, GetType(WebApplication).FullName), WebApplication)
            Return app.Compile(userName, less)
        Finally
            ' The domain is unloaded in Finally, so it goes away even when compiling throws.
            AppDomain.Unload(domain)
        End Try
    End Function

    <Fact>
    Public Sub SkinLessCompilesWithTheUserSkinAndMode()
        Dim t As String = Tag()
        Dim user As String = NewUserWithSkin(t, "dark")
        ' The expected output traces these values. Dark mode turns main into #112233, and "#f00"
        ' is written out as #ff0000. The pad value comes out as 12px from the default skin, not
        ' the 99px set on the user's skin.
        AddVariables(t, t & "main", "#336699", t & "main_dark", "#112233", t & "accent", "#f00", t & "pad", "99px")
        AddVariables("default", t & "pad", "12px")
        Dim less As String = "// header of the skin" & vbLf &
            "@main: theme-color(" & t & "main);" & vbLf &
            ".header { color: @main; /* the mode's colour */" & vbLf &
            "  border: 1px solid theme-color(" & t & "accent);" & vbLf &
            "  .logo { padding: theme-size(" & t & "pad); background: resolve-url(""~/img/logo.png"") no-repeat; } }"
        ' The expected CSS drops both comments, flattens .logo into ".header .logo", and maps "~/"
        ' under the /app virtual path.
        Assert.Equal(".header {" & vbLf &
                     "  color: #112233;" & vbLf &
                     "  border: 1px solid #ff0000;" & vbLf &
                     "}" & vbLf &
                     ".header .logo {" & vbLf &
                     "  padding: 12px;" & vbLf &
                     "  background: url(/app/img/logo.png) no-repeat;" & vbLf &
                     "}" & vbLf, CompileUnder("/app", user, less))
    End Sub

    <Fact>
    Public Sub ColourComesFromTheDefaultSkinWithoutAUser()
        Dim t As String = Tag()
        AddVariables("default", t & "fg", "#abcdef", t & "fg_dark", "#000001")
        ' With no token there is no user, so the default skin applies without dark mode.
        ' theme-color reads fg and not fg_dark.
        Assert.Null(GlobalVars.ConfToken)
        Assert.Equal("a {" & vbLf & "  color: #abcdef;" & vbLf & "}" & vbLf, Compile("a { color: theme-color(" & t & "fg) }"))
    End Sub

    <Fact>
    Public Sub UnknownVariableGivesBlackAndZero()
        Dim t As String = Tag()
        SignIn(NewUserWithSkin(t, "dark"))
        ' Only the dark variable exists, with no plain one. The expected #000000 shows that the
        ' dark name alone is not found, and the undefined size gives 0.
        AddVariables(t, t & "only_dark", "#123456")
        Assert.Equal("a {" & vbLf & "  color: #000000;" & vbLf & "  width: 0;" & vbLf & "}" & vbLf,
                     Compile("a { color: theme-color(" & t & "only); width: theme-size(" & t & "none) }"))
    End Sub

    <Fact>
    Public Sub SizeKeepsItsUnitAndTakesPixelsWithoutOne()
        Dim t As String = Tag()
        ' Values with em or % keep their unit, while the bare 12 gets px added.
        AddVariables("default", t & "a", "1.5em", t & "b", "50%", t & "c", "12")
        Assert.Equal("a {" & vbLf & "  margin: 1.5em 50% 12px;" & vbLf & "}" & vbLf,
                     Compile("a { margin: theme-size(" & t & "a) theme-size(" & t & "b) theme-size(" & t & "c) }"))
    End Sub

    <Fact>
    Public Sub TheBaseSkinStyleSheetCompilesFromTheSkinVariables()
        MyCache.RemoveItem("Skins")
        Dim skin As OBRIVIA.Environment.Skin = GlobalVars.Skins("default")
        ' Single() requires the skin to list exactly one CSS file. Substring(2) drops the first
        ' two characters of its stored name, so the name combines with the base directory.
        Dim less As String = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, skin.CssFiles.Single().FileName.Substring(2)))
        ' With the virtual path "/", resolved URLs carry no prefix, as the header.svg check shows.
        Dim css As String = CompileUnder("/", Nothing, less)
        Assert.Contains("  color: " & skin.Variables("text").VarValue & ";", css)
        Assert.Contains("  font-size: " & skin.Variables("font-size").VarValue & ";", css)
        Assert.Contains("url(/Skins/default/header.svg)", css)
    End Sub

    <Fact>
    Public Sub UrlResolvesUnderTheVirtualDirectory()
        ' "~/" is placed under /shop, while a path that already starts with "/" stays as it is.
        Assert.Equal("a {" & vbLf & "  background: url(/shop/img/a.png);" & vbLf & "  cursor: url(/img/b.cur);" & vbLf & "}" & vbLf,
                     CompileUnder("/shop", Nothing, "a { background: resolve-url(""~/img/a.png""); cursor: resolve-url('/img/b.cur') }"))
    End Sub

End Class
