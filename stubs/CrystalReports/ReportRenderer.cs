// The export formats of the Crystal Reports stand-in (see ReportDocument.cs): each report section (the report, then
// its subreports) as a title, its parameters, a heading row and the rows. PDF through PdfPig with the built-in
// Helvetica; Word (.docx) and Excel (.xlsx, for all three Excel kinds; ExcelRecord holds headings and rows only)
// through Open XML, where a NULL or an empty text is an empty cell; CrystalReport writes the layout back, with the
// current record selection formula.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using CrystalDecisions.Shared;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using UglyToad.PdfPig.Content;
using UglyToad.PdfPig.Core;
using UglyToad.PdfPig.Fonts;
using StandardEncoding = UglyToad.PdfPig.Fonts.Encodings.StandardEncoding;
using UglyToad.PdfPig.Fonts.Standard14Fonts;
using UglyToad.PdfPig.Writer;
using W = DocumentFormat.OpenXml.Wordprocessing;

namespace CrystalDecisions
{
    internal static class ReportRenderer
    {
        internal static byte[] Render(ExportFormatType format, List<ReportSection> sections, ReportLayout layout)
        {
            switch (format)
            {
                case ExportFormatType.PortableDocFormat: return Pdf(sections);
                // The real engine exports WordForWindows as a binary .doc file. Here it is an Open
                // XML .docx, matching Extension and ContentType below.
                case ExportFormatType.WordForWindows: return Word(sections);
                // The real engine writes Excel and ExcelRecord as .xls files and only
                // ExcelWorkbook as .xlsx. Here all three produce .xlsx.
                case ExportFormatType.Excel:
                case ExportFormatType.ExcelWorkbook: return Excel(sections, false);
                case ExportFormatType.ExcelRecord: return Excel(sections, true);
                // The real engine writes a binary .rpt file here. This stub writes the JSON layout
                // as UTF-8.
                case ExportFormatType.CrystalReport: return Encoding.UTF8.GetBytes(layout.Serialize());
                // The real engine also exports to formats such as RichText, EditableRTF, HTML and
                // separated or plain text. This stub refuses every format not listed above.
                default: throw new NotSupportedException("The stand-in does not export to " + format + ".");
            }
        }

        internal static string ContentType(ExportFormatType format)
        {
            switch (format)
            {
                case ExportFormatType.PortableDocFormat: return "application/pdf";
                case ExportFormatType.WordForWindows: return "application/vnd.openxmlformats-officedocument.wordprocessingml.document";
                case ExportFormatType.CrystalReport: return "application/octet-stream";
                default: return "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet";
            }
        }

        internal static string Extension(ExportFormatType format)
        {
            switch (format)
            {
                case ExportFormatType.PortableDocFormat: return ".pdf";
                case ExportFormatType.WordForWindows: return ".docx";
                case ExportFormatType.CrystalReport: return ".rpt";
                default: return ".xlsx";
            }
        }

        private static string ParameterLine(KeyValuePair<string, object> parameter) => parameter.Key + ": " + ReportQuery.Text(parameter.Value);

