Imports OBRIVIA.User.Interface
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>The navigation tree of the signed-in user's active interface, as the navigation controller shows and edits it.</summary>
    Public NotInheritable Class Navigation

        Private Sub New()
        End Sub

        Private Shared ReadOnly Property ActiveInterface As UserNavigateNodes.UserInterface
            Get
                Return GlobalVars.ConfToken.UserSecurity.Profile.ActiveInterface
            End Get
        End Property

        ''' <summary>The main (top) navigation nodes of the interface, loaded with the user's profile.</summary>
        Public Shared Function GetMainNodes() As UserNavigateNodes.NavigationNodes
            Return ActiveInterface.MainNavigationNodes
        End Function

        ''' <summary>The side navigation nodes of the interface, loaded with the user's profile.</summary>
        Public Shared Function GetNavNodes() As UserNavigateNodes.NavigationNodes
            Return ActiveInterface.NavigationNodes
        End Function

        ''' <summary>The nodes below ParentId that the user may see; HideAutoSQLNodes shows auto nodes without running their SQL.</summary>
        Public Shared Function GetNodesById(ByVal ParentId As String, ByVal HideAutoSQLNodes As Boolean) As UserNavigateNodes.NavigationNodes
            Return ActiveInterface.GetNodes(ParentId, GlobalVars.ConfToken.UserSecurity, False, HideAutoSQLNodes)
        End Function

        ''' <summary>The areas directly under ParentId.</summary>
        Public Shared Function GetAreaNode(ByVal ParentId As String) As UserNavigateNodes.NavigationNodes
            Return ActiveInterface.GetAreaNodes(ParentId)
        End Function

        ''' <summary>The process nodes below AreaId, of the object Source and opening in Target (a blank one matches any).</summary>
        Public Shared Function GetProcessesNodes(ByVal AreaId As String, ByVal Source As String, ByVal Target As String) As UserNavigateNodes.NavigationNodes
            Dim found As New UserNavigateNodes.NavigationNodes
            AddProcessNodes(GetNodesById(AreaId, True), Source, Target, found)
            Return found
        End Function

        Private Shared Sub AddProcessNodes(ByVal nodes As UserNavigateNodes.NavigationNodes, ByVal Source As String, ByVal Target As String, ByVal found As UserNavigateNodes.NavigationNodes)
            For Each node As UserNavigateNodes.NavigationNode In nodes.Values
                If node.Type = UserNavigateNodes.eNodeType.ProcessLink AndAlso (Util.IsBlank(Source) OrElse String.Equals(node.ObjectName, Source, StringComparison.OrdinalIgnoreCase)) _
                   AndAlso (Util.IsBlank(Target) OrElse String.Equals(node.TargetId, Target, StringComparison.OrdinalIgnoreCase)) Then found.Add(node)
                AddProcessNodes(node.ChildNodes, Source, Target, found)
            Next
        End Sub

        ''' <summary>Deletes the node with the nodes below it and reloads the user's trees.</summary>
        Public Shared Function DeleteNode(ByVal NodeId As String) As Boolean
            Return ActiveInterface.deleteNode(GlobalVars.ConfToken.UserSecurity, NodeId)
        End Function

        ''' <summary>Moves node Id under ParentId at position Order and reloads the user's trees.</summary>
        Public Shared Function RelocateNode(ByVal Id As String, ByVal ParentId As String, ByVal Order As String) As Boolean
            Return ActiveInterface.relocateNode(GlobalVars.ConfToken.UserSecurity, Id, ParentId, CInt(Order))
        End Function

        ''' <summary>Reloads the main and side trees of the interface from the database.</summary>
        Public Shared Function RefreshNodes() As Boolean
            Return ActiveInterface.refreshNodes(GlobalVars.ConfToken.UserSecurity)
        End Function

    End Class

End Namespace
