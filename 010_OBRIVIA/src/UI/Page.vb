Imports OBRIVIA.Data
Imports OBRIVIA.Environment
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Objects
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>Pages, their modules and help as the page controller serves them to the signed-in user, and the page designer's save.</summary>
    Public NotInheritable Class Page

        Private Sub New()
        End Sub

        ''' <summary>Where the page designer places one module of the page.</summary>
        Public Class ConfigModuleHelper
            Public Property ModuleName As String
            Public Property LayoutPositionId As String
            Public Property ModuleOrder As Integer
        End Class

        ''' <summary>The page PageName (Nothing when the user may not see it); a page made for every object takes ObjectName.</summary>
        Public Shared Function GetPageByName(ByVal PageName As String, ByVal ObjectName As String, ByVal ObjectWhere As String) As Environment.Page
            Dim p As Environment.Page = GlobalVars.ConfToken.EnvironmentSettings.GetPage(PageName)
            If p IsNot Nothing AndAlso (p.Generic OrElse Util.IsBlank(p.ObjectName)) AndAlso Not Util.IsBlank(ObjectName) Then p.ObjectName = ObjectName
            Return p
        End Function

        ''' <summary>The modules placed on the page PageName, for the module manager.</summary>
        Public Shared Function GetModuleManagerModules(ByVal PageName As String) As PageModules
            Dim p As Environment.Page = GlobalVars.ConfToken.EnvironmentSettings.GetPage(PageName)
            Return If(p Is Nothing, New PageModules, p.Modules)
        End Function

        ''' <summary>The help page HelpId.</summary>
        Public Shared Function GetHelpById(ByVal HelpId As String) As HelpPage
            Return GlobalVars.ConfToken.EnvironmentSettings.GetHelpPage(HelpId)
        End Function

        ''' <summary>The page of type StrType that shows ObjectName in the user's interface; a clone opens in the edit page.</summary>
        Public Shared Function GetPageByObject(ByVal StrType As String, ByVal ObjectName As String, ByVal ObjectWhere As String, ByVal IsClone As Boolean) As Environment.Page
            Dim us As Security.UserSecurityConfig = GlobalVars.ConfToken.UserSecurity
            Dim type As ePageType = If(IsClone, ePageType.Edit, CType(StringEnum.Parse(GetType(ePageType), StrType, True), ePageType))
            Return GlobalVars.ConfToken.EnvironmentSettings.FindPage(type, ObjectName, Nothing, us.Profile.ActiveInterface.InterfaceName, us)
        End Function

        ''' <summary>The key values of the record ObjectWhere of ObjectName, that a page of type StrType opened from it starts with.</summary>
        Public Shared Function GetPageObjectDefaults(ByVal StrType As String, ByVal ObjectName As String, ByVal ObjectWhere As String) As BaseCollection
            Return New EntityObject(ObjectName, ObjectWhere, GlobalVars.ConfToken).KeyCollection
        End Function

        ''' <summary>The modules of the tab module ModuleName.</summary>
        Public Shared Function GetPageTabModules(ByVal ObjectName As String, ByVal ObjectWhere As String, ByVal ModuleName As String) As PageModules
            Dim t As Configuration.Tokens.ConfToken = GlobalVars.ConfToken
            Return Pages.LoadPageTabModules(t.ConfConnString, t.ConfDBType, ModuleName, t.UserSecurity)
        End Function

        ''' <summary>Saves the page designer's layout of PageName: its layout and object, and each module's position and order.</summary>
        Public Shared Function SavePageConfig(ByVal PageName As String, ByVal LayoutName As String, ByVal ObjectName As String, ByVal Modules As ConfigModuleHelper()) As Boolean
            Dim dm As New DataManager(Global.Resources.StringTable.CachedText23(), False, Nothing)
            Try
                dm.BeginTrans()
                dm.ExecuteSql("UPDATE Pages p SET p.LayoutName = @LayoutName, p.ObjectName = NULLIF(@ObjectName, '') WHERE p.PageName = @PageName",
                              New List(Of System.Data.Common.DbParameter) From {dm.Parameter("@LayoutName", LayoutName), dm.Parameter("@ObjectName", ObjectName), dm.Parameter("@PageName", PageName)})
                If dm.LastException IsNot Nothing Then Throw New LocalizedException(dm.LastException)
                For Each m As ConfigModuleHelper In If(Modules, {})
                    dm.ExecuteSql("UPDATE PageModules pm SET pm.LayoutPositionId = @LayoutPositionId, pm.ModuleOrder = @ModuleOrder WHERE pm.PageName = @PageName AND pm.ModuleName = @ModuleName",
                                  New List(Of System.Data.Common.DbParameter) From {dm.Parameter("@LayoutPositionId", m.LayoutPositionId), dm.Parameter("@ModuleOrder", m.ModuleOrder), dm.Parameter("@PageName", PageName), dm.Parameter("@ModuleName", m.ModuleName)})
                    If dm.LastException IsNot Nothing Then Throw New LocalizedException(dm.LastException)
                Next
                dm.CommitTrans()
                Return True
            Catch
                dm.RollbackTrans()
                Throw
            Finally
                dm.Close()
            End Try
        End Function

        ''' <summary>The signed-in user's latest unexpired access token for the outside application AppName (Nothing when none).</summary>
        Public Shared Function GetExternalAuth(ByVal AppName As String) As BaseCollection
            Dim dm As New DataManager(Global.Resources.StringTable.CachedText23(), False, Nothing)
            Try
                Dim dt As DataTable = dm.DataTable("SELECT t.AppName, t.TokenType, t.AccessToken, t.ExpiryDate FROM AspNetUsers_Tokens t WHERE t.UserId = @UserId AND t.AppName = @AppName AND t.ExpiryDate > NOW() ORDER BY t.InsertedDate DESC, t.Id DESC LIMIT 1",
                                                   New List(Of System.Data.Common.DbParameter) From {dm.Parameter("@UserId", GlobalVars.ConfToken.UserSecurity.UserId), dm.Parameter("@AppName", AppName)})
                If dm.LastException IsNot Nothing Then Throw New LocalizedException(dm.LastException)
                If dt.Rows.Count = 0 Then Return Nothing
                Dim row As New BaseCollection
                For Each c As DataColumn In dt.Columns
                    row.Add(c.ColumnName, dt.Rows(0)(c))
                Next
                Return row
            Finally
                dm.Close()
            End Try
        End Function

    End Class

End Namespace
