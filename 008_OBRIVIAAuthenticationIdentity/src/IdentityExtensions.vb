Imports Microsoft.AspNet.Identity.Owin
Imports OBRIVIA.Utilities
Imports System.Web
Imports System.Security.Principal
Imports System.Runtime.CompilerServices
Imports OBRIVIA.Utilities.General.Util
Imports Microsoft.AspNet.Identity

''' <summary>
''' Extension getters that read profile fields of the signed-in user from the store on each call.
''' Each lookup goes through the ApplicationUserManager of the current HttpContext's OWIN context,
''' so these getters need an active web request. A user is found by the id claim first, and by name
''' when that lookup fails. GetCultureId alone catches errors and falls back to a default culture,
''' and GetCleanCultureId post-processes its result.
''' </summary>
Public Module IdentityExtensions

#Region "User"

    <Extension()>
    Public Function GetAvatar(user As IIdentity) As String
        ' When neither the id nor the name finds a user, MyUser stays Nothing and reading Avatar
        ' throws. The same holds for the other getters that read a user, except GetCultureId.
        Dim MyUser As ApplicationUser = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)().FindById(user.GetUserId())
        If MyUser Is Nothing Then
            MyUser = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)().FindByName(user.Name)
        End If
        Return MyUser.Avatar
    End Function

    <Extension()>
    Public Function GetIpGroup(user As IIdentity) As String
        Dim MyUser As ApplicationUser = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)().FindById(user.GetUserId())
        If MyUser Is Nothing Then
            MyUser = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)().FindByName(user.Name)
        End If
        Return MyUser.IPGroup
    End Function

    <Extension()>
    Public Function GetReference(user As IIdentity) As String
        Dim MyUser As ApplicationUser = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)().FindById(user.GetUserId())
        If MyUser Is Nothing Then
            MyUser = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)().FindByName(user.Name)
        End If
        Return MyUser.Reference
    End Function

    <Extension()>
    Public Function GetSubReference(user As IIdentity) As String
        Dim MyUser As ApplicationUser = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)().FindById(user.GetUserId())
        If MyUser Is Nothing Then
            MyUser = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)().FindByName(user.Name)
        End If
        Return MyUser.SubReference
    End Function

    <Extension()>
    Public Function GetProfileName(user As IIdentity) As String
        Dim MyUser As ApplicationUser = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)().FindById(user.GetUserId())
        If MyUser Is Nothing Then
            MyUser = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)().FindByName(user.Name)
        End If
        Return MyUser.ProfileName
    End Function
    <Extension()>
    Public Function GetEmail(user As IIdentity) As String
        Dim MyUser As ApplicationUser = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)().FindById(user.GetUserId())
        If MyUser Is Nothing Then
            MyUser = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)().FindByName(user.Name)
        End If
        Return MyUser.Email
    End Function
    <Extension()>
    Public Function GetId(user As IIdentity) As String
        ' Reads the id claim only, with no store lookup.
        Return user.GetUserId()
    End Function
    <Extension()>
    Public Function RoleId(user As IIdentity) As String
        Dim MyUser As ApplicationUser = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)().FindById(user.GetUserId())
        If MyUser Is Nothing Then
            MyUser = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)().FindByName(user.Name)
        End If
        Return MyUser.RoleId
    End Function
    <Extension()>
    Public Function GetCultureId(user As IIdentity) As String
        ' This default is returned whenever no user or culture is found, and whenever anything
        ' inside the Try fails.
        Dim lDefault As String = Constants.DefaultCulture
        Try
            Dim MyUser As ApplicationUser
            ' An anonymous caller (no identity, or an empty name) gets the administrator account's
            ' culture when the multi-tenant setting equals Constants.false, compared lower-cased.
            ' If the setting is absent or different, the id/name lookup runs instead, and a
            ' Nothing user makes GetUserId throw, which the Catch turns into the default.
            If (user Is Nothing OrElse user.Name = "") AndAlso Config.AppSettings.Contains(Constants.Application_MultiTenant) = True AndAlso Config.AppSettings(Constants.Application_MultiTenant).Value.ToString.ToLower = Constants.false Then
                MyUser = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)().FindByName(Constants.Administrator_Username)
            Else
                MyUser = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)().FindById(user.GetUserId())
                If MyUser Is Nothing Then
                    MyUser = HttpContext.Current.GetOwinContext().GetUserManager(Of ApplicationUserManager)().FindByName(user.Name)
                End If
            End If
            ' A found user whose CultureId is Nothing also gets the default.
            If MyUser Is Nothing = False AndAlso MyUser.CultureId Is Nothing = False Then
                Return MyUser.CultureId
            End If

            Return lDefault
        Catch ex As Exception
            Return lDefault
        End Try
    End Function
    <Extension()>
    Public Function GetCleanCultureId(user As IIdentity) As String
        ' Removes every occurrence of the string-table entry from the culture id, and relies on
        ' GetCultureId returning a string.
        Return user.GetCultureId().Replace(Global.Common.StringTable.GetEntry62(), "")
    End Function
#End Region

End Module
