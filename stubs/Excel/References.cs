// Cell references of the Excel stand-in (see Application.cs): A1 names, and references moved as Excel moves them
// when whole columns or rows are deleted: one past the deleted ones moves back, an area loses its deleted part,
// and one whose every cell is deleted becomes #REF!.
using System;
using System.Text.RegularExpressions;

namespace Microsoft.Office.Interop.Excel
{
    internal static class References
    {
        // A string literal (left as it is), or a reference: an optional sheet, then a cell, an area of cells, whole
        // columns (A:C) or whole rows (1:3); not a function name, nor a part of a longer name.
        private static readonly Regex Token = new Regex(
            @"""(?:[^""]|"""")*""|(?<![\w.$'!\]])(?:(?<sheet>'(?:[^']|'')+'|[A-Za-z_][\w.]*)!)?" +
            @"(?<area>\$?[A-Za-z]{1,3}\$?\d+(?::\$?[A-Za-z]{1,3}\$?\d+)?|\$?[A-Za-z]{1,3}:\$?[A-Za-z]{1,3}|\$?\d+:\$?\d+)(?![\w(!])");

        private static readonly Regex End = new Regex(@"^(\$?)([A-Za-z]*)(\$?)(\d*)$");

        internal static (int Column, int Row) Parse(string name)
        {
            Match end = End.Match(name);
            return (ColumnNumber(end.Groups[2].Value), int.Parse(end.Groups[4].Value));
        }

        internal static string Name(int column, int row) => ColumnName(column) + row;

        private static int ColumnNumber(string letters)
        {
            int column = 0;
            foreach (char letter in letters.ToUpperInvariant())
            {
                column = column * 26 + letter - 'A' + 1;
            }
            return column;
        }

        private static string ColumnName(int column)
        {
            string letters = "";
            for (; column > 0; column = (column - 1) / 26)
            {
                letters = (char)('A' + (column - 1) % 26) + letters;
            }
            return letters;
        }

        // What stays of from..to when first..last are deleted, renumbered; null when nothing stays.
        internal static (int From, int To)? Cut(int from, int to, int first, int last)
        {
            int count = last - first + 1;
            if (to < first)
            {
                return (from, to);
            }
            if (from > last)
            {
                return (from - count, to - count);
            }
            int keptFrom = from < first ? from : first, keptTo = to > last ? to - count : first - 1;
            return keptTo < keptFrom ? null : (keptFrom, keptTo);
        }

        // A cell or an area (A1, A1:B2, A:B, 1:2, with or without $) after columns or rows first..last are deleted.
        internal static string MoveArea(string area, bool columns, int first, int last)
        {
            string[] ends = area.Split(':');
            Match from = End.Match(ends[0]), to = End.Match(ends[ends.Length - 1]);
            int part = columns ? 2 : 4;
            if (from.Groups[part].Value == "")
            {
                return area;
            }
            int Number(Match end) => columns ? ColumnNumber(end.Groups[2].Value) : int.Parse(end.Groups[4].Value);
            var kept = Cut(Number(from), Number(to), first, last);
            if (kept == null)
            {
                return null;
            }
            string Put(Match end, int number) => end.Groups[1].Value
                + (columns ? ColumnName(number) : end.Groups[2].Value) + end.Groups[3].Value
                + (columns ? end.Groups[4].Value : number.ToString());
            return ends.Length == 1 ? Put(from, kept.Value.From) : Put(from, kept.Value.From) + ":" + Put(to, kept.Value.To);
        }

        // A formula after columns or rows first..last of the sheet sheetName are deleted; its references without a
        // sheet name are to that sheet when own is true.
        internal static string Move(string formula, bool own, string sheetName, bool columns, int first, int last) =>
            string.IsNullOrEmpty(formula) ? formula : Token.Replace(formula, match =>
            {
                Group sheet = match.Groups["sheet"], area = match.Groups["area"];
                if (!area.Success || !(sheet.Success ? SameSheet(sheet.Value, sheetName) : own))
                {
                    return match.Value;
                }
                return (sheet.Success ? sheet.Value + "!" : "") + (MoveArea(area.Value, columns, first, last) ?? "#REF!");
            });

        private static bool SameSheet(string written, string sheetName) => string.Equals(sheetName,
            written.StartsWith("'") ? written.Substring(1, written.Length - 2).Replace("''", "'") : written,
            StringComparison.OrdinalIgnoreCase);
    }
}
