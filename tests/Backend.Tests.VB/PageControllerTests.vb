Imports System.Web.Mvc
Imports OBRIVIA.Controlers.UI
Imports OBRIVIA.User.Interface
Imports OBRIVIA.Web

''' <summary>The jobs of 010's page, navigation and menu controllers, called as the routes call them.</summary>
Public Class PageControllerTests
    Inherits SignedInTest

    Private Shared Function Tag() As String
        ' A marked random name starting with "u"; the tests build module names and node ids by
        ' appending to it.
        Return Database.Mark("u" & Guid.NewGuid().ToString("N").Substring(0, 8))
    End Function

    <Fact>
    Public Sub PageControllerGivesAPageAndSavesItsLayout()
        Dim t As String = Tag()
        ' The module t & "m" is placed in the page's left position at order 0.
        Database.Execute("INSERT INTO Modules (ModuleName, TypeId, Title) VALUES (@p0, 'html', 'M')", t & "m")
        Database.Execute("INSERT INTO Pages (PageName, PageType, InterfaceName, Title, Generic) VALUES (@p0, 'view', 'Default', 'P', 1)", t)
        Database.Execute("INSERT INTO PageModules (PageName, ModuleName, LayoutPositionId, ModuleOrder) VALUES (@p0, @p1, 'left', 0)", t, t & "m")
        SignIn()
        Dim c As New PageController()
        ' The page is asked for with the object name Customers, which it must carry back, along
        ' with the module placed in it.
        Dim page = Data(Of OBRIVIA.Environment.Page)(c.GetPageByName(t, "Customers", Nothing))
        Assert.Equal("Customers", page.ObjectName)
        Assert.True(page.Modules.ContainsKey(t & "m"))
        Dim moved As New OBRIVIA.UI.Page.ConfigModuleHelper With {.ModuleName = t & "m", .LayoutPositionId = "right", .ModuleOrder = 2}
        ' SavePageConfig must write the layout name "two" to Pages and the module's new position
        ' and order to PageModules.
        Assert.True(Data(Of Boolean)(c.SavePageConfig(t, "two", Nothing, {moved})))
        Assert.Equal("two", Database.Scalar("SELECT LayoutName FROM Pages WHERE PageName = @p0", t))
        Assert.Equal("right", Database.Scalar("SELECT LayoutPositionId FROM PageModules WHERE PageName = @p0", t))
        Assert.Equal(2, CInt(Database.Scalar("SELECT ModuleOrder FROM PageModules WHERE PageName = @p0", t)))
    End Sub

    <Fact>
    Public Sub NavigationControllerReadsMovesAndDeletesNodes()
        Dim t As String = Tag()
        ' Root t has two children: the action t & "a" at order 0 and the group t & "b" at order 1.
        Database.Execute("INSERT INTO NavigationNodes (NodeId, ParentNodeId, NodeOrder, Title, NodeType) VALUES (@p0, NULL, 0, 'Root', 'group'), (@p1, @p0, 0, 'A', 'action'), (@p2, @p0, 1, 'B', 'group')", t, t & "a", t & "b")
        SignIn()
        Dim c As New NavigationController()
        Dim nodes = Data(Of UserNavigateNodes.NavigationNodes)(c.GetNodesById(t, False))
        Assert.True(nodes.Contains(t & "a"))
        ' RelocateNode takes the node, the new parent and the position; A moves under B at
        ' position 0.
        Assert.True(Data(Of Boolean)(c.RelocateNode(t & "a", t & "b", "0")))
        Assert.Equal(t & "b", Database.Scalar("SELECT ParentNodeId FROM NavigationNodes WHERE NodeId = @p0", t & "a"))
        ' Deleting the root also removes its children, so no node id starting with t remains.
        Assert.True(Data(Of Boolean)(c.DeleteNode(t)))
        Assert.Equal(0L, CLng(Database.Scalar("SELECT COUNT(*) FROM NavigationNodes WHERE NodeId LIKE CONCAT(@p0, '%')", t)))
    End Sub

    <Fact>
    Public Sub AnAutoNodeGivesEachGeneratedBranchItsChildren()
        Dim t As String = Tag()
        ' The SQL yields two groups under t and one action under each group; the generated rows
        ' name t as parent, not the auto node.
        Dim tree As String = String.Format("SELECT '{0}1' AS NodeId, '{0}' AS ParentNodeId, 'One' AS Title, 'group' AS NodeType, 'ApplicationServices' AS SQLConStringId UNION ALL SELECT '{0}2', '{0}', 'Two', 'group', 'ApplicationServices' UNION ALL SELECT '{0}1c', '{0}1', 'A', 'action', 'ApplicationServices' UNION ALL SELECT '{0}2c', '{0}2', 'B', 'action', 'ApplicationServices'", t)
        ' Only the auto node t & "x" carries the SQL and its connection id; the root leaves both
        ' NULL.
        Database.Execute("INSERT INTO NavigationNodes (NodeId, ParentNodeId, NodeOrder, Title, NodeType, SQLSentence, SQLConStringId) VALUES (@p0, NULL, 0, 'Root', 'group', NULL, NULL), (@p1, @p0, 0, 'Auto', 'auto', @p2, 'ApplicationServices')", t, t & "x", tree)
        SignIn()
        Dim nodes = Data(Of UserNavigateNodes.NavigationNodes)(New NavigationController().GetNodesById(t, False))
        ' Each generated group must receive only its own child from the SQL rows.
        Assert.True(nodes(t & "1").ChildNodes.Contains(t & "1c"))
        Assert.True(nodes(t & "2").ChildNodes.Contains(t & "2c"))
    End Sub

    <Fact>
    Public Sub MenuManagerControllerAddsMovesAndDeletesTheMenusOfAnApplication()
        Dim t As String = Tag()
        Database.Execute("INSERT INTO NavigationNodes (NodeId, ParentNodeId, NodeOrder, Title, NodeType) VALUES (@p0, NULL, 0, 'Root', 'group'), (@p1, @p0, 0, 'A', 'group')", t, t & "a")
        ' The interface's MainNavigateId is the root t, which already has child A at order 0.
        Database.Execute("INSERT INTO UserInterfaces (InterfaceName, MainNavigateId) VALUES (@p0, @p0)", t)
        SignIn()
        Dim c As New MenuManagerController()
        Dim added As String = Data(Of String)(c.AddNew(t))
        ' The added menu goes after A, so its NodeOrder is 1.
        Assert.Equal(1, CInt(Database.Scalar("SELECT NodeOrder FROM NavigationNodes WHERE NodeId = @p0", added)))
        Dim menus = Data(Of UserNavigateNodes.NavigationNodes)(c.GetAppMenus(t))
        Assert.True(menus.Contains(added))
        ' RelocateMenu takes the menu, then the position, then the new parent, which is a
        ' different order from RelocateNode.
        Assert.True(Data(Of Boolean)(c.RelocateMenu(added, "0", t & "a")))
        Assert.Equal(t & "a", Database.Scalar("SELECT ParentNodeId FROM NavigationNodes WHERE NodeId = @p0", added))
        ' Deleting the interface's root menu must also remove the menu added under it.
        Assert.True(Data(Of Boolean)(c.DeleteMenu(t)))
        Assert.Equal(0L, CLng(Database.Scalar("SELECT COUNT(*) FROM NavigationNodes WHERE NodeId IN (@p0, @p1)", t, added)))
    End Sub

End Class
