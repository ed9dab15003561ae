Imports System.Xml.Linq

Namespace UI

    ''' <summary>An RSS module: the items of the RSS 2.0 feed at the module's Path, read over HTTP.</summary>
    Public NotInheritable Class Rss

        Private Sub New()
        End Sub

        ''' <summary>One item of the feed.</summary>
        Public Class RssItem
            Public Title As String
            Public Link As String
            Public Description As String
            Public PubDate As String
        End Class

        ''' <summary>The feed's channel title and link and its first items.</summary>
        Public Class RssFeed
            Public Title As String
            Public Link As String
            Public Items As New List(Of RssItem)
        End Class

        ''' <summary>
        ''' The feed of the module: its channel and at most PageSize items (0: all). A feed that can't be read or is not XML
        ''' is a LocalizedException.
        ''' </summary>
        Public Shared Function GetHTML(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String) As RssFeed
            Dim envModule As Environment.ModuleDefinition = Chart.ModuleOf(ModuleName)
            If Utilities.General.Util.IsBlank(envModule.Path) Then Throw New Exceptions.LocalizedException(New ArgumentException(ModuleName, NameOf(ModuleName)))
            Dim doc As XDocument
            Try
                Using client As New System.Net.WebClient With {.Encoding = System.Text.Encoding.UTF8}
                    doc = XDocument.Parse(client.DownloadString(envModule.Path))
                End Using
            Catch ex As Exception When TypeOf ex Is System.Net.WebException OrElse TypeOf ex Is System.Xml.XmlException
                Throw New Exceptions.LocalizedException(ex)
            End Try
            Dim channel As XElement = If(doc.Root.Element("channel"), doc.Root)
            Dim feed As New RssFeed With {.Title = CStr(channel.Element("title")), .Link = CStr(channel.Element("link"))}
            Dim items As IEnumerable(Of XElement) = channel.Elements("item")
            If envModule.PageSize > 0 Then items = items.Take(envModule.PageSize)
            feed.Items = items.Select(Function(i) New RssItem With {.Title = CStr(i.Element("title")), .Link = CStr(i.Element("link")),
                .Description = CStr(i.Element("description")), .PubDate = CStr(i.Element("pubDate"))}).ToList()
            Return feed
        End Function

    End Class

End Namespace