        private static byte[] Pdf(List<ReportSection> sections)
        {
            const double margin = 40, size = 10, line = 14;
            var builder = new PdfDocumentBuilder();
            // Every PDF uses only these two built-in fonts, whatever fonts the layout might name.
            // The real engine embeds or references the fonts the report is designed with.
            PdfDocumentBuilder.AddedFont regular = builder.AddStandard14Font(Standard14Font.Helvetica);
            PdfDocumentBuilder.AddedFont bold = builder.AddStandard14Font(Standard14Font.HelveticaBold);
            PdfPageBuilder page = null;
            double y = 0, width = 0;

            void Write(string text, double x, double fontSize, PdfDocumentBuilder.AddedFont font, double room)
            {
                text = PdfText(text.Length > 200 ? text.Substring(0, 200) : text);
                while (text.Length > 0 && Width(page, text, fontSize, font) > room)
                    text = text.Substring(0, text.Length - 1);
                if (text.Length > 0)
                    page.AddText(text, fontSize, new PdfPoint(x, y), font);
            }

            void NextLine(double height)
            {
                y -= height;
                if (page == null || y < margin)
                {
                    page = builder.AddPage(PageSize.A4);
                    width = page.PageSize.Width - 2 * margin;
                    y = page.PageSize.Height - margin - height;
                }
            }

            foreach (ReportSection section in sections)
            {
                NextLine(line * 2);
                Write(section.Title, margin, 16, bold, width);
                foreach (KeyValuePair<string, object> parameter in section.Parameters)
                {
                    NextLine(line);
                    Write(ParameterLine(parameter), margin, size, regular, width);
                }
                double column = width / section.Headings.Count;
                NextLine(line * 1.5);
                for (int i = 0; i < section.Headings.Count; i++)
                    Write(section.Headings[i], margin + i * column, size, bold, column - 4);
                foreach (object[] row in section.Rows)
                {
                    NextLine(line);
                    for (int i = 0; i < row.Length; i++)
                        Write(ReportQuery.Text(row[i]), margin + i * column, size, regular, column - 4);
                }
            }
            return builder.Build();
        }

        private static double Width(PdfPageBuilder page, string text, double size, PdfDocumentBuilder.AddedFont font)
        {
            IReadOnlyList<Letter> letters = page.MeasureText(text, size, new PdfPoint(0, 0), font);
            return letters.Count == 0 ? 0 : letters[letters.Count - 1].EndBaseLine.X;
        }

        /// <summary>
        /// The text in the characters of the built-in fonts' StandardEncoding (PdfPig writes any other as a wrong
        /// glyph or refuses it): a letter outside it is written without its accent where that is inside, else as '?'.
        /// </summary>
        private static string PdfText(string text)
        {
            bool Holds(char c) => StandardEncoding.Instance.ContainsName(GlyphList.AdobeGlyphList.UnicodeCodePointToName(c));

            var result = new StringBuilder();
            foreach (char c in text)
            {
                char plain = c.ToString().Normalize(NormalizationForm.FormD)[0];
                result.Append(char.IsControl(c) ? ' ' : Holds(c) ? c : Holds(plain) ? plain : '?');
            }
            return result.ToString();
        }

        private static byte[] Word(List<ReportSection> sections)
        {
            using (var stream = new MemoryStream())
            {
                using (WordprocessingDocument document = WordprocessingDocument.Create(stream, WordprocessingDocumentType.Document))
                {
                    var body = new W.Body();
                    foreach (ReportSection section in sections)
                    {
                        body.Append(Paragraph(section.Title, true, 32));
                        foreach (KeyValuePair<string, object> parameter in section.Parameters)
                            body.Append(Paragraph(ParameterLine(parameter), false, 0));
                        var table = new W.Table(new W.TableProperties(new W.TableBorders(
                            new W.TopBorder { Val = W.BorderValues.Single, Size = 4 },
                            new W.LeftBorder { Val = W.BorderValues.Single, Size = 4 },
                            new W.BottomBorder { Val = W.BorderValues.Single, Size = 4 },
                            new W.RightBorder { Val = W.BorderValues.Single, Size = 4 },
                            new W.InsideHorizontalBorder { Val = W.BorderValues.Single, Size = 4 },
                            new W.InsideVerticalBorder { Val = W.BorderValues.Single, Size = 4 })),
                            new W.TableGrid(section.Headings.Select(h => new W.GridColumn { Width = (9000 / section.Headings.Count).ToString() })));
                        table.Append(new W.TableRow(section.Headings.Select(h => new W.TableCell(Paragraph(h, true, 0)))));
                        foreach (object[] row in section.Rows)
                            table.Append(new W.TableRow(row.Select(v => new W.TableCell(Paragraph(ReportQuery.Text(v), false, 0)))));
                        body.Append(table);
                        body.Append(new W.Paragraph());
                    }
                    document.AddMainDocumentPart().Document = new W.Document(body);
                }
                return stream.ToArray();
            }
        }

