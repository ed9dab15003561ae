/*
 * Tests OBRIVIA.Excel.ClearEmptyColumnsRows on workbooks the test writes itself. Workbook builds
 * one sheet per list of cells, written as inline strings; the method rewrites the file; Read then
 * lists the filled cells that remain as "reference=text". The second and third arguments choose
 * whether empty columns and empty rows are removed, and the expected references show cells
 * shifting left and up into the gaps. Each test instance owns a temporary folder that the
 * constructor creates and Dispose deletes together with its workbooks.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using Xunit;

namespace Backend.Tests
{
    public class ExcelTests : ProgramTest, IDisposable
    {
        /// <summary>
        /// xUnit builds a new instance for each test, so each test gets its own GUID-named folder
        /// and no two tests share files.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "xlsx_" + Guid.NewGuid().ToString("N"));

        public ExcelTests()
        {
            Directory.CreateDirectory(folder);
        }

        public void Dispose()
        {
            // The delete is recursive, so the workbooks written into the folder go with it.
            Directory.Delete(folder, true);
        }

        // A table with an empty column before it and one inside it, an empty row above it and one inside it.
        private static readonly string[][] Table =
        {
            new[] { "B2", "name" }, new[] { "D2", "age" }, new[] { "C3", null }, new[] { "B4", "ana" }, new[] { "D4", "30" }
        };

        [Fact]
        public void EmptyColumnsAndRowsAreRemovedFromEverySheet()
        {
            // The second sheet has "x" in A1 and "y" in A3. Row 2 is empty, so the sheet ends as
            // A1 and A2, which shows every sheet is processed and not just the first.
            string path = Workbook(Table, new[] { new[] { "A1", "x" }, new[] { "A3", "y" } });
            Assert.True(OBRIVIA.Excel.ClearEmptyColumnsRows(path, true, true));
            List<List<string>> sheets = Read(path);
            // Columns A and C and rows 1 and 3 hold no text; C3 exists but is empty, so it does
            // not count. Trace: B2→A1, D2→B1, B4→A2, D4→B2.
            Assert.Equal(new[] { "A1=name", "B1=age", "A2=ana", "B2=30" }, sheets[0]);
            Assert.Equal(new[] { "A1=x", "A2=y" }, sheets[1]);
        }

        [Fact]
        public void OnlyRowsAreRemovedWhenColumnsAreKept()
        {
            string path = Workbook(Table);
            Assert.True(OBRIVIA.Excel.ClearEmptyColumnsRows(path, false, true));
            // Only the rows move: row 2 becomes 1 and row 4 becomes 2. The letters B and D stay,
            // and the gaps in A and C remain.
            Assert.Equal(new[] { "B1=name", "D1=age", "B2=ana", "D2=30" }, Read(path)[0]);
        }

        [Fact]
        public void OnlyColumnsAreRemovedWhenRowsAreKept()
        {
            string path = Workbook(Table);
            Assert.True(OBRIVIA.Excel.ClearEmptyColumnsRows(path, true, false));
            // Only the columns move: B becomes A and D becomes B, while the row numbers 2 and 4
            // are kept.
            Assert.Equal(new[] { "A2=name", "B2=age", "A4=ana", "B4=30" }, Read(path)[0]);
        }

        [Fact]
        public void AFullTableStaysAsItIs()
        {
            var full = new[] { new[] { "A1", "name" }, new[] { "B1", "age" }, new[] { "A2", "ana" }, new[] { "B2", "30" } };
            string path = Workbook(full);
            Assert.True(OBRIVIA.Excel.ClearEmptyColumnsRows(path, true, true));
            Assert.Equal(full.Select(cell => cell[0] + "=" + cell[1]), Read(path)[0]);
        }

        [Fact]
        public void NothingAskedOpensNothing()
        {
            // With neither removal asked, the call returns true even though the path does not
            // exist, so the file is never opened.
            Assert.True(OBRIVIA.Excel.ClearEmptyColumnsRows(Path.Combine(folder, "missing.xlsx"), false, false));
        }

        // One worksheet for each list of cells (reference, text; no text: an empty cell).
        private string Workbook(params string[][][] sheets)
        {
            string path = Path.Combine(folder, Guid.NewGuid().ToString("N") + ".xlsx");
            using (var document = SpreadsheetDocument.Create(path, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook))
            {
                WorkbookPart workbook = document.AddWorkbookPart();
                workbook.Workbook = new Workbook(new Sheets());
                uint id = 1;
                foreach (string[][] cells in sheets)
                {
                    var data = new SheetData();
                    // A cell's row number is read from its reference after the first character.
                    // This holds only for one-letter columns, which is all the test data uses.
                    // Rows are appended in the order the cells list them.
                    foreach (var row in cells.GroupBy(cell => uint.Parse(cell[0].Substring(1))))
                    {
                        // A cell without text is written with only its reference, so the sheet
                        // really holds an empty cell such as C3.
                        data.Append(new Row(row.Select(cell => cell[1] == null ? new Cell { CellReference = cell[0] }
                            : new Cell { CellReference = cell[0], DataType = CellValues.InlineString, InlineString = new InlineString(new DocumentFormat.OpenXml.Spreadsheet.Text(cell[1])) }))
                        { RowIndex = row.Key });
                    }
                    WorksheetPart part = workbook.AddNewPart<WorksheetPart>();
                    part.Worksheet = new Worksheet(data);
                    // Sheet ids count up from 1, and the sheets are named Sheet1, Sheet2 and so
                    // on, in the order they are given.
                    workbook.Workbook.Sheets.Append(new Sheet { Id = workbook.GetIdOfPart(part), SheetId = id, Name = "Sheet" + id++ });
                }
            }
            return path;
        }

        // The filled cells of each worksheet (reference=text), in the order of the file.
        private static List<List<string>> Read(string path)
        {
            using (var document = SpreadsheetDocument.Open(path, false))
            {
                WorkbookPart workbook = document.WorkbookPart;
                return workbook.Workbook.Sheets.Elements<Sheet>().Select(sheet => ((WorksheetPart)workbook.GetPartById(sheet.Id)).Worksheet
                    .Descendants<Cell>().Where(cell => cell.InlineString != null)
                    .Select(cell => cell.CellReference.Value + "=" + cell.InnerText).ToList()).ToList();
            }
        }
    }
}
