Imports System.Web.Mvc
Imports OBRIVIA.Controlers.UI
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

''' <summary>The jobs of 010's document, file browser, upload, image and image recognition controllers and Download.ashx.</summary>
Public Class DocumentControllerTests
    Inherits SignedInTest

    ''' <summary>An object (NewObject) with the row 1 "alpha" and the administrator signed in.</summary>
    Private Shared Function NewRow() As String
        ' The object's name is also its table's name, so it is joined into the SQL text. Only the
        ' row's values could go through parameters.
        Dim t As String = ObjectsTests.NewObject()
        Database.Execute("INSERT INTO " & t & " (Name) VALUES ('alpha')")
        SignIn()
        Return t
    End Function

    ''' <summary>
    ''' Turns a string's UTF-8 bytes into Base64, which is the form every controller here takes file
    ''' content in. For example, "ab" becomes "YWI=".
    ''' </summary>
    Private Shared Function B64(s As String) As String
        Return Convert.ToBase64String(Global.System.Text.Encoding.UTF8.GetBytes(s))
    End Function

    ''' <summary>The file a Download.ashx link sends.</summary>
    Private Shared Function Linked(link As Object) As OBRIVIA.Utilities.Download
        ' A link looks like "Download.ashx?token=...", so it must contain a "?". The part after
        ' the first "?" is parsed as a query string, which URL-decodes the token before
        ' GetDocumentFromToken resolves it to the file it stands for.
        Return OBRIVIA.Utilities.Download.GetDocumentFromToken(Web.HttpUtility.ParseQueryString(link.ToString().Split("?"c)(1))("token"))
    End Function

    <Fact>
    Public Sub DocumentManagerKeepsChunkedDocumentsAndZipsThem()
        Dim t As String = NewRow()
        Dim c As New DocumentManagerController()
        Dim id As String = Data(Of String)(c.SetDocument(t, "1", "a.txt", "text/plain", B64("ab"), Nothing, Nothing, Nothing, "upload", True))
        ' Only the first chunk has been sent at this point, and the row's document list is still
        ' empty. The document is listed once the following append and update have run.
        Assert.Empty(Data(Of List(Of Dictionary(Of String, Object)))(c.GetDocument("1", t)))
        ' The append names the document by the id that SetDocument returned, so the second chunk
        ' joins the same file.
        c.AppendToDocument(t, "1", id, B64("cd"), True)
        Assert.True(Data(Of Boolean)(c.UpdateDocument(id, t, "1", "b.txt", "second", "")))
        Dim doc = Data(Of List(Of Dictionary(Of String, Object)))(c.GetDocument("1", t)).Single()
        Assert.Equal("b.txt", doc("Name"))
        ' The file holds the decoded chunks joined in the order they came: "ab" + "cd" = "abcd".
        ' The name comes from UpdateDocument, not from the first upload.
        Assert.Equal("abcd", IO.File.ReadAllText(Linked(doc("Link")).Path))
        Dim zip As Byte() = IO.File.ReadAllBytes(Linked(Data(Of String)(c.DownloadAllDocuments(t, "1"))).Path)
        ' DownloadAllDocuments returns a download link to an archive. Its first two bytes, "PK",
        ' are the ZIP signature.
        Assert.Equal("PK", Global.System.Text.Encoding.ASCII.GetString(zip, 0, 2))
        ' Entry names sit uncompressed in a ZIP's headers, so the renamed "b.txt" can be found by
        ' reading the archive as ASCII.
        Assert.Contains("b.txt", Global.System.Text.Encoding.ASCII.GetString(zip))
        Assert.True(Data(Of Boolean)(c.RemoveDocument(id, t, "1")))
        ' The removed id no longer resolves. Appending to it therefore comes back as a JsonResult
        ' whose Data is a Jerror, not as a new file.
        Assert.IsType(Of OBRIVIA.Jerror)(CType(c.AppendToDocument(t, "1", id, B64("x"), True), JsonResult).Data)
    End Sub

    <Fact>
    Public Sub FileBrowserWorksUnderTheRowsFolderOfTheModule()
        Dim t As String = NewRow()
        ' The module's Path has a {Name} placeholder that is filled from the row. Row "alpha"
        ' therefore sends its files to "~/Documents/<table>/alpha", which the path check further
        ' down expects.
        Database.Execute("INSERT INTO Modules (ModuleName, TypeId, ObjectName, Path) VALUES (@p0, 'filebrowser', @p0, @p1)", t, "~/Documents/" & t & "/{Name}")
        HttpContextManager.MockConfToken = GlobalVars.CreateConfToken("admin")
        Dim c As New FileBrowserController()
        ' The "newfolder" action is called with "docs", which is the folder that every later call
        ' in this test names.
        Data(Of OBRIVIA.UI.FileBrowser.FileBrowserData)(c.GetData(t, "Id = 1", t, "newfolder", Nothing, "docs"))
        Data(Of String)(c.SetDocument(t, "Id = 1", t, "a.txt", "text/plain", B64("ab"), Nothing, True, "docs"))
        ' As with the document manager, a file that has only its first chunk does not appear among
        ' the entries yet.
        Assert.Empty(Data(Of OBRIVIA.UI.FileBrowser.FileBrowserData)(c.GetData(t, "Id = 1", t, Nothing, Nothing, Nothing, "docs")).Entries)
        ' Here the file is addressed by its name and folder, not by an id.
        Data(Of String)(c.AppendToDocument(t, "Id = 1", t, "a.txt", "docs", B64("cd"), True))
        Dim entry = Data(Of OBRIVIA.UI.FileBrowser.FileBrowserData)(c.GetData(t, "Id = 1", t, Nothing, Nothing, Nothing, "docs")).Entries.Single()
        Assert.Equal("abcd", IO.File.ReadAllText(Linked(entry.Link).Path))
        Assert.Contains(IO.Path.Combine(t, "alpha", "docs"), Linked(entry.Link).Path)
        ' A folder of "../.." would climb out of the row's folder. It is answered with a Jerror
        ' instead of a listing.
        Assert.IsType(Of OBRIVIA.Jerror)(CType(c.GetData(t, "Id = 1", t, Nothing, Nothing, Nothing, "../.."), JsonResult).Data)
        ' The "remove" action takes a list of file names in the folder. The listing it returns
        ' already lacks them.
        Assert.Empty(Data(Of OBRIVIA.UI.FileBrowser.FileBrowserData)(c.GetData(t, "Id = 1", t, "remove", New List(Of String) From {"a.txt"}, Nothing, "docs")).Entries)
        Assert.True(Data(Of Boolean)(c.RemoveDocument(t, "Id = 1", t)))
    End Sub

    <Fact>
    Public Sub UploadsKeepTheFilesOfFormsAndModules()
        Dim t As String = NewRow()
        ' The content is saved for the object's "Name" property. The result carries the file name
        ' as its value and a download link to the stored bytes.
        Dim saved = Data(Of OBRIVIA.UI.Upload.UploadResult)(New FileController().SaveFile(Nothing, t, "Name", B64("one"), "f.txt", Nothing))
        Assert.Equal("f.txt", saved.Value)
        Assert.Equal("one", IO.File.ReadAllText(Linked(saved.Link).Path))
        ' The content is empty, so the image controller returns the value passed as the old one
        ' ("old.png") instead of the new name "p.png".
        Assert.Equal("old.png", Data(Of OBRIVIA.UI.Upload.UploadResult)(New ImageController().SaveFile(Nothing, t, "Name", "p.png", "", "old.png", Nothing, Nothing)).Value)
        Dim up = Data(Of OBRIVIA.UI.Upload.UploadResult)(New UploadController().Upload(B64("two"), "u.txt", "~/Documents/" & t & "/up", Nothing, t, Nothing, Nothing))
        ' The file lands in the virtual folder passed to Upload, so its path ends in
        ' <table>/up/u.txt.
        Assert.EndsWith(IO.Path.Combine(t, "up", "u.txt"), Linked(up.Link).Path)
        ' "Nope" is not a property of the object, so saving to it gives a Jerror.
        Assert.IsType(Of OBRIVIA.Jerror)(CType(New FileController().SaveFile(Nothing, t, "Nope", B64("one"), "f.txt", Nothing), JsonResult).Data)
    End Sub

    <Fact>
    Public Sub ImageManagerOrdersClassifiesAndRemovesTheRowsImages()
        Dim t As String = NewRow()
        ' The class's id is the table name, so this test can find its own class among all
        ' classifications.
        Database.Execute("INSERT INTO ImageClasses (ImageClassId, Name) VALUES (@p0, 'Front view')", t)
        Dim c As New ImageManagerController()
        ' Only this first image is saved with False and the class t as its extra arguments. The
        ' second one uses the defaults.
        Data(Of String)(c.SetImage(t, "1", "a.png", B64("a"), False, t))
        Dim second As String = Data(Of String)(c.SetImage(t, "1", "b.png", B64("b")))
        ' After this update, b.png is listed first and is the only main image. The listing is
        ' therefore "b.png,a.png", with MainImage True, then False.
        Assert.True(Data(Of Boolean)(c.UpdateImage(second, True, 0, t)))
        Dim images = Data(Of List(Of Dictionary(Of String, Object)))(c.GetImages("1", t))
        Assert.Equal("b.png,a.png", String.Join(",", images.Select(Function(i) i("Name"))))
        Assert.Equal({True, False}, images.Select(Function(i) CBool(i("MainImage"))).ToArray())
        ' Each image's thumbnail is a link that asks for a size of at most 150x150.
        Assert.EndsWith("&maxsize=150x150", images(0)("Thumbnail").ToString())
        ' Passing t as the last argument narrows the list to a.png, the only image saved with t as
        ' its class.
        Assert.Equal("a.png", Data(Of List(Of Dictionary(Of String, Object)))(c.GetImages("1", t, Nothing, Nothing, t)).Single()("Name"))
        Assert.Contains(Data(Of List(Of Dictionary(Of String, Object)))(c.GetClassification()), Function(k) k("ImageClassId").ToString() = t)
        ' RemoveAllImages returns how many images it deleted: both of the row's images.
        Assert.Equal(2, Data(Of Integer)(c.RemoveAllImages(t, "1")))
    End Sub

    <Fact>
    Public Sub ImageRecognitionManagerKeepsItsOwnImages()
        Dim t As String = NewRow()
        Dim c As New ImageRecognitionManagerController()
        Dim id As String = Data(Of String)(c.SetImage(t, "1", "a.png", B64("a")))
        ' The image manager sees none of the recognition manager's images for the same row, so the
        ' two keep separate sets.
        Assert.Empty(OBRIVIA.UI.ImageManager.GetImages("1", t, Nothing, Nothing, Nothing))
        Assert.Equal(id, Data(Of List(Of Dictionary(Of String, Object)))(c.GetImages("1", t)).Single()("ImageId"))
        ' The count removed is 1, the one image that SetImage added.
        Assert.Equal(1, Data(Of Integer)(c.RemoveAllImages(t, "1")))
    End Sub

    ''' <summary>Download.ashx's token (its request can't be built here: it turns the test host into a web host).</summary>
    <Fact>
    Public Sub DownloadTokensFindTheirFileAndBadOnesNone()
        ' The path contains a space. It still comes back intact, because ParseQueryString decodes
        ' the token taken from the link.
        Dim link As String = OBRIVIA.UI.DocumentManager.GetDownloadLink("/tmp/a b.pdf", True)
        Assert.StartsWith("Download.ashx?token=", link)
        Assert.Equal("/tmp/a b.pdf", Linked(link).Path)
        ' Each token carries an expiry that lies after the moment it was made.
        Assert.True(Linked(link).ExpiredDate > Date.Now)
        ' A short token and a longer one that no link produced both resolve to Nothing rather than
        ' throwing.
        Assert.Null(OBRIVIA.Utilities.Download.GetDocumentFromToken("abc"))
        Assert.Null(OBRIVIA.Utilities.Download.GetDocumentFromToken("G9bvhIMzBjwElBabZt4I4Iztx4V2GeqwYtyi"))
    End Sub

End Class
