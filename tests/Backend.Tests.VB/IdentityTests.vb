Imports System.Net
Imports System.Net.Http
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.Owin
Imports Microsoft.Owin
Imports Microsoft.Owin.Hosting
Imports Newtonsoft.Json.Linq
Imports OBRIVIA.Authentication.Identity

Public Class IdentityTests
    Inherits ProgramTest

    ''' <summary>
    ''' Each call builds a fresh manager and gives it HostProtection as its data protection
    ''' provider.
    ''' </summary>
    Private Shared Function Manager() As ApplicationUserManager
        Return ApplicationUserManager.Create(New IdentityFactoryOptions(Of ApplicationUserManager) With {.DataProtectionProvider = New HostProtection()})
    End Function

    ''' <summary>A user of its own for each test, with a known password.</summary>
    Private Shared Function NewUser(manager As ApplicationUserManager, Optional listed As Boolean = True) As ApplicationUser
        ' Random names and ids keep each test's user apart from every other.
        Dim name As String = Database.Mark("u" & Guid.NewGuid().ToString("N").Substring(0, 12))
        Dim user As New ApplicationUser With {.Id = Database.Mark(Guid.NewGuid().ToString()), .UserName = name, .Email = name & "@example.org", .CultureId = "es-ES"}
        ' Creation must satisfy the password validator, so the known password has to meet the
        ' configured rules.
        Dim result As IdentityResult = manager.Create(user, "Secret#1")
        Assert.True(result.Succeeded, String.Join(" ", result.Errors))
        ' Only a listed user gets a row in Users. The token test shows that a user without one is
        ' refused the password grant.
        If listed Then Database.Execute("INSERT INTO Users (UserName) VALUES (@p0)", name)
        Return user
    End Function

    <Fact>
    Public Sub PasswordSignInSucceedsByNameAndByEmail()
        Dim users As ApplicationUserManager = Manager()
        Dim user As ApplicationUser = NewUser(users)
        ' A new OwinContext supplies an empty authentication manager, so only the user manager
        ' decides the results.
        Dim signIn As New ApplicationSignInManager(users, New OwinContext().Authentication)
        Assert.Equal(SignInStatus.Success, signIn.PasswordSignIn(user.UserName, "Secret#1", False, True))
        ' Signing in with the email succeeds as well as with the user name.
        Assert.Equal(SignInStatus.Success, signIn.PasswordSignIn(user.Email, "Secret#1", False, True))
        Assert.Equal(SignInStatus.Failure, signIn.PasswordSignIn("nobody", "Secret#1", False, True))
    End Sub

    <Fact>
    Public Sub WrongPasswordsLockTheUserOut()
        Dim users As ApplicationUserManager = Manager()
        Dim user As ApplicationUser = NewUser(users)
        Dim signIn As New ApplicationSignInManager(users, New OwinContext().Authentication)
        ' With lockout enabled, four wrong passwords return Failure and the fifth returns
        ' LockedOut, so lockout starts at the fifth failed attempt.
        For i As Integer = 1 To 4
            Assert.Equal(SignInStatus.Failure, signIn.PasswordSignIn(user.UserName, "Wrong#1", False, True))
        Next
        Assert.Equal(SignInStatus.LockedOut, signIn.PasswordSignIn(user.UserName, "Wrong#1", False, True))
        ' While the user is locked out, even the right password is refused.
        Assert.Equal(SignInStatus.LockedOut, signIn.PasswordSignIn(user.UserName, "Secret#1", False, True))
    End Sub

    <Fact>
    Public Sub PasswordRulesComeFromTheirTable()
        ' The required length comes from the rules table as 6, so the 4-character password below
        ' must be rejected.
        Assert.Equal(6, Utils.getPasswordValidator().RequiredLength)
        Dim result As IdentityResult = Manager().Create(New ApplicationUser With {.UserName = "short" & Guid.NewGuid().ToString("N").Substring(0, 8), .Email = Guid.NewGuid().ToString("N") & "@example.org"}, "aB#1")
        Assert.False(result.Succeeded)
    End Sub

    <Fact>
    Public Sub TokenEndpointGrantsRefreshesAndRefuses()
        Dim users As ApplicationUserManager = Manager()
        Dim user As ApplicationUser = NewUser(users)
        Dim unlisted As ApplicationUser = NewUser(users, False)
        Const url As String = "http://127.0.0.1:18508"
        ' A self-hosted OWIN app is started with HostProtection registered before ConfigureAuth
        ' runs, so the configuration finds that provider.
        Using WebApp.Start(url, Sub(app)
                                    Microsoft.Owin.Security.DataProtection.AppBuilderExtensions.SetDataProtectionProvider(app, New HostProtection())
                                    Startup.ConfigureAuth(app)
                                End Sub)
            Using client As New HttpClient()
                ' %23 is the URL-encoded '#', so the form carries the password Secret#1.
                Dim granted As HttpResponseMessage = Post(client, url, "grant_type=password&username=" & user.UserName & "&password=Secret%231")
                Dim text As String = granted.Content.ReadAsStringAsync().Result
                Assert.True(granted.StatusCode = HttpStatusCode.OK, granted.StatusCode & " " & text)
                Dim body As JObject = JObject.Parse(text)
                Assert.False(String.IsNullOrEmpty(CStr(body("access_token"))))
                ' The refresh token that was granted must be stored exactly once for this user.
                Assert.Equal(1, CInt(Database.Scalar("SELECT COUNT(*) FROM AspNetUsers_Tokens WHERE UserId = @p0 AND RefreshToken = @p1", user.Id, CStr(body("refresh_token")))))
                ' The cached entry is cleared before Items is read, so the check sees the row just
                ' written rather than an earlier cached list.
                OBRIVIA.Caching.MyCache.RemoveItem("AspNetUsers_Tokens")
                Assert.Contains(AspNetUsers_Tokens.Items, Function(stored) stored.AccessToken = CStr(body("access_token")))

                Dim refreshed As HttpResponseMessage = Post(client, url, "grant_type=refresh_token&refresh_token=" & CStr(body("refresh_token")))
                Assert.Equal(HttpStatusCode.OK, refreshed.StatusCode)
                Assert.False(String.IsNullOrEmpty(CStr(JObject.Parse(refreshed.Content.ReadAsStringAsync().Result)("access_token"))))

                ' The client credentials grant checks client_secret against the Password column
                ' set here.
                Database.Execute("UPDATE Users SET Password = 'Pass-1' WHERE UserName = @p0", user.UserName)
                Assert.Equal(HttpStatusCode.OK, Post(client, url, "grant_type=client_credentials&silent=1&scope=read&client_id=" & user.UserName & "&client_secret=Pass-1").StatusCode)
                ' A secret that differs only in letter case is refused, so the comparison is
                ' case-sensitive.
                Assert.Equal(HttpStatusCode.BadRequest, Post(client, url, "grant_type=client_credentials&silent=1&client_id=" & user.UserName & "&client_secret=PASS-1").StatusCode)
                Assert.Equal(HttpStatusCode.BadRequest, Post(client, url, "grant_type=password&username=" & user.UserName & "&password=Wrong%231").StatusCode)
                ' The unlisted user is refused even with the right password.
                Assert.Equal(HttpStatusCode.BadRequest, Post(client, url, "grant_type=password&username=" & unlisted.UserName & "&password=Secret%231").StatusCode)
            End Using
            ' Redirects are turned off so a redirect status stays visible to the assertions.
            Using client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
                Dim authorize As String = url & "/api/Account/Authorize?response_type=code&client_id=cms&redirect_uri="
                ' A redirect_uri on the loopback host is accepted with a redirect, while one on an
                ' outside host is not.
                Assert.Equal(HttpStatusCode.Redirect, client.GetAsync(authorize & "http://127.0.0.1/cb").Result.StatusCode)
                Assert.NotEqual(HttpStatusCode.Redirect, client.GetAsync(authorize & "http://example.org/cb").Result.StatusCode)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ConfirmationLinkWithoutARequestPointsAtTheAddinSite()
        ' With no request, the link uses the default app address. "a+b" is encoded as a%2b in the
        ' code and "u 1" as u+1 in userId.
        Assert.Equal("http://127.0.0.1:8080/app/Account/Confirm?code=a%2bb&userId=u+1", IdentityHelper.GetUserConfirmationRedirectUrl("a+b", "u 1", Nothing))
    End Sub

    Private Shared Function Post(client As HttpClient, url As String, form As String) As HttpResponseMessage
        ' Every grant is posted to /Token as a form-urlencoded body.
        Return client.PostAsync(url & "/Token", New StringContent(form, System.Text.Encoding.UTF8, "application/x-www-form-urlencoded")).Result
    End Function

End Class
