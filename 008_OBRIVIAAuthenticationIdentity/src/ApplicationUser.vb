Imports System.Security.Claims
Imports System.Threading.Tasks
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.EntityFramework
Imports OBRIVIA.Utilities

''' <summary>
''' Extends the Identity user record with profile fields and builds its cookie claims identity
''' through a given ApplicationUserManager. ApplicationDbContext is the Entity Framework store for
''' these users, opened on the ApplicationServices connection.
''' </summary>
Public Class ApplicationUser
    Inherits IdentityUser

    Public Property IPGroup As String
    Public Property Reference As String
    Public Property SubReference As String
    Public Property ProfileName As String
    Public Property Avatar As String
    Public Property Name As String
    Public Property SurName As String
    Public Property NickName As String
    Public Property RoleId As String
    Public Property CultureId As String
    Public Property MustChangePassword As Boolean


    Public Function GenerateUserIdentity(manager As ApplicationUserManager) As ClaimsIdentity
        Return manager.CreateIdentity(Me, DefaultAuthenticationTypes.ApplicationCookie)
    End Function


    Public Function GenerateUserIdentityAsync(manager As ApplicationUserManager) As Task(Of ClaimsIdentity)
        ' Wraps the synchronous result in a completed task, so the identity is built on the
        ' calling thread.
        Return Task.FromResult(GenerateUserIdentity(manager))
    End Function
End Class

Public Class ApplicationDbContext
    Inherits IdentityDbContext(Of ApplicationUser)

    Public Sub New()
        ' False skips the check that throws on the older Identity schema.
        MyBase.New(Constants.ApplicationServices, False)

    End Sub

    Public Shared Function Create() As ApplicationDbContext
        Return New ApplicationDbContext()

    End Function

End Class