        private static W.Paragraph Paragraph(string text, bool bold, int halfPoints)
        {
            var properties = new W.RunProperties();
            if (bold)
                properties.Append(new W.Bold());
            if (halfPoints > 0)
                properties.Append(new W.FontSize { Val = halfPoints.ToString() });
            return new W.Paragraph(new W.Run(properties, new W.Text(text) { Space = SpaceProcessingModeValues.Preserve }));
        }

        private static byte[] Excel(List<ReportSection> sections, bool recordsOnly)
        {
            using (var stream = new MemoryStream())
            {
                using (SpreadsheetDocument document = SpreadsheetDocument.Create(stream, SpreadsheetDocumentType.Workbook))
                {
                    WorkbookPart workbook = document.AddWorkbookPart();
                    var sheets = new Sheets();
                    workbook.Workbook = new Workbook(sheets);
                    uint sheetId = 0;
                    foreach (ReportSection section in sections)
                    {
                        var data = new SheetData();
                        if (!recordsOnly)
                        {
                            AddRow(data, new object[] { section.Title });
                            foreach (KeyValuePair<string, object> parameter in section.Parameters)
                                AddRow(data, new[] { parameter.Key, parameter.Value });
                        }
                        AddRow(data, section.Headings.ToArray<object>());
                        foreach (object[] row in section.Rows)
                            AddRow(data, row);
                        WorksheetPart worksheet = workbook.AddNewPart<WorksheetPart>();
                        worksheet.Worksheet = new Worksheet(data);
                        sheetId++;
                        sheets.Append(new Sheet { Id = workbook.GetIdOfPart(worksheet), SheetId = sheetId, Name = SheetName(section.Title, sheetId, sheets) });
                    }
                }
                return stream.ToArray();
            }
        }

        private static void AddRow(SheetData data, object[] values)
        {
            uint index = (uint)data.ChildElements.Count + 1;
            var row = new Row { RowIndex = index };
            for (int i = 0; i < values.Length; i++)
            {
                object value = values[i];
                if (value == null || value as string == "")
                    continue; // a NULL or an empty text is an empty cell
                var cell = new Cell { CellReference = ColumnName(i) + index };
                if (value is bool flag)
                {
                    cell.DataType = CellValues.Boolean;
                    cell.CellValue = new CellValue(flag ? "1" : "0");
                }
                else if (value is decimal || value is double || value is float || value is int || value is long || value is short || value is byte || value is uint || value is ulong || value is sbyte || value is ushort)
                {
                    cell.DataType = CellValues.Number;
                    cell.CellValue = new CellValue(ReportQuery.Text(value));
                }
                else
                {
                    cell.DataType = CellValues.InlineString;
                    cell.InlineString = new InlineString(new Text(ReportQuery.Text(value)) { Space = SpaceProcessingModeValues.Preserve });
                }
                row.Append(cell);
            }
            data.Append(row);
        }

        private static string ColumnName(int index)
        {
            string name = "";
            for (int n = index + 1; n > 0; n = (n - 1) / 26)
                name = (char)('A' + (n - 1) % 26) + name;
            return name;
        }

        /// <summary>The title as a sheet name (at most 31 characters, none of []:*?/\), else Sheet and its number.</summary>
        private static string SheetName(string title, uint number, Sheets sheets)
        {
            string name = new string(title.Where(c => "[]:*?/\\".IndexOf(c) < 0).ToArray()).Trim();
            if (name.Length > 31)
                name = name.Substring(0, 31);
            bool taken = sheets.Elements<Sheet>().Any(s => string.Equals(s.Name?.Value, name, StringComparison.OrdinalIgnoreCase));
            return name.Length == 0 || taken ? "Sheet" + number : name;
        }
    }
}
