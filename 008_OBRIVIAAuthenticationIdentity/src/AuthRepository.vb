Imports Microsoft.AspNet.Identity.EntityFramework
Imports Microsoft.AspNet.Identity
''' <summary>
''' Wraps a UserManager over its own AuthContext. Each instance is meant for one use inside a Using
''' block, as in GrantResourceOwnerCredentials.
''' </summary>
Public Class AuthRepository
    Implements IDisposable

    Private _ctx As AuthContext
    Private _userManager As UserManager(Of IdentityUser)

    Public Sub New()
        _ctx = New AuthContext()
        ' The manager and its store share the single context created on the line above.
        _userManager = New UserManager(Of IdentityUser)(New UserStore(Of IdentityUser)(_ctx))
        _userManager.PasswordValidator = Utils.getPasswordValidator()
    End Sub

    Public Async Function FindUser(ByVal userName As String, ByVal password As String) As Task(Of IdentityUser)
        ' Returns Nothing when the user is missing or the password does not match.
        Return Await _userManager.FindAsync(userName, password)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposes the context first and the manager second.
        _ctx.Dispose()
        _userManager.Dispose()
    End Sub

End Class
