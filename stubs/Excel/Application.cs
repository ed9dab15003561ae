// Stand-in for Excel's automation object: the COM class Excel.Application and the types of
// Microsoft.Office.Interop.Excel through which 011's OBRIVIA/Excel.cs drives it. It holds only the members that
// Excel.cs calls (Range.Delete by late binding, the others through these types) and does their work itself on the
// .xlsx with Open XML:
// - Workbooks.Open reads the file into memory; Workbook.Sheets lists its worksheets in tab order;
// - Worksheet.UsedRange is the smallest area holding every cell that the sheet stores (A1 when it stores none);
//   Rows and Columns of a range list its rows and columns, and their indexer takes the n-th of them, from 1;
// - WorksheetFunction.CountA counts the cells of a range that hold a value or a formula;
// - Range.Delete on whole columns or rows removes them and moves the cells right of or below them left or up,
//   with the column widths, the merged areas, the formulas of every sheet and the workbook's defined names
//   (References.cs); conditional formats, validations, tables and drawings are not moved;
// - Workbook.Close(true) writes the workbook back to its file; Close(false), Workbooks.Close and Quit drop changes.
// Where COM would be asked for the class, it is found by its CLSID (Guid) or its ProgId among the loaded assemblies.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;

namespace Microsoft.Office.Interop.Excel
{
    [ProgId("Excel.Application"), Guid("00024500-0000-0000-C000-000000000046")]
    public class Application
    {
        public bool DisplayAlerts { get; set; } = true;
        public bool Visible { get; set; }
        public Workbooks Workbooks { get; } = new Workbooks();
        public WorksheetFunction WorksheetFunction { get; } = new WorksheetFunction();

        public void Quit() => Workbooks.Close();
    }

    public class Workbooks
    {
        private readonly List<Workbook> open = new List<Workbook>();

        public Workbook Open(string Filename)
        {
            var workbook = new Workbook(Filename, open);
            open.Add(workbook);
            return workbook;
        }

        public void Close()
        {
            foreach (Workbook workbook in open.ToArray())
            {
                workbook.Close(false);
            }
        }
    }

    public interface _Workbook
    {
        void Close(object SaveChanges);
    }

    public class Workbook : _Workbook
    {
        private readonly string path;
        private readonly List<Workbook> openList;
        private readonly MemoryStream content = new MemoryStream();
        private SpreadsheetDocument document;

        internal Workbook(string path, List<Workbook> openList)
        {
            byte[] bytes = File.ReadAllBytes(path);
            content.Write(bytes, 0, bytes.Length);
            document = SpreadsheetDocument.Open(content, true);
            this.path = path;
            this.openList = openList;
        }

        internal WorkbookPart Part => document.WorkbookPart;

        public Sheets Sheets => new Sheets(Part.Workbook.Sheets.Elements<Sheet>()
            .Select(sheet => Part.GetPartById(sheet.Id) is WorksheetPart part ? new Worksheet(this, sheet.Name, part) : null)
            .Where(sheet => sheet != null).ToList());

        // After a deletion on the sheet sheetName: the formulas of every sheet and the defined names. The chain of
        // calculations is dropped and the workbook is calculated anew when Excel next opens it.
        internal void MoveReferences(string sheetName, bool columns, int first, int last)
        {
            foreach (Sheet sheet in Part.Workbook.Sheets.Elements<Sheet>())
            {
                bool own = string.Equals(sheet.Name, sheetName, StringComparison.OrdinalIgnoreCase);
                foreach (CellFormula formula in (Part.GetPartById(sheet.Id) as WorksheetPart)?.Worksheet.Descendants<CellFormula>()
                    ?? Enumerable.Empty<CellFormula>())
                {
                    formula.Text = References.Move(formula.Text, own, sheetName, columns, first, last);
                    if (own && formula.Reference != null)
                    {
                        formula.Reference = References.MoveArea(formula.Reference, columns, first, last) ?? formula.Reference.Value;
                    }
                }
            }
            foreach (DefinedName name in Part.Workbook.DefinedNames?.Elements<DefinedName>() ?? Enumerable.Empty<DefinedName>())
            {
                name.Text = References.Move(name.Text, false, sheetName, columns, first, last);
            }
            if (Part.CalculationChainPart != null)
            {
                Part.DeletePart(Part.CalculationChainPart);
            }
            (Part.Workbook.CalculationProperties ??= new CalculationProperties()).FullCalculationOnLoad = true;
        }

        public void Close(object SaveChanges)
        {
            if (document == null)
            {
                return;
            }
            document.Dispose();
            document = null;
            if (Convert.ToBoolean(SaveChanges ?? false))
            {
                File.WriteAllBytes(path, content.ToArray());
            }
            openList.Remove(this);
        }
    }

    public class Sheets : IEnumerable
    {
        private readonly List<Worksheet> sheets;

        internal Sheets(List<Worksheet> sheets)
        {
            this.sheets = sheets;
        }

        public IEnumerator GetEnumerator() => sheets.GetEnumerator();
    }

    public class WorksheetFunction
    {
        public double CountA(object Arg1) => ((Range)Arg1).CountFilled();
    }
}
