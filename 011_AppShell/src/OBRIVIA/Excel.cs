/*
 * Opens a workbook through an automation server created from a CLSID held in StringTable, then, on
 * each worksheet, scans columns and/or rows from the end of the used range down to index 1. On
 * every column or row whose CountA is zero, it invokes a late-bound member named by StringTable
 * slot 1. Each interop object it fetches goes to the aliased Marshal.ReleaseComObject once it is
 * no longer needed, innermost first. The finally block closes the workbook, the Workbooks
 * collection and the application, in that order.
 */
using System;
using System.Reflection;
using Marshal = OBRIVIA.ComObjects; // no COM here: see ComObjects.cs
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.Office.Interop.Excel;
using OBRIVIA.Exceptions;
using OBRIVIA.Utilities.General;

namespace OBRIVIA
{
    using Text;

    public class Excel
    {
        public Excel()
        {
        }

        /// <summary>
        /// Returns true when neither flag is set or when every sheet was processed, and false only
        /// if LocalizedException.ThrowLocalizedException returns after a failure; Path is passed
        /// unchanged to Workbooks.Open.
        /// </summary>
        public static bool ClearEmptyColumnsRows(string Path, bool ClearEmptyColumns, bool ClearEmptyRows)
        {
            // With both flags false, no server is started and the file is never opened.
            if (!ClearEmptyColumns & !ClearEmptyRows)
            {
                return true;
            }

            bool result;
            // Slot 0 is parsed as a Guid, so it must be a 36-character CLSID string; the type it
            // maps to is instantiated and cast to the interop Application.
            Application excelApp = (Application)Activator.CreateInstance(Marshal.GetTypeFromCLSID(new Guid(StringTable.GetStringSlot0())));
            excelApp.DisplayAlerts = false;
            excelApp.Visible = false;
            Workbooks workbooks = excelApp.Workbooks;
            Workbook workbook = workbooks.Open(Path);
            Sheets sheets = workbook.Sheets;
            try
            {
                foreach (Worksheet sheet in sheets)
                {
                    if (ClearEmptyColumns)
                    {
                        Range usedRange = sheet.UsedRange;
                        Range usedColumns = usedRange.Columns;
                        WorksheetFunction worksheetFunction = excelApp.WorksheetFunction;
                        // Starts at the last used column: a used range beginning at column 3 with
                        // 4 columns gives 4 + 3 - 1 = 6, and the loop visits 6, 5, ... 1,
                        // including columns left of the used range.
                        for (int columnIndex = usedColumns.Count + usedRange.Column - 1; columnIndex >= 1; columnIndex--)
                        {
                            Range sheetColumns = sheet.Columns;
                            // Missing.Value fills the unused second indexer argument, so this
                            // yields the whole column at columnIndex as a late-bound object.
                            object column = sheetColumns[columnIndex, Missing.Value];
                            // CountA counts non-empty cells, so zero means the column holds
                            // nothing.
                            if (worksheetFunction.CountA(column) == 0d)
                            {
                                // Calls the member named by slot 1 on the column with no
                                // arguments; the final true tells the late binder to ignore any
                                // return value.
                                NewLateBinding.LateCall(column, null, StringTable.GetStringSlot1(), new object[0], null, null, null, true);
                            }
                            // A fresh Columns collection and column are fetched on every pass, so
                            // both are released inside the loop.
                            if (!Util.IsBlank(column))
                            {
                                Marshal.ReleaseComObject(column);
                                column = null;
                            }
                            if (!Util.IsBlank(sheetColumns))
                            {
                                Marshal.ReleaseComObject(sheetColumns);
                                sheetColumns = null;
                            }
                        }
                        if (!Util.IsBlank(usedColumns))
                        {
                            Marshal.ReleaseComObject(usedColumns);
                            usedColumns = null;
                        }
                        if (!Util.IsBlank(usedRange))
                        {
                            Marshal.ReleaseComObject(usedRange);
                            usedRange = null;
                        }
                        if (!Util.IsBlank(worksheetFunction))
                        {
                            Marshal.ReleaseComObject(worksheetFunction);
                            worksheetFunction = null;
                        }
                    }
                    if (ClearEmptyRows)
                    {
                        Range usedRange = sheet.UsedRange;
                        Range usedRows = usedRange.Rows;
                        WorksheetFunction worksheetFunction = excelApp.WorksheetFunction;
                        // Same bound as for columns: rows 10 to 14 used (Row 10, Count 5) gives 5
                        // + 10 - 1 = 14, counting down to row 1.
                        for (int rowIndex = usedRows.Count + usedRange.Row - 1; rowIndex >= 1; rowIndex--)
                        {
                            Range sheetRows = sheet.Rows;
                            object row = sheetRows[rowIndex, Missing.Value];
                            if (worksheetFunction.CountA(row) == 0d)
                            {
                                NewLateBinding.LateCall(row, null, StringTable.GetStringSlot1(), new object[0], null, null, null, true);
                            }
                            if (!Util.IsBlank(row))
                            {
                                Marshal.ReleaseComObject(row);
                                row = null;
                            }
                            if (!Util.IsBlank(sheetRows))
                            {
                                Marshal.ReleaseComObject(sheetRows);
                                sheetRows = null;
                            }
                        }
                        if (!Util.IsBlank(usedRows))
                        {
                            Marshal.ReleaseComObject(usedRows);
                            usedRows = null;
                        }
                        if (!Util.IsBlank(usedRange))
                        {
                            Marshal.ReleaseComObject(usedRange);
                            usedRange = null;
                        }
                        if (!Util.IsBlank(worksheetFunction))
                        {
                            Marshal.ReleaseComObject(worksheetFunction);
                            worksheetFunction = null;
                        }
                    }
                    // Each sheet from the enumeration is released at the end of its own iteration.
                    if (!Util.IsBlank(sheet))
                    {
                        Marshal.ReleaseComObject(sheet);
                    }
                }
                result = true;
            }
            catch (Exception ex)
            {
                // result = false is reached only if this call returns instead of throwing.
                LocalizedException.ThrowLocalizedException(ex, LocalizedException.SeverityTypes.Error, null);
                result = false;
            }
            finally
            {
                if (!Util.IsBlank(sheets))
                {
                    Marshal.ReleaseComObject(sheets);
                    sheets = null;
                }
                // Close(1) passes a truthy SaveChanges value, so the workbook is saved before it
                // is closed and released.
                if (!Util.IsBlank(workbook))
                {
                    ((_Workbook)workbook).Close(1);
                    Marshal.ReleaseComObject(workbook);
                    workbook = null;
                }
                if (!Util.IsBlank(workbooks))
                {
                    workbooks.Close();
                    Marshal.ReleaseComObject(workbooks);
                    workbooks = null;
                }
                // The application is quit last, after every object obtained from it has been
                // released.
                if (!Util.IsBlank(excelApp))
                {
                    excelApp.Quit();
                    Marshal.ReleaseComObject(excelApp);
                    excelApp = null;
                }
            }
            return result;
        }
    }
}
