Imports System.Configuration
Imports System.IO
Imports DocumentFormat.OpenXml.Packaging
Imports CrystalDecisions.Shared
Imports OBRIVIA.Reporting
Imports OBRIVIA.Utilities.General
Imports UglyToad.PdfPig

Public Class ReportTests
    Inherits ProgramTest

    ''' <summary>
    ''' A folder per test instance holds the layout and the exports. Dispose deletes it with all its
    ''' content.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "rpt_" & Guid.NewGuid().ToString("N"))
    ''' <summary>The test's own orders table: Alba (North, 120.50), Bruno (North, 80), Carla (South, 300), Dario (North, 500), Elena (North, 250).</summary>
    Private ReadOnly table As String = "rpt_" & Guid.NewGuid().ToString("N").Substring(0, 12)

    Public Sub New()
        Directory.CreateDirectory(folder)
        ' xUnit builds a new instance for each test, so each test creates, fills and drops its own
        ' table.
        Database.Execute("CREATE TABLE " & table & " (id int NOT NULL PRIMARY KEY, customer varchar(50) NOT NULL, region varchar(20) NOT NULL, amount decimal(10,2) NOT NULL)")
        ' The D suffix makes each amount a Decimal, so 120.5 is stored exactly in the
        ' decimal(10,2) column.
        Dim rows = {({1, "Alba", "North", 120.5D}), ({2, "Bruno", "North", 80D}), ({3, "Carla", "South", 300D}), ({4, "Dario", "North", 500D}), ({5, "Elena", "North", 250D})}
        For Each row As Object() In rows
            Database.Execute("INSERT INTO " & table & " (id, customer, region, amount) VALUES (@p0, @p1, @p2, @p3)", row)
        Next
    End Sub

    Public Overrides Sub Dispose()
        Database.Execute("DROP TABLE IF EXISTS " & table)
        Directory.Delete(folder, True)
    End Sub

    Private Shared ReadOnly Property ConnString As String
        Get
            ' The ApplicationServices connection string is passed to every report document so it
            ' can log on to the database.
            Return ConfigurationManager.ConnectionStrings("ApplicationServices").ConnectionString
        End Get
    End Property

    ''' <summary>The stand-in's report layout over the table, with a Region parameter and the given formula.</summary>
    Private Function Layout(formula As String, Optional subreport As String = "") As String
        Dim file As String = Path.Combine(folder, "orders.rpt")
        ' The layout names the table, the four columns, a String parameter Region, and the record
        ' selection formula in Crystal syntax. A subreport over the same table is added only when
        ' its formula is given.
        IO.File.WriteAllText(file, "{ ""title"": ""Orders"", ""table"": """ & table & """, " &
            """columns"": [ { ""field"": ""id"" }, { ""field"": ""customer"", ""heading"": ""Customer"" }, { ""field"": ""region"" }, { ""field"": ""amount"" } ], " &
            """parameters"": [ { ""name"": ""Region"", ""kind"": ""String"" } ], ""recordSelectionFormula"": """ & formula & """" &
            If(subreport = "", "", ", ""subreports"": [ { ""title"": ""South"", ""table"": """ & table & """, ""columns"": [ { ""field"": ""customer"" } ], ""recordSelectionFormula"": """ & subreport & """ } ]") & " }")
        Return file
    End Function

    ''' <summary>
    ''' Keys sit at even positions and values at odd ones. An odd count makes the last key throw
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private Shared Function Params(ParamArray pairs() As String) As List(Of KeyValuePairs)
        Dim list As New List(Of KeyValuePairs)
        For i As Integer = 0 To pairs.Length - 1 Step 2
            list.Add(New KeyValuePairs With {.Key = pairs(i), .Value = pairs(i + 1)})
        Next
        Return list
    End Function

    ''' <summary>North orders, less Dario by the formula and, with the filtered copy of the table, less Bruno (amount 80).</summary>
    Private Function NorthReport(Optional objectTable As String = Nothing) As CrystalReportDocument
        ' Region=North keeps Alba, Bruno, Dario and Elena, and the extra formula drops Dario. The
        ' amount > 100 filter applies only when the object table is the report's own table, and
        ' then it drops Bruno (80).
        Return New CrystalReportDocument(Layout("{" & table & ".region} = {?Region}"), ConnString, eReportModes.PDF, Params("Region", "North"),
                                         If(objectTable, table), "amount > 100", "{" & table & ".customer} <> 'Dario'", False, New ArrayList From {"id"})
    End Function

    Private Shared Function PdfWords(stream As Stream) As List(Of String)
        Using pdf As PdfDocument = PdfDocument.Open(stream)
            ' Every page's words are collected, so each one-word name is found wherever it lands.
            Return pdf.GetPages().SelectMany(Function(p) p.GetWords()).Select(Function(w) w.Text).ToList()
        End Using
    End Function

    ''' <summary>The texts of the cells of the report exported to an Excel format.</summary>
    Private Function ExcelCells(report As CrystalReportDocument, format As ExportFormatType) As List(Of String)
        Dim file As String = Path.Combine(folder, Guid.NewGuid().ToString("N") & ".xlsx")
        ' The report is exported to disk in the requested format, then read back with Open XML as
        ' a list of cell texts.
        report.ReportDoc.ExportToDisk(format, file)
        Using xlsx As SpreadsheetDocument = SpreadsheetDocument.Open(file, False)
            Return xlsx.WorkbookPart.WorksheetParts.SelectMany(Function(w) w.Worksheet.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Cell)()).Select(Function(c) c.InnerText).ToList()
        End Using
    End Function

    Private Shared Sub HasOnly(found As List(Of String), ParamArray shown() As String)
        For Each name As String In {"Alba", "Bruno", "Carla", "Dario", "Elena"}
            ' Each of the five names is checked both ways: shown names must be present and the
            ' others absent. The message tells which way the check failed.
            Assert.True(found.Contains(name) = shown.Contains(name), name & If(shown.Contains(name), " is missing", " is shown"))
        Next
    End Sub

    <Fact>
    Public Sub ReportModeFollowsTheModeText()
        ' Matching ignores case ("excel" works), and unknown text such as html falls back to PDF.
        Assert.Equal(eReportModes.WORD, CrystalReportModes.getReportMode("Word"))
        Assert.Equal(eReportModes.EXCEL, CrystalReportModes.getReportMode("excel"))
        Assert.Equal(eReportModes.PDF, CrystalReportModes.getReportMode("html"))
        ' Nothing is not accepted; the call throws NullReferenceException.
        Assert.Throws(Of NullReferenceException)(Sub() CrystalReportModes.getReportMode(Nothing))
    End Sub

    <Fact>
    Public Sub ReportDocumentExportsTheSelectedRowsAsPdfWordAndExcel()
        Dim report As CrystalReportDocument = NorthReport()
        HasOnly(PdfWords(report.ReportDoc.ExportToStream(ExportFormatType.PortableDocFormat)), "Alba", "Elena")

        Dim docx As String = Path.Combine(folder, "orders.docx")
        report.ReportDoc.ExportToDisk(ExportFormatType.WordForWindows, docx)
        Using word As WordprocessingDocument = WordprocessingDocument.Open(docx, False)
            Dim cells = word.MainDocumentPart.Document.Body.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.TableCell)().Select(Function(c) c.InnerText).ToList()
            HasOnly(cells, "Alba", "Elena")
            ' Amounts are exported with two decimals, so 120.5 shows as 120.50.
            Assert.Contains("120.50", cells)
        End Using

        Dim excel As List(Of String) = ExcelCells(report, ExportFormatType.Excel)
        HasOnly(excel, "Alba", "Elena")
        ' The Excel export also shows the Region parameter's name.
        Assert.Contains("Region", excel)
        Assert.Contains("250.00", excel)
        report.Dispose()
    End Sub

    <Fact>
    Public Sub GetReportStreamGivesThePdfOnceAndDisposesTheReport()
        Dim report As CrystalReportDocument = NorthReport()
        ' The stream must hold the same two rows as the direct export.
        HasOnly(PdfWords(CrystalReportDocument.GetReportStream(report)), "Alba", "Elena")
        ' After the first call the report is disposed, so a second call throws
        ' InvalidOperationException.
        Assert.Throws(Of InvalidOperationException)(Function() CrystalReportDocument.GetReportStream(report))
    End Sub

    <Fact>
    Public Sub FilterForATableTheReportLacksLinksNoFilteredCopy()
        ' The object table differs from the report's table, so amount > 100 is not applied and
        ' Bruno stays. The formula still drops Dario.
        HasOnly(ExcelCells(NorthReport(objectTable:="other_table"), ExportFormatType.ExcelRecord), "Alba", "Bruno", "Elena")
    End Sub

    <Fact>
    Public Sub SelectionFormulaReplacesAnEmptyLayoutFormula()
        ' The layout's formula is empty and no parameters are given, so only the passed formula
        ' selects rows: Carla by name, and Dario because 500 >= 500.
        Dim report As New CrystalReportDocument(Layout(""), ConnString, eReportModes.EXCEL, Nothing, table, Nothing,
                                                "{" & table & ".customer} = 'Carla' or {" & table & ".amount} >= 500", False, New ArrayList)
        HasOnly(ExcelCells(report, ExportFormatType.Excel), "Carla", "Dario")
    End Sub

    <Fact>
    Public Sub SubreportsGetTheLogonToo()
        ' The main report keeps only Alba, and the subreport selects the South region, which is
        ' Carla. Carla appears only if the subreport also logs on and reads its rows.
        Dim report As New CrystalReportDocument(Layout("{" & table & ".customer} = 'Alba'", "{" & table & ".region} = 'South'"), ConnString,
                                                eReportModes.EXCEL, Nothing, table, Nothing, Nothing, False, New ArrayList)
        HasOnly(ExcelCells(report, ExportFormatType.ExcelWorkbook), "Alba", "Carla")
    End Sub

    <Fact>
    Public Sub ParameterTheReportLacksFailsWithTheReportPath()
        Dim rpt As String = Layout("")
        ' The layout has no Nope parameter. The constructor throws InvalidOperationException whose
        ' message holds the layout path, with an ArgumentException two levels down.
        Dim ex = Assert.Throws(Of InvalidOperationException)(Function() New CrystalReportDocument(rpt, ConnString, eReportModes.PDF, Params("Nope", "1"), table, Nothing, Nothing, False, New ArrayList))
        Assert.Contains(rpt, ex.Message)
        Assert.IsType(Of ArgumentException)(ex.InnerException.InnerException)
    End Sub

End Class
