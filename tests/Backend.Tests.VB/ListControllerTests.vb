Imports System.Web.Mvc
Imports OBRIVIA.Caching
Imports OBRIVIA.Controlers.UI
Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

''' <summary>The jobs of 010's list, view, kanban and timeline controllers, called as the routes call them.</summary>
Public Class ListControllerTests
    Inherits SignedInTest

    ''' <summary>An object (NewObject) with the rows b, a, c and the administrator signed in.</summary>
    Friend Shared Function NewList() As String
        Dim t As String = ObjectsTests.NewObject()
        ' The rows get Ids in insertion order, as the asserts below show: Id 1 is b, Id 2 is a and
        ' Id 3 is c.
        Database.Execute("INSERT INTO " & t & " (Name) VALUES ('b'), ('a'), ('c')")
        SignIn()
        Return t
    End Function

    Private Shared Function Names(rows As IEnumerable(Of BaseCollection)) As String
        ' The names are joined with commas; an empty set of rows gives "".
        Return String.Join(",", rows.Select(Function(r) r("Name").ToString()))
    End Function

    <Fact>
    Public Sub ListControllerPagesOrdersCountsFiltersAndFindsTheBag()
        Dim t As String = NewList()
        Dim c As New ListController()
        Dim order As New List(Of PropertyOrder) From {New PropertyOrder With {.PropertyName = "Name", .Asc = True}}
        ' The last argument, 2, limits the first page to two rows. Sorting Name ascending then
        ' gives "a,b".
        Dim first As Template = Data(Of Template)(c.GetList(t & "s", Nothing, Nothing, Nothing, 0, order, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, 2))
        Assert.Equal("a,b", Names(first.TableData))
        Assert.StartsWith("`Id` = '", first.TableData(0)("ObjectWhere").ToString())
        ' The query text of the first page is reused. Page 1 with size 2 skips a and b and leaves
        ' c, so pages are counted from 0.
        Assert.Equal("c", Names(Data(Of List(Of BaseCollection))(c.GetPageList(t & "s", first.TableSQL, 1, 2, False, Nothing, Nothing, Nothing))))
        ' The count ignores paging and covers all three rows.
        Assert.Equal(3, Data(Of Integer)(c.GetCount(t & "s", first.TableSQL, Nothing, Nothing, Nothing)))
        Dim byName As New OBRIVIA.filterHelper With {.ObjectName = t, .ObjectProperty = "Name", .ObjectPath = t, .Value = "c", .FilterType = "text"}
        ' The filter on Name = "c" is combined with the where clause. With "Id > 1" it finds c;
        ' with "Name = 'a'" both conditions cannot hold, so it returns nothing.
        Assert.Equal("c", Names(Data(Of Template)(c.GetSearch(t & "s", Nothing, Nothing, Nothing, 0, Nothing, "Id > 1", "filter", Nothing, {byName})).TableData))
        Assert.Equal("", Names(Data(Of Template)(c.GetSearch(t & "s", Nothing, Nothing, Nothing, 0, Nothing, "Name = 'a'", "filter", Nothing, {byName})).TableData))
        Assert.Equal("b", Names(Data(Of List(Of BaseCollection))(c.GetBagPage(t & "s", "Id = 1"))))
        Assert.NotNull(Data(Of SearchSettingsCollection)(c.LoadFilters(t & "s")))
    End Sub

    <Fact>
    Public Sub ViewControllerFillsTheTemplateWithTheRecord()
        Dim t As String = NewList()
        ' {Name} in the body is filled from the record. The cache entry is dropped so the new
        ' default template is read.
        Database.Execute("INSERT INTO ConfigObjectTemplates (ObjectName, TemplateId, TemplateType, Body, IsDefault) VALUES (@p0, 'card', 'view', '<b>{Name}</b>', 1)", t)
        MyCache.RemoveItem(OBRIVIA.Globalization.Localization.ObjectsConfigCacheKey)
        HttpContextManager.MockConfToken = GlobalVars.CreateConfToken("admin")
        ' Id 2 is row a, which gives "<b>a</b>" as the body.
        Dim tpl As Template = Data(Of Template)(New ViewController().GetViewTemplate(t, "Id = 2", Nothing, Nothing, Nothing))
        Assert.Equal("<b>a</b>", tpl.Body)
        Assert.True(tpl.IsDefault)
        Assert.Equal("a", tpl.Data("Name").Value)
    End Sub

    <Fact>
    Public Sub KanbanAndTimelineControllersLayTheRowsOutByTheModuleSettings()
        Dim t As String = NewList()
        Database.Execute("INSERT INTO KanbanSettings (SettingName, ColumnField, OrderField, PageSize) VALUES (@p0, 'Name', 'Id', 5)", t)
        Database.Execute("INSERT INTO TimelineSettings (SettingName, DateField, TitleField, Descrip) VALUES (@p0, 'Id', 'Name', 'By id')", t)
        Database.Execute("INSERT INTO Modules (ModuleName, TypeId, ObjectName, KanbanSettingsName, TimelineSettingName) VALUES (@p0, 'kanban', @p1, @p0, @p0)", t, t & "s")
        ' "Id < 3" keeps b and a. Their names become the columns, titled "a,b", with one item in
        ' each.
        Dim board = Data(Of OBRIVIA.UI.Kanban.KanbanBoard)(New KanbanController().GetKanban(t & "s", Nothing, t, "Id < 3", Nothing, Nothing))
        Assert.Equal("a,b", String.Join(",", board.Columns.Select(Function(col) col.Title)))
        Assert.Equal(1, board.Columns(0).Count)
        Dim column = Data(Of OBRIVIA.UI.Kanban.KanbanColumn)(New KanbanController().GetKanbanColumn(t & "s", Nothing, t, Nothing, "c", Nothing, Nothing))
        Assert.Equal("c", Names(column.Items))
        Dim line = Data(Of OBRIVIA.UI.Timeline.TimelineResult)(New TimelineController().GetTimeline(Nothing, t, t & "s", Nothing, Nothing, Nothing))
        ' The timeline lists c, a, b, which is Ids 3, 2, 1, so it runs from the latest date field
        ' down.
        Assert.Equal("c,a,b", Names(line.Items))
        Assert.Contains(Data(Of List(Of BaseCollection))(New TimelineController().GetItems()), Function(s) s("SettingName").ToString() = t)
    End Sub

End Class
