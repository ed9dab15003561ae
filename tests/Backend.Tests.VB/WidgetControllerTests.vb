Imports System.Web.Mvc
Imports OBRIVIA.Controlers.UI
Imports OBRIVIA.UI
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

''' <summary>The jobs of 010's dashboard widget controllers, called as the routes call them, over the rows b, a, c (Id 1 to 3) of ListControllerTests.NewList.</summary>
Public Class WidgetControllerTests
    Inherits SignedInTest

    <Fact>
    Public Sub ChartControllersDrawTheRowsByTheModuleAndItsChartSettings()
        ' NewList gives the rows b, a, c with Ids 1 to 3, and t & "s" is the list the widgets
        ' read.
        Dim t As String = ListControllerTests.NewList()
        Database.Execute("INSERT INTO ChartSettings (SettingName, ChartTypeId, Labels, ChartValues, ChartBackground) VALUES (@p0, 'line', 'Name', 'Id', 'red')", t)
        ' The chart module takes its settings from ChartSettings, while the easypie module has
        ' none and gets Labels and ChartValues on its own row.
        Database.Execute("INSERT INTO Modules (ModuleName, TypeId, ChartSettingName) VALUES (@p0, 'chart', @p0), (@p1, 'easypie', NULL)", t, t & "p")
        Database.Execute("UPDATE Modules SET Labels = 'Name', ChartValues = 'Id' WHERE ModuleName = @p0", t & "p")
        ' "Id > 1" keeps a (Id 2) and c (Id 3), so the labels are a, c and the series data is 2,
        ' 3.
        Dim chart = Data(Of Chart.ChartResult)(New ChartController().GetHTML(t & "s", Nothing, "Id > 1", t, Nothing))
        Assert.Equal("line", chart.ChartTypeId)
        Assert.Equal({"a", "c"}, chart.Labels)
        Assert.Equal("red", chart.Series.Single().Background)
        Assert.Equal({2, 3}, chart.Series.Single().Data.Select(Function(v) CInt(v)))
        Assert.Equal("Id", Data(Of BaseCollection)(New ChartController().GetSettings(t))("ChartValues"))
        Assert.Equal("pie", Data(Of Chart.ChartResult)(New EasyPieController().GetHTML(t & "s", Nothing, t & "p", Nothing)).ChartTypeId)
        Assert.Equal("line", Data(Of Chart.ChartResult)(New OBRIVIA.controllers.UI.EasyLineController().GetHTML(t & "s", Nothing, t & "p", Nothing)).ChartTypeId)
        ' The sparkline has no filter, so all three rows give labels.
        Assert.Equal(3, Data(Of Chart.ChartResult)(New SparkLineController().GetHTML(t & "s", Nothing, t & "p", Nothing)).Labels.Count)
        ' "Id = 1" leaves only row b for the funnel.
        Assert.Equal({"b"}, Data(Of Chart.ChartResult)(New FunnelController().GetHTML(t & "s", Nothing, "Id = 1", t & "p", Nothing)).Labels)
    End Sub

    <Fact>
    Public Sub TemplateWidgetsFillTheModuleWithTheRowsOfItsSql()
        Dim t As String = ListControllerTests.NewList()
        ' Header and Footer wrap one HTMLText per row, and Empty is shown when the SQL returns
        ' nothing. @MaxId and {Mark} come from the given parameters.
        Database.Execute("INSERT INTO Modules (ModuleName, TypeId, Header, HTMLText, Footer, `Empty`, SQLSentence) VALUES (@p0, 'html', '<ul>', '<li>{Name}{Mark}</li>', '</ul>', 'none', @p1)",
                         t, "SELECT Name FROM " & t & " WHERE Id <= @MaxId ORDER BY Id")
        ' Params map the Latitude, Longitude and ParentId roles to query columns. NULLIF gives
        ' Boss NULL for Id 1 and 1 for Id 2, and PageSize 2 keeps the first two rows.
        Database.Execute("INSERT INTO Modules (ModuleName, TypeId, Labels, Params, SQLSentence, PageSize) VALUES (@p0, 'map', 'Name', 'Latitude=Lat&Longitude=Lng&ParentId=Boss', @p1, 2)",
                         t & "m", "SELECT Id, Name, Id * 10 AS Lat, Id * 20 AS Lng, NULLIF(Id - 1, 0) AS Boss FROM " & t & " ORDER BY Id")
        Dim html As New HtmlController()
        Dim given As KeyValuePairs() = {New KeyValuePairs With {.Key = "MaxId", .Value = 2}, New KeyValuePairs With {.Key = "Mark", .Value = "!"}}
        ' MaxId 2 selects b (Id 1) and a (Id 2), and each item ends with the Mark "!".
        Assert.Equal("<ul><li>b!</li><li>a!</li></ul>", Data(Of String)(html.GetHTML(Nothing, Nothing, t, Nothing, given)))
        Assert.Equal("none", Data(Of String)(html.GetHTML(Nothing, Nothing, t, Nothing, {New KeyValuePairs With {.Key = "MaxId", .Value = 0}})))
        Dim map = Data(Of Map.MapResult)(New MapController().GetHTML(Nothing, Nothing, t & "m", Nothing))
        ' Row a, with Id 2, is the second marker, so its longitude is 2 × 20 = 40.
        Assert.Equal({"b", "a"}, map.Markers.Select(Function(m) m.Title))
        Assert.Equal(40, CInt(map.Markers(1).Longitude))
        Dim nodes = Data(Of List(Of OrgChart.OrgNode))(New OrgChartController().GetNodes(Nothing, Nothing, t & "m", Nothing))
        Assert.Equal({Nothing, "1"}, nodes.Select(Function(n) n.ParentId))
        Assert.Equal(2, Data(Of List(Of BaseCollection))(New SQLFeedController().GetHTML(Nothing, Nothing, t & "m", Nothing)).Count)
    End Sub

    <Fact>
    Public Sub RelationsAndNetworkOpenTheRowsRelatedToARecord()
        Dim t As String = ListControllerTests.NewList()
        Database.Execute("INSERT INTO Modules (ModuleName, TypeId, Labels) VALUES (@p0, 'network', 'Name')", t)
        ' The relations of row Id 2 are expected to be one relation to t & "s" holding the single
        ' row a.
        Dim relations = Data(Of List(Of ObjectsRelations.Relation))(New ObjectsRelationsController().GetHTML(t, "Id = 2", t, Nothing, "rows"))
        Assert.Equal(t & "s", relations.Single().ObjectName)
        Assert.Equal(1, relations.Single().Count)
        Assert.Equal("a", relations.Single().Rows.Single()("Name"))
        Dim first = Data(Of Network.NetworkData)(New NetworkController().GetData(t & "s", Nothing, t, False, 0, 10, Nothing, Nothing))
        ' With 10 passed, the three rows come back as nodes 11, 12 and 13 in Id order, so node 12
        ' is row a.
        Assert.Equal({11, 12, 13}, first.Nodes.Select(Function(n) n.Id))
        Assert.Equal("a", first.Nodes(1).Label)
        ' Opening node 12 from the previous MaxId adds one new node, 14, with an edge from 12.
        Dim opened = Data(Of Network.NetworkData)(New NetworkController().GetData(Nothing, Nothing, t, True, 12, first.MaxId, t, "Id = 2"))
        Assert.Equal(14, opened.Nodes.Single().Id)
        Assert.Equal(12, opened.Edges.Single().From)
        Assert.Equal("a", opened.Nodes.Single().Data("Name"))
    End Sub

    <Fact>
    Public Sub RssControllerReadsTheFeedOfTheModulePath()
        Dim t As String = ListControllerTests.NewList()
        Dim feedUrl As String = "http://127.0.0.1:18600/rss/" & t
        Using client As New System.Net.WebClient()
            ' Posting to the local server stores one item under this path's feed.
            client.UploadString(feedUrl, "title=Hello&link=http%3A%2F%2Fexample.org%2F1")
        End Using
        Database.Execute("INSERT INTO Modules (ModuleName, TypeId, `Path`) VALUES (@p0, 'rss', @p1), (@p2, 'rss', 'http://127.0.0.1:18600/nothing')", t, feedUrl, t & "x")
        Dim feed = Data(Of Rss.RssFeed)(New RssController().GetHTML(Nothing, Nothing, t, Nothing))
        Assert.Equal("Hello", feed.Items.Single().Title)
        Assert.Equal("http://example.org/1", feed.Items.Single().Link)
        ' A module whose path yields no feed returns a JsonResult holding a Jerror rather than
        ' throwing.
        Assert.IsType(Of OBRIVIA.Jerror)(CType(New RssController().GetHTML(Nothing, Nothing, t & "x", Nothing), JsonResult).Data)
    End Sub

End Class
