Imports OBRIVIA.Data
Imports OBRIVIA.Exceptions
Imports OBRIVIA.User.Interface
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>The menu editor of an application (a user interface): its menus are the navigation nodes under the interface's main node.</summary>
    Public NotInheritable Class MenuManager

        Private Sub New()
        End Sub

        ''' <summary>The menu tree of the interface AppName (auto nodes without running their SQL); empty when it has no main node.</summary>
        Public Shared Function GetMenus(ByVal AppName As String) As UserNavigateNodes.NavigationNodes
            Dim dm As New DataManager(Global.Resources.StringTable.CachedText23(), False, Nothing)
            Dim root As Object
            Try
                root = dm.GetValue("SELECT i.MainNavigateId FROM UserInterfaces i WHERE i.InterfaceName = @AppName", New List(Of System.Data.Common.DbParameter) From {dm.Parameter("@AppName", AppName)})
                If dm.LastException IsNot Nothing Then Throw New LocalizedException(dm.LastException)
            Finally
                dm.Close()
            End Try
            If Util.IsBlank(root) Then Return New UserNavigateNodes.NavigationNodes
            Return Navigation.GetNodesById(root.ToString, True)
        End Function

        ''' <summary>Adds a new, empty menu (a group node) at the end of the interface AppName's main node; gives its id, Nothing when the interface has no main node.</summary>
        Public Shared Function AddMenu(ByVal AppName As String) As String
            Dim dm As New DataManager(Global.Resources.StringTable.CachedText23(), False, Nothing)
            Dim nodeId As String = Guid.NewGuid().ToString()
            Try
                Dim added As Integer = dm.ExecuteSql("INSERT INTO NavigationNodes (NodeId, ParentNodeId, NodeOrder, NodeType) " &
                    "SELECT @NodeId, i.MainNavigateId, COALESCE((SELECT MAX(n.NodeOrder) + 1 FROM NavigationNodes n WHERE n.ParentNodeId = i.MainNavigateId), 0), 'group' " &
                    "FROM UserInterfaces i WHERE i.InterfaceName = @AppName AND i.MainNavigateId IS NOT NULL",
                    New List(Of System.Data.Common.DbParameter) From {dm.Parameter("@NodeId", nodeId), dm.Parameter("@AppName", AppName)})
                If dm.LastException IsNot Nothing Then Throw New LocalizedException(dm.LastException)
                If added = 0 Then Return Nothing
            Finally
                dm.Close()
            End Try
            Navigation.RefreshNodes()
            Return nodeId
        End Function

        ''' <summary>Deletes the menu MenuId with everything below it.</summary>
        Public Shared Function DeleteMenu(ByVal MenuId As String) As Boolean
            Return Navigation.DeleteNode(MenuId)
        End Function

        ''' <summary>Moves the menu Id under ParentId at position Order.</summary>
        Public Shared Function RelocateMenu(ByVal Id As String, ByVal Order As String, ByVal ParentId As String) As Boolean
            Return Navigation.RelocateNode(Id, ParentId, Order)
        End Function

    End Class

End Namespace
