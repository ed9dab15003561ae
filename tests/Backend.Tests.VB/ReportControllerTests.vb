Imports System.IO
Imports DocumentFormat.OpenXml.Packaging
Imports OBRIVIA.Controlers.UI
Imports OBRIVIA.Web

''' <summary>
''' The jobs of 010's ReportController. Reports.aspx and RedSys.aspx are tried on the running program: a page needs an
''' HttpContext, and making one here turns the process's configuration to Mono's web configuration (see OfflineTests).
''' </summary>
Public Class ReportControllerTests
    Inherits SignedInTest

    ''' <summary>
    ''' Each test instance gets its own layout file path. Dispose deletes that file after the base
    ''' class has run its own cleanup.
    ''' </summary>
    Private ReadOnly rpt As String = Path.Combine(Path.GetTempPath(), "r" & Guid.NewGuid().ToString("N") & ".rpt")

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        File.Delete(rpt)
    End Sub

    ''' <summary>An object with the rows Alba and Bruno, and a report Names of it (and of its collection).</summary>
    Private Function ReportedObject() As String
        Dim t As String = ObjectsTests.NewObject()
        Database.Execute("INSERT INTO " & t & " (Id, Name) VALUES (1, 'Alba'), (2, 'Bruno')")
        File.WriteAllText(rpt, "{ ""title"": ""Names"", ""table"": """ & t & """, ""columns"": [ { ""field"": ""Id"" }, { ""field"": ""Name"" } ] }")
        ' The report is named after the object with an r added, and it points at the layout file
        ' written above.
        Database.Execute("INSERT INTO ConfigReports (ReportName, ReportDescrip, ReportPath, ReportMode) VALUES (@p0, 'Names', @p1, 'PDF')", t & "r", rpt)
        ' The Who parameter defaults to {Name}, which is filled from the row the config is asked
        ' for.
        Database.Execute("INSERT INTO ConfigReportParams (ReportName, PropertyName, PropertyLabel, DefaultValue) VALUES (@p0, 'Who', 'Who', '{Name}')", t & "r")
        ' The one report is listed both for the object and for the name with an s added. The
        ' controller is asked about both names.
        Database.Execute("INSERT INTO ConfigObjectReports (ObjectName, ReportName) VALUES (@p0, @p1), (@p2, @p1)", t, t & "r", t & "s")
        ' The cached objects configuration is cleared so the new report rows are seen.
        OBRIVIA.Caching.MyCache.RemoveItem(OBRIVIA.Globalization.Localization.ObjectsConfigCacheKey)
        SignIn()
        Return t
    End Function

    <Fact>
    Public Sub ReportControllerGivesTheExcelOfTheRowsAndTheReportsConfig()
        Dim t As String = ReportedObject()
        Dim c As New ReportController()
        ' The controller gets the s name, the base filter Id > 0, the report, and a second filter
        ' on Name. The workbook must show Bruno but not Alba, so both filters narrow the rows.
        Dim excel = Data(Of OBRIVIA.UI.Report.ReportFile)(c.GetReportExcel(t & "s", "Id > 0", t & "r", "Name = 'Bruno'"))
        Assert.Equal("Names.xlsx", excel.FileName)
        Using xlsx As SpreadsheetDocument = SpreadsheetDocument.Open(New MemoryStream(Convert.FromBase64String(excel.Content)), False)
            Dim cells = xlsx.WorkbookPart.WorksheetParts.SelectMany(Function(w) w.Worksheet.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Cell)()).Select(Function(x) x.InnerText).ToList()
            Assert.Contains("Bruno", cells)
            Assert.DoesNotContain("Alba", cells)
        End Using
        ' Asked for the row with Id 2, the config resolves {Name} to Bruno.
        Dim config = Data(Of OBRIVIA.Objects.Settings.ReportSettings)(c.GetReportConfig(t & "r", t, "Id = 2"))
        Assert.Equal("Names", config.ReportDescrip)
        Assert.Equal("Bruno", config.Params("Who").DefaultValue)
    End Sub

    <Fact>
    Public Sub ReportExcelLosesItsEmptyColumnWhenTheReportAsks()
        Dim t As String = ReportedObject()
        ' Note is added with no values, so it is empty in every row.
        Database.Execute("ALTER TABLE " & t & " ADD Note varchar(9) NULL")
        Database.Execute("UPDATE ConfigReports SET ClearEmptyColumns = 1 WHERE ReportName = @p0", t & "r")
        ' The layout puts Note between Id and Name.
        File.WriteAllText(rpt, "{ ""title"": ""Names"", ""table"": """ & t & """, ""columns"": [ { ""field"": ""Id"" }, { ""field"": ""Note"", ""heading"": """" }, { ""field"": ""Name"" } ] }")
        Dim excel = Data(Of OBRIVIA.UI.Report.ReportFile)(New ReportController().GetReportExcel(t & "s", "Id > 0", t & "r", ""))
        Using xlsx As SpreadsheetDocument = SpreadsheetDocument.Open(New MemoryStream(Convert.FromBase64String(excel.Content)), False)
            Dim cells = xlsx.WorkbookPart.WorksheetParts.SelectMany(Function(w) w.Worksheet.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Cell)())
            ' With the empty Note column removed, Name moves from column C to column B, so Bruno's
            ' cell reference starts with B.
            Assert.StartsWith("B", cells.First(Function(x) x.InnerText = "Bruno").CellReference.Value)
        End Using
    End Sub

End Class
