Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Processing
Imports OBRIVIA.Utilities.General

''' <summary>The import process of ImportTests: it hands back the workbook's JSON.</summary>
Public Class ImportTestProcesses

    ''' <summary>
    ''' Receive is the method that the ConfigProcesses row in the test below points the import at.
    ''' It stores the workbook data string it is given in Ret.JSCode, so the test can read back
    ''' exactly what the import produced. Returning True reports success.
    ''' </summary>
    Public Shared Function Receive(Entity As OBRIVIA.Objects.EntityObject, ExcelData As String, ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        Ret.JSCode = ExcelData
        Return True
    End Function

End Class

Public Class ImportTests
    Inherits ProgramTest

    ''' <summary>A workbook with the sheet "Hoja 1": a header row and rows of text (shared or not) and numbers, one in a custom currency format.</summary>
    Private Shared Sub WriteWorkbook(path As String)
        ' Row 3 has no B or C cell but does have a D cell, and D has no header. The expected JSON
        ' therefore shows B and C as null for that row and leaves D out entirely.
        Using doc As SpreadsheetDocument = SpreadsheetDocument.Create(path, SpreadsheetDocumentType.Workbook)
            Dim book As WorkbookPart = doc.AddWorkbookPart()
            book.Workbook = New Workbook()
            ' The shared string table holds a single item. Cell A2's value "0" is an index into
            ' this table, and it resolves to the first name in the expected JSON.
            book.AddNewPart(Of SharedStringTablePart)().SharedStringTable = New SharedStringTable(New SharedStringItem(New DocumentFormat.OpenXml.Spreadsheet.Text("Ana")))
            ' Cell format 0 keeps the built-in format, and cell format 1 uses the custom currency
            ' format. C2 selects format 1 through StyleIndex 1, yet the expected JSON holds
            ' "12.5", which is the stored value and not the formatted text.
            book.AddNewPart(Of WorkbookStylesPart)().Stylesheet = New Stylesheet(New NumberingFormats(New NumberingFormat With {.NumberFormatId = 164UI, .FormatCode = "#,##0.00 ""€"""}),
                New CellFormats(New CellFormat With {.NumberFormatId = 0UI}, New CellFormat With {.NumberFormatId = 164UI}))
            Dim sheet As WorksheetPart = book.AddNewPart(Of WorksheetPart)()
            ' C2 is built separately, without a DataType, so it stays a plain numeric cell that
            ' carries only the style index.
            Dim cell = Function(ref As String, value As String, type As CellValues) New Cell(New CellValue(value)) With {.CellReference = ref, .DataType = type}
            sheet.Worksheet = New Worksheet(New SheetData(
                New Row(cell("A1", "Name", CellValues.String), cell("B1", "Código", CellValues.String), cell("C1", "Precio", CellValues.String)) With {.RowIndex = 1UI},
                New Row(cell("A2", "0", CellValues.SharedString), cell("B2", "7", CellValues.Number), New Cell(New CellValue("12.5")) With {.CellReference = "C2", .StyleIndex = 1UI}) With {.RowIndex = 2UI},
                New Row(cell("A3", "Luis", CellValues.String), cell("D3", "lost", CellValues.String)) With {.RowIndex = 3UI}))
            ' GetIdOfPart links the sheet name to the worksheet part added above. The name "Hoja
            ' 1" becomes the key "Hoja1" in the JSON, so the space is dropped; the header "Código"
            ' likewise comes back as "Codigo".
            book.Workbook.AppendChild(New Sheets(New Sheet() With {.Id = book.GetIdOfPart(sheet), .SheetId = 1UI, .Name = "Hoja 1"}))
        End Using
    End Sub

    Private Shared Function Run(process As String, ParamArray params As KeyValuePairs()) As ProcessManager.ProcessHelper
        ' Every call runs with a token created for "admin" and no entity; the named parameters are
        ' passed through unchanged.
        Return New ProcessManager(process, OBRIVIA.Web.GlobalVars.CreateConfToken("admin")).run(Nothing, params, True)
    End Function

    <Fact>
    Public Sub AnExcelFileReachesItsImportProcessAsJsonAndIsLoggedAndDeleted()
        ' This one short id serves as the process code, the import id and the temporary folder
        ' name, which keeps parallel runs apart.
        Dim id As String = Database.Mark("i" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), id)
        Dim file As String = IO.Path.Combine(folder, "data.xlsx")
        IO.Directory.CreateDirectory(folder)
        WriteWorkbook(file)
        ' The process row names this test assembly, class and method, so the import hands its JSON
        ' to ImportTestProcesses.Receive.
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_file, cpr_class_name, cpr_method_name) VALUES (@p0, 'Backend.Tests.VB.dll', 'ImportTestProcesses', 'Receive')", id)
        ' SuccessDeleteFile 1 is why the folder is expected to be gone after a successful import.
        ' FileName is the template path that DownloadTemplate returns later in this test.
        Database.Execute("INSERT INTO SysImports (ImportId, ProcessId, FileName, SuccessDeleteFile) VALUES (@p0, @p0, '/tmp/template.xlsx', 1)", id)
        Dim ret As ProcessManager.ProcessHelper = Run("GetImportSettings", New KeyValuePairs("ImportId", id), New KeyValuePairs("FileName", file))
        Assert.True(ret.Success, If(ret.LastException Is Nothing, "", ret.LastException.ToString()))
        Assert.Equal("{""Hoja1"":[{""Name"":""Ana"",""Codigo"":""7"",""Precio"":""12.5""},{""Name"":""Luis"",""Codigo"":null,""Precio"":null}]}", ret.JSCode)
        ' The check is on the whole folder, not only on the file inside it.
        Assert.False(IO.Directory.Exists(folder))
        ' The log row for this import and user must carry Success 1 together with the full path of
        ' the imported file.
        Assert.Equal("1 " & file, Database.Scalar("SELECT CONCAT(Success, ' ', FileName) FROM SysImportsLog WHERE ImportId = @p0 AND UserId = @p1", id, "00000000-0000-0000-0000-000000000001"))

        ' The same path is imported again after it was deleted. This run fails, and the failure is
        ' logged with the file path in ErrorMessage.
        Dim missing As ProcessManager.ProcessHelper = Run("GetImportSettings", New KeyValuePairs("ImportId", id), New KeyValuePairs("FileName", file))
        Assert.False(missing.Success)
        Assert.Equal("The Excel file could not be imported: " & file, Database.Scalar("SELECT ErrorMessage FROM SysImportsLog WHERE ImportId = @p0 AND Success = 0", id))

        Dim template As ProcessManager.ProcessHelper = Run("DownloadTemplate", New KeyValuePairs("ImportId", id))
        Assert.True(template.Success, If(template.LastException Is Nothing, "", template.LastException.ToString()))
        ' JSCode holds script text with "Token=" followed by the token and a closing single quote.
        ' The +6 skips the six characters of "Token=", and TrimEnd drops the quote.
        Dim token As String = template.JSCode.Substring(template.JSCode.IndexOf("Token=") + 6).TrimEnd("'"c)
        ' The URL-decoded token leads back to the template path stored in SysImports.
        Assert.Equal("/tmp/template.xlsx", OBRIVIA.Utilities.Download.GetDocumentFromToken(Web.HttpUtility.UrlDecode(token)).Path)
    End Sub

    <Fact>
    Public Sub StructuresInstallOnceEachAlongACycleAndAFailureLeavesNothing()
        Dim s As String = Database.Mark("s" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Database.Execute("CREATE TABLE " & s & " (Name varchar(20) NOT NULL)")
        ' Three structures are set up: s and s & "a" depend on each other, and s & "f" is used for
        ' the failure case.
        Database.Execute("INSERT INTO Structures (StructureId) VALUES (@p0), (@p1), (@p2)", s, s & "a", s & "f")
        ' The two rows make the dependency a cycle in both directions. The install must still run
        ' each structure once rather than loop.
        Database.Execute("INSERT INTO StructureDependencies VALUES (@p0, @p1), (@p1, @p0)", s, s & "a")
        ' Each link inserts its own name into table s. The second link of s & "f" writes to a
        ' table named none, so that structure fails after its first link has run.
        Database.Execute("INSERT INTO StructureLinks (StructureId, LinkOrder, ConnStringId, LinkSql) VALUES (@p0, 1, 'DataConnectionString', @p2), (@p1, 1, 'ApplicationServices', @p3), (@p4, 1, 'DataConnectionString', @p5), (@p4, 2, 'DataConnectionString', 'INSERT INTO none VALUES (1)')",
                         s, s & "a", "INSERT INTO " & s & " VALUES ('s')", "INSERT INTO " & s & " VALUES ('a')", s & "f", "INSERT INTO " & s & " VALUES ('f')")
        Dim ret As ProcessManager.ProcessHelper = Run("InstallStructure", New KeyValuePairs("StructureId", s))
        Assert.True(ret.Success, If(ret.LastException Is Nothing, "", ret.LastException.ToString()))
        ' "a,s" with no repeated name shows that the cycle installed each structure exactly once;
        ' the ApplicationServices link of s & "a" wrote to the same table.
        Assert.Equal("a,s", Database.Scalar("SELECT GROUP_CONCAT(Name ORDER BY Name) FROM " & s))
        ' Both structures in the cycle end up with Installed = 1, giving a sum of 2.
        Assert.Equal(2L, CLng(Database.Scalar("SELECT SUM(Installed) FROM Structures WHERE StructureId IN (@p0, @p1)", s, s & "a")))

        Dim failed As ProcessManager.ProcessHelper = Run("InstallStructure", New KeyValuePairs("StructureId", s & "f"))
        Assert.False(failed.Success)
        ' No 'f' row remains, so the failed structure's first link was undone along with the
        ' failure, and its Installed flag stays 0.
        Assert.Equal(0L, CLng(Database.Scalar("SELECT COUNT(*) FROM " & s & " WHERE Name = 'f'")))
        Assert.Equal(0L, CLng(Database.Scalar("SELECT Installed FROM Structures WHERE StructureId = @p0", s & "f")))
    End Sub

End Class
