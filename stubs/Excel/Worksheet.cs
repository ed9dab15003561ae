// Worksheets and ranges of the Excel stand-in (see Application.cs), over the sheet's Open XML cells.
using System;
using System.Collections.Generic;
using System.Linq;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using Xml = DocumentFormat.OpenXml.Spreadsheet;

namespace Microsoft.Office.Interop.Excel
{
    public class Worksheet
    {
        internal const int LastRow = 1048576, LastColumn = 16384;
        private readonly Workbook workbook;
        private readonly string name;
        private readonly WorksheetPart part;

        internal Worksheet(Workbook workbook, string name, WorksheetPart part)
        {
            this.workbook = workbook;
            this.name = name;
            this.part = part;
            Number();
        }

        public Range UsedRange => new Range(this, UsedArea(), Listing.Cells);
        public Range Columns => new Range(this, new Area(1, 1, LastRow, LastColumn), Listing.Columns);
        public Range Rows => new Range(this, new Area(1, 1, LastRow, LastColumn), Listing.Rows);

        private SheetData Data => part.Worksheet.GetFirstChild<SheetData>();

        private IEnumerable<(Cell Cell, int Column, int Row)> Cells() => Data.Elements<Row>()
            .SelectMany(row => row.Elements<Cell>()).Select(cell =>
            {
                (int column, int row) = References.Parse(cell.CellReference);
                return (cell, column, row);
            });

        // Row and cell numbers may be left out in the file, each then following the one before it.
        private void Number()
        {
            uint rowNumber = 0;
            foreach (Row row in Data.Elements<Row>())
            {
                rowNumber = row.RowIndex?.Value ?? rowNumber + 1;
                row.RowIndex = rowNumber;
                int column = 0;
                foreach (Cell cell in row.Elements<Cell>())
                {
                    column = cell.CellReference?.Value is string reference ? References.Parse(reference).Column : column + 1;
                    cell.CellReference = References.Name(column, (int)rowNumber);
                }
            }
        }

        private Area UsedArea()
        {
            var cells = Cells().ToList();
            return cells.Count == 0 ? new Area(1, 1, 1, 1) : new Area(cells.Min(c => c.Row), cells.Min(c => c.Column),
                cells.Max(c => c.Row), cells.Max(c => c.Column));
        }

        internal int CountFilled(Area area) => Cells().Count(c => area.Holds(c.Row, c.Column)
            && (c.Cell.CellValue != null || c.Cell.CellFormula != null || c.Cell.InlineString != null));

        internal void DeleteColumns(int first, int last)
        {
            int count = last - first + 1;
            foreach (var (cell, column, row) in Cells().ToList())
            {
                if (column > last)
                {
                    cell.CellReference = References.Name(column - count, row);
                }
                else if (column >= first)
                {
                    cell.Remove();
                }
            }
            foreach (Row row in Data.Elements<Row>())
            {
                row.Spans = null;
            }
            Xml.Columns widths = part.Worksheet.GetFirstChild<Xml.Columns>();
            foreach (Xml.Column width in widths?.Elements<Xml.Column>().ToList() ?? new List<Xml.Column>())
            {
                var kept = References.Cut((int)width.Min.Value, (int)width.Max.Value, first, last);
                if (kept == null)
                {
                    width.Remove();
                    continue;
                }
                width.Min = (uint)kept.Value.From;
                width.Max = (uint)kept.Value.To;
            }
            if (widths != null && !widths.HasChildren)
            {
                widths.Remove();
            }
            Moved(true, first, last);
        }

        internal void DeleteRows(int first, int last)
        {
            int count = last - first + 1;
            foreach (Row row in Data.Elements<Row>().ToList())
            {
                int number = (int)row.RowIndex.Value;
                if (number > last)
                {
                    row.RowIndex = (uint)(number - count);
                    foreach (Cell cell in row.Elements<Cell>())
                    {
                        cell.CellReference = References.Name(References.Parse(cell.CellReference).Column, number - count);
                    }
                }
                else if (number >= first)
                {
                    row.Remove();
                }
            }
            Moved(false, first, last);
        }

