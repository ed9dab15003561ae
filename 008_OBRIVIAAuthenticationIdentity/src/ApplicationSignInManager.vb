Imports System.Xml, System.Xml.Schema
Imports OBRIVIA.Utilities
Imports OBRIVIA.Web
Imports System.DirectoryServices.AccountManagement
Imports OBRIVIA.Utilities.General.Util
Imports OBRIVIA.Utilities.General.Security
Imports System.Web
Imports OBRIVIA.Web.HttpContextManager
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.Owin
Imports Microsoft.Owin.Security

''' <summary>
''' Signs users in by one of several routes, chosen from the shape of the credentials. A non-blank
''' bearer string picks token sign-in; otherwise GetLoginType inspects the user name and password.
''' Email addresses and plain names go through ASP.NET Identity's password check, and domain names
''' go through Active Directory or the current Windows identity. Each non-password route ends in a
''' direct SignIn of the Identity user found by name. Create builds one instance per OWIN context,
''' and CreateUserIdentityAsync turns a user into the claims identity used for the cookie.
''' </summary>
Public Class ApplicationSignInManager
    Inherits SignInManager(Of ApplicationUser, String)

    ''' <summary>
    ''' These are the routes PasswordSignIn can take. GetLoginType yields Net_User, Net_Email, LDAP
    ''' or LDAP_Direct, and Bearer_Token comes only from a non-blank bearer argument.
    ''' </summary>
    Public Enum LoginType
        Net_User
        Net_Email
        SQL_User
        LDAP
        LDAP_Direct
        Bearer_Token
    End Enum

    Public Sub New(ByVal userManager As ApplicationUserManager, ByVal authenticationManager As IAuthenticationManager)
        MyBase.New(userManager, authenticationManager)
    End Sub

    ''' <summary>
    ''' The constructor takes an ApplicationUserManager, which is the type this cast expects back
    ''' from MyBase.UserManager.
    ''' </summary>
    Public Overrides Function CreateUserIdentityAsync(ByVal user As ApplicationUser) As Threading.Tasks.Task(Of System.Security.Claims.ClaimsIdentity)
        Return user.GenerateUserIdentityAsync(CType(MyBase.UserManager, ApplicationUserManager))
    End Function

    ''' <summary>
    ''' An ApplicationUserManager must already be registered in the same OWIN context, because
    ''' GetUserManager reads it from there.
    ''' </summary>
    Public Shared Function Create(ByVal options As IdentityFactoryOptions(Of ApplicationSignInManager), ByVal context As Microsoft.Owin.IOwinContext) As ApplicationSignInManager
        Return New ApplicationSignInManager(context.GetUserManager(Of ApplicationUserManager)(), context.Authentication)
    End Function

    ''' <summary>
    ''' Forwards to the bearer overload with an empty bearer string.
    ''' </summary>
    Public Overloads Function PasswordSignIn(ByVal userName As String, ByVal password As String, ByVal isPersistent As Boolean, ByVal shouldLockout As Boolean) As SignInStatus
        Return PasswordSignIn(userName, password, isPersistent, shouldLockout, "")
    End Function

    Public Overloads Function PasswordSignIn(ByVal userName As String, ByVal password As String, ByVal isPersistent As Boolean, ByVal shouldLockout As Boolean, ByVal bearer As String) As SignInStatus

        Dim lResult As SignInStatus
        Dim lLoginUser As String = userName
        Dim lLoginManager As ApplicationSignInManager.LoginType = LoginType.Net_User
        ' A bearer value wins over the name-based rules, so a name containing '@' or '\' still
        ' takes the token route when a bearer is given.
        If IsBlank(bearer) <> True Then
            lLoginManager = LoginType.Bearer_Token
        Else
            lLoginManager = GetLoginType(userName, password)
        End If

        Select Case lLoginManager
            Case ApplicationSignInManager.LoginType.Net_User
                lResult = Microsoft.AspNet.Identity.Owin.SignInManagerExtensions.PasswordSignIn(Of ApplicationUser, String)(Me, lLoginUser, password, isPersistent, shouldLockout)
            Case ApplicationSignInManager.LoginType.Net_Email
                ' The address is swapped for the stored user name because the password check looks
                ' users up by name; if no account has that email, the address itself is passed on
                ' as the name.
                Dim lAppUser As ApplicationUser = MyBase.UserManager.FindByEmail(lLoginUser)
                If lAppUser Is Nothing = False Then
                    lLoginUser = lAppUser.UserName
                End If
                lResult = Microsoft.AspNet.Identity.Owin.SignInManagerExtensions.PasswordSignIn(Of ApplicationUser, String)(Me, lLoginUser, password, isPersistent, shouldLockout)
            Case ApplicationSignInManager.LoginType.SQL_User
                lResult = SignInStatus.Failure
            Case ApplicationSignInManager.LoginType.Bearer_Token
                Dim lAppUser As ApplicationUser = MyBase.UserManager.FindByName(userName)
                If lAppUser Is Nothing Then
                    lResult = SignInStatus.Failure
                Else
                    ' Success on this route depends only on finding a user with that name. The
                    ' False argument leaves the browser unremembered for two-factor sign-in.
                    Microsoft.AspNet.Identity.Owin.SignInManagerExtensions.SignIn(Of ApplicationUser, String)(Me, lAppUser, isPersistent, False)
                    lResult = SignInStatus.Success
                End If
            Case ApplicationSignInManager.LoginType.LDAP_Direct
                If userName.ToLower = OBRIVIA.Utilities.General.Security.getWinowsIdentity(OBRIVIA.Web.HttpContextManager.Current.GetOwinContext().Authentication.User).Name.ToLower Then
                    Dim lAppUser As ApplicationUser = MyBase.UserManager.FindByName(userName)
                    If lAppUser Is Nothing Then
                        lResult = SignInStatus.Failure
                    Else
                        Microsoft.AspNet.Identity.Owin.SignInManagerExtensions.SignIn(Of ApplicationUser, String)(Me, lAppUser, isPersistent, False)
                        lResult = SignInStatus.Success
                    End If
                Else
                    lResult = SignInStatus.Failure
                End If
            Case ApplicationSignInManager.LoginType.LDAP
                Dim lDomain As String = userName.Substring(0, userName.IndexOf("\"))
                Dim lUserName As String = userName.Substring(userName.IndexOf("\") + 1)
                Dim lResultBoolean As Boolean = False
                ' The credentials are checked against that domain, and the PrincipalContext is
                ' disposed before the Identity lookup.
                Using lPrincipalContext As New PrincipalContext(ContextType.Domain, lDomain)
                    lResultBoolean = lPrincipalContext.ValidateCredentials(lUserName, password)
                End Using
                If lResultBoolean Then
                    Dim lAppUser As ApplicationUser = MyBase.UserManager.FindByName(userName)
                    If (lAppUser Is Nothing) Then
                        lResult = SignInStatus.Failure
                    Else
                        Microsoft.AspNet.Identity.Owin.SignInManagerExtensions.SignIn(Of ApplicationUser, String)(Me, lAppUser, isPersistent, False)
                        lResult = SignInStatus.Success
                    End If
                Else
                    lResult = SignInStatus.Failure
                End If
            Case Else
                lResult = SignInStatus.Failure
        End Select
        Return lResult
    End Function

#Region "Private Methods and Operators"
    ''' <summary>
    ''' '@' is checked before '\', so 'CORP\a@b' counts as an email login. A backslash name with a
    ''' blank password is compared with the current Windows identity instead of having a password
    ''' checked, and any other name counts as a plain user name.
    ''' </summary>
    Private Function GetLoginType(ByVal userName As String, ByVal userPassword As String) As ApplicationSignInManager.LoginType
        If userName.Contains("@") = True Then
            Return LoginType.Net_Email
        ElseIf userName.Contains("\") = True Then
            If IsBlank(userPassword) = True Then
                Return LoginType.LDAP_Direct
            Else
                Return LoginType.LDAP
            End If
        Else
            Return LoginType.Net_User
        End If
    End Function

#End Region

End Class