        // After a deletion: the merged areas, the formulas and names, and the sheet's dimension.
        private void Moved(bool columns, int first, int last)
        {
            MergeCells merges = part.Worksheet.GetFirstChild<MergeCells>();
            foreach (MergeCell merge in merges?.Elements<MergeCell>().ToList() ?? new List<MergeCell>())
            {
                string kept = References.MoveArea(merge.Reference, columns, first, last);
                string[] ends = kept?.Split(':');
                if (ends == null || ends.Length < 2 || ends[0] == ends[1])
                {
                    merge.Remove();
                    continue;
                }
                merge.Reference = kept;
            }
            if (merges != null)
            {
                if (merges.HasChildren)
                {
                    merges.Count = (uint)merges.ChildElements.Count;
                }
                else
                {
                    merges.Remove();
                }
            }
            workbook.MoveReferences(name, columns, first, last);
            if (part.Worksheet.SheetDimension != null)
            {
                Area used = UsedArea();
                part.Worksheet.SheetDimension.Reference = References.Name(used.Left, used.Top)
                    + (used.Top == used.Bottom && used.Left == used.Right ? "" : ":" + References.Name(used.Right, used.Bottom));
            }
        }
    }

    internal enum Listing
    {
        Cells,
        Rows,
        Columns
    }

    internal readonly struct Area
    {
        internal Area(int top, int left, int bottom, int right)
        {
            Top = top;
            Left = left;
            Bottom = bottom;
            Right = right;
        }

        internal int Top { get; }
        internal int Left { get; }
        internal int Bottom { get; }
        internal int Right { get; }

        internal bool Holds(int row, int column) => row >= Top && row <= Bottom && column >= Left && column <= Right;
    }

    public class Range
    {
        private readonly Worksheet sheet;
        private readonly Area area;
        private readonly Listing listing;

        internal Range(Worksheet sheet, Area area, Listing listing)
        {
            this.sheet = sheet;
            this.area = area;
            this.listing = listing;
        }

        public int Row => area.Top;
        public int Column => area.Left;
        public Range Rows => new Range(sheet, area, Listing.Rows);
        public Range Columns => new Range(sheet, area, Listing.Columns);

        public int Count
        {
            get
            {
                int rows = area.Bottom - area.Top + 1, columns = area.Right - area.Left + 1;
                return listing == Listing.Rows ? rows : listing == Listing.Columns ? columns : rows * columns;
            }
        }

        // The n-th row of Rows or column of Columns, from 1; the column index is left out (Missing).
        public object this[object RowIndex, object ColumnIndex]
        {
            get
            {
                int n = Convert.ToInt32(RowIndex);
                switch (listing)
                {
                    case Listing.Rows:
                        return new Range(sheet, new Area(area.Top + n - 1, area.Left, area.Top + n - 1, area.Right), Listing.Rows);
                    case Listing.Columns:
                        return new Range(sheet, new Area(area.Top, area.Left + n - 1, area.Bottom, area.Left + n - 1), Listing.Columns);
                    default:
                        // On a plain range of cells, Excel's Item takes a row and a column offset
                        // within the range and gives that cell. This stub throws for such a range.
                        throw new NotSupportedException("The Excel stand-in indexes only the Rows and Columns of a range.");
                }
            }
        }

        // Reached by late binding.
        public object Delete()
        {
            // Excel's Range.Delete also deletes part of a sheet, moving the cells to its right
            // left or those below it up, and takes an optional Shift argument. This stub takes no
            // argument and handles only ranges that span every row or every column.
            if (area.Top == 1 && area.Bottom == Worksheet.LastRow)
            {
                sheet.DeleteColumns(area.Left, area.Right);
            }
            else if (area.Left == 1 && area.Right == Worksheet.LastColumn)
            {
                sheet.DeleteRows(area.Top, area.Bottom);
            }
            else
            {
                throw new NotSupportedException("The Excel stand-in deletes only whole rows and columns.");
            }
            return true;
        }

        internal double CountFilled() => sheet.CountFilled(area);
    }
}
