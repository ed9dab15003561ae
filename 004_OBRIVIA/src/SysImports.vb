' Runs configured data imports. An import record, looked up by id, decides whether the uploaded
' file is an Excel workbook. If it is, every sheet is read through the Open XML SDK into a
' DataTable, serialized to JSON text, and handed to the record's configured process under a single
' key. Each import attempt, whether it succeeds or fails, is logged through a stored procedure
' with its start and end time. Cell text is resolved from shared strings or rebuilt from date
' serials according to the cell's number format, and column letters are turned into zero-based
' positions. A separate entry point returns script that sends the browser to the import's template
' file.
Imports OBRIVIA.Objects
Imports OBRIVIA.Data
Imports OBRIVIA.Utilities
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Processing
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Text
Imports OBRIVIA.Security

Public Class SysImports

    Public Shared Function GetImportSettings(ByVal Entity As EntityObject, ByVal ImportId As String, ByVal FileName As String, ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        ' StartTime is taken before the record lookup, so the logged duration covers the lookup,
        ' the conversion and the process run.
        Dim StartTime = Now()
        Try
            Dim Import As New EntityObject(LocalizedApplication.Current.Strings.SysImportsSource, LocalizedApplication.Current.Strings.ImportIdWherePrefix & ImportId & LocalizedApplication.Current.Strings.ImportIdWhereSuffix, Ret.ConfToken)
            Dim data As String = Nothing
            ' For any other import type, data stays Nothing and the process still runs with that
            ' empty value.
            If Import(LocalizedApplication.Current.Strings.ImportTypeColumn) = LocalizedApplication.Current.Strings.ExcelImport Then

                data = ExcelToJSON(FileName, Import(LocalizedApplication.Current.Strings.SuccessDeleteFileColumn), Import(LocalizedApplication.Current.Strings.ErrorDeleteFileColumn), Ret)
            End If
            Dim oProcess As New ProcessManager(Import(LocalizedApplication.Current.Strings.ProcessIdColumn), Ret.ConfToken)

            Dim coll = {New KeyValuePairs(LocalizedApplication.Current.Strings.ExcelData, data)}

            ' The process receives the caller's entity and one key/value pair holding the JSON.
            ' Its JSCode is passed back to the caller only on success.
            Dim RetProcess As ProcessManager.ProcessHelper = oProcess.run(Entity, coll, True)
            If RetProcess.Success Then
                Ret.JSCode = RetProcess.JSCode
                Ret.Success = True
                LogImport(ImportId, Ret.ConfToken.UserSecurity.UserId, Ret.Success, Nothing, FileName, StartTime, Ret)

            Else
                Ret.Success = False
                Ret.LastException = RetProcess.LastException
                LogImport(ImportId, Ret.ConfToken.UserSecurity.UserId, Ret.Success, RetProcess.LastException.Message, FileName, StartTime, Ret)
            End If

            Return Ret.Success
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            ' Errors from the lookup, the conversion or the process end up here and are logged
            ' with their message. If logging itself fails, LogImport throws a LocalizedException
            ' out of this Catch.
            LogImport(ImportId, Ret.ConfToken.UserSecurity.UserId, Ret.Success, ex.Message, FileName, StartTime, Ret)
            Return False
        End Try

    End Function
    Private Shared Sub LogImport(ImportId As String, UserId As String, Success As Boolean, ErrorMessage As String, Filename As String, StartTime As Date, ByRef Ret As ProcessManager.ProcessHelper)
        Try
            Dim DM As New DataManager(LocalizedApplication.Current.ConnectionString, False, Nothing)
            Dim Keys = New BaseCollection()
            Keys(LocalizedApplication.Current.Strings.ImportIdSQlColumn) = ImportId
            Keys(LocalizedApplication.Current.Strings.UserIdSqlColumn) = UserId
            Keys(LocalizedApplication.Current.Strings.SuccessColumn) = Success
            ' A successful run passes Nothing for the message, which is stored as a database null
            ' rather than as text.
            Keys(LocalizedApplication.Current.Strings.ErrorMessageColumn) = If(ErrorMessage Is Nothing, DBNull.Value, ErrorMessage)

            Keys(LocalizedApplication.Current.Strings.FileNameColumn) = Filename

            Keys(LocalizedApplication.Current.Strings.StartSQlColumn) = StartTime
            ' The end time is read when the log row is written.
            Keys(LocalizedApplication.Current.Strings.EndColumn) = Now()
            DM.ExecuteStored(LocalizedApplication.Current.Strings.LogImportStore, Keys)

            DM.Close()
        Catch ex As Exception
            ' Any failure, including one from the stored procedure call, is rethrown as a
            ' LocalizedException carrying the log-specific message and the original exception.
            Throw New LocalizedException(ex, LocalizedApplication.Current.Strings.LogImportIssue, LocalizedException.SeverityTypes.Exception, Nothing)
        End Try


    End Sub
    Public Shared Function ExcelToJSON(ByVal Path As String, ByVal SuccessDeleteFile As Boolean, ByVal ErrorDeleteFile As Boolean, ByRef Ret As ProcessManager.ProcessHelper) As String
        Dim Imprsnt As New Impersonate

        Dim success As Boolean = False
        Try
            ' Impersonation starts before the existence check and the file open, so both run under
            ' the impersonated identity. It is undone in Finally on every path.
            Imprsnt.startImpersonation()

            If Not File.Exists(Ret.ConfToken.MapPath(Path)) Then
                Throw New LocalizedException(LocalizedApplication.Current.Strings.FileNotExist & Path, LocalizedException.SeverityTypes.Exception, Nothing)
            End If


            ' The JSON is assembled as text: each sheet contributes a name wrapper, its serialized
            ' table and a trailing separator.
            Dim Data = LocalizedApplication.Current.Strings.JSONSyntaxStart

            Using doc As SpreadsheetDocument = SpreadsheetDocument.Open(Ret.ConfToken.MapPath(Path), False)
                For Each Sheet As Sheet In doc.WorkbookPart.Workbook.Sheets
                    ' Decomposing the sheet name to FormD separates accented letters into base
                    ' letters and combining marks before the pattern removes characters, so the
                    ' key depends only on what the pattern keeps.
                    Data = Data & LocalizedApplication.Current.Strings.JSONObjectStartName & Regex.Replace(Sheet.Name.ToString().Normalize(NormalizationForm.FormD), LocalizedApplication.Current.Strings.NonStandardCharactersRegex, LocalizedApplication.Current.Strings.EmptyString) & LocalizedApplication.Current.Strings.JSONObjectStartQuotation
                    Dim dt As New DataTable
                    ' Each sheet is resolved to its worksheet part through its relationship id.
                    ' Only rows present in SheetData are visited, so rows absent from the file
                    ' produce no DataTable row.
                    For Each excelRow As DocumentFormat.OpenXml.Spreadsheet.Row In TryCast(doc.WorkbookPart.GetPartById(Sheet.Id.Value), WorksheetPart).Worksheet.GetFirstChild(Of SheetData)().Descendants(Of Row)()
                        ' Row index 1 is treated as the header, and its cells become column names
                        ' in the order they appear. Every other row appends exactly one DataTable
                        ' row.
                        If excelRow.RowIndex.Value = 1 Then
                            For Each excelCell As Cell In excelRow.Descendants(Of Cell)()
                                dt.Columns.Add(Regex.Replace(GetValue(doc, excelCell).Normalize(NormalizationForm.FormD), LocalizedApplication.Current.Strings.NonStandardCharactersRegex, LocalizedApplication.Current.Strings.EmptyString))
                            Next
                        Else

                            dt.Rows.Add()
                            For Each excelCell As Cell In excelRow.Descendants(Of Cell)()
                                ' Values are placed by their cell reference, not by their order in
                                ' the row, so a row with blank gaps still lands in the right
                                ' columns; B7 goes to position 1. Cells to the right of the last
                                ' header column are dropped.
                                Dim pos As Integer = GetColumnIndex(excelCell)
                                If pos < dt.Columns.Count Then
                                    dt.Rows(dt.Rows.Count - 1)(pos) = GetValue(doc, excelCell)
                                    ' Empty text becomes DBNull, so an empty cell is serialized as
                                    ' null.
                                    If dt.Rows(dt.Rows.Count - 1)(pos) = LocalizedApplication.Current.Strings.EmptyString Then
                                        dt.Rows(dt.Rows.Count - 1)(pos) = DBNull.Value
                                    End If
                                End If

                            Next
                        End If

                    Next
                    Data = Data & Newtonsoft.Json.JsonConvert.SerializeObject(dt) & LocalizedApplication.Current.Strings.DotReplacementString

                Next

            End Using
            ' The last character of the text, which follows the final sheet's table, is cut before
            ' the closing text is appended.
            Data = Data.Substring(0, Data.Length - 1) & LocalizedApplication.Current.Strings.CloseArray
            success = True
            Return Data

        Catch ex As Exception
            success = False
            ' The success flag stays False on this path, so the Finally block applies the
            ' delete-on-error setting.
            Throw New LocalizedException(ex, LocalizedApplication.Current.Strings.ImportExcelError & Path, LocalizedException.SeverityTypes.Exception, Nothing)
        Finally
            ' Deletion follows the outcome: SuccessDeleteFile applies after a completed
            ' conversion, and ErrorDeleteFile applies after any failure. On the missing-file
            ' failure, the existence check skips the delete.
            If (success And SuccessDeleteFile) OrElse (Not success And ErrorDeleteFile) Then
                If File.Exists(Ret.ConfToken.MapPath(Path)) Then

                    Dim di As DirectoryInfo = New DirectoryInfo(Ret.ConfToken.MapPath(Path))

                    ' Entries are counted before deleting. If this file is the only match in its
                    ' folder, the folder is removed as well.
                    If di.Parent.GetFileSystemInfos(LocalizedApplication.Current.Strings.SearchAllString).Length > 1 Then
                        File.Delete(Ret.ConfToken.MapPath(Path))
                    Else
                        File.Delete(Ret.ConfToken.MapPath(Path))
                        di.Parent.Delete()
                    End If
                End If
            End If
            Imprsnt.undoImpersonation()
        End Try

    End Function
    ''' <summary>
    ''' Returns a cell's text. Shared-string cells are looked up in the workbook's shared string
    ''' table by their stored index. Other cells that carry a style are interpreted through their
    ''' number format id, and unstyled cells return their raw stored text.
    ''' </summary>
    Private Shared Function GetValue(doc As SpreadsheetDocument, excelCell As Cell) As String
        If excelCell.CellValue Is Nothing Then
            Return LocalizedApplication.Current.Strings.EmptyString
        End If

        Dim value As String = excelCell.CellValue.InnerText
        If excelCell.DataType IsNot Nothing AndAlso excelCell.DataType.Value = CellValues.SharedString Then

            Return doc.WorkbookPart.SharedStringTablePart.SharedStringTable.ChildElements(Integer.Parse(value)).InnerText
        Else
            If excelCell.StyleIndex IsNot Nothing Then
                Dim styleIndexValue = CInt(excelCell.StyleIndex.Value)
                Dim formatId As UInt32
                ' The style index selects a CellFormat, and its NumberFormatId separates built-in
                ' formats (below 164) from custom ones.
                formatId = TryCast(doc.WorkbookPart.WorkbookStylesPart.Stylesheet.CellFormats.ChildElements.Item(Integer.Parse(excelCell.StyleIndex.InnerText)), CellFormat).NumberFormatId.Value
                ' A custom format (164 onward) is a date only when its code, without quoted text and bracketed parts, holds day, month, year or time letters.
                If formatId >= 164 Then
                    Dim customFormat As NumberingFormat = doc.WorkbookPart.WorkbookStylesPart.Stylesheet.NumberingFormats?.Elements(Of NumberingFormat)().FirstOrDefault(Function(n) n.NumberFormatId.Value = formatId)
                    If customFormat IsNot Nothing AndAlso Not Regex.IsMatch(Regex.Replace(customFormat.FormatCode.Value, """[^""]*""|\[[^\]]*\]", ""), "[dmyhs]", RegexOptions.IgnoreCase) Then Return value
                End If

                ' A custom id that passes the check above but is greater than 187 is not in the
                ' date list, so it falls to Case Else and returns its raw serial text.
                Select Case formatId
                    ' These are the built-in date/time format ids plus custom date ids from 164 onward.
                    ' A cell with any of these ids is converted as an OLE Automation date.
                    Case 14, 15, 16, 17, 18, 19, 20, 21, 22, 30, 34, 45, 46, 47, 51, 52, 53, 55, 56, 58, 164, 165, 166, 167, 168, 169, 170, 171, 172, 173, 174, 175, 176, 177, 178, 179, 180, 181, 182, 183, 184, 185, 186, 187
                        ' The serial is split into whole days and a day fraction, and which part
                        ' is non-zero picks the output. For example, 0.25 gives a long time string
                        ' for 06:00, 45000 gives a short date, and 45000.5 gives the full date
                        ' with a 12:00 time. Formatting follows the current culture.
                        Dim intPart As Decimal = Math.Truncate(Convert.ToDecimal(value.Replace(LocalizedApplication.Current.Strings.DotReplaceString, LocalizedApplication.Current.Strings.DotReplacementString)))
                        Dim decPart As Decimal = Convert.ToDecimal(value.Replace(LocalizedApplication.Current.Strings.DotReplaceString, LocalizedApplication.Current.Strings.DotReplacementString)) - intPart
                        Dim dt As Date
                        If intPart = 0 Then
                            dt = Date.FromOADate(Convert.ToDouble(intPart))
                            dt = dt.AddDays(Convert.ToDouble(decPart))
                            Return dt.ToLongTimeString
                        ElseIf decPart = 0 Then
                            dt = Date.FromOADate(Convert.ToDouble(intPart))
                            Return dt.ToShortDateString
                        Else
                            dt = Date.FromOADate(Convert.ToDouble(intPart))
                            dt = dt.AddDays(Convert.ToDouble(decPart))
                            Return dt.ToString
                        End If
                    ' For General (0) and the built-in two-decimal format (2), numeric text is
                    ' parsed after the separator replacement and returned as the number's string
                    ' form. Non-numeric text is returned unchanged.
                    Case 0, 2
                        If IsNumeric(value) Then
                            Return Double.Parse(value.Replace(LocalizedApplication.Current.Strings.DotReplaceString, LocalizedApplication.Current.Strings.DotReplacementString))

                        Else
                            Return excelCell.CellValue.InnerText
                        End If

                    Case Else
                        Return excelCell.CellValue.InnerText
                End Select

            End If
            Return value
        End If

    End Function

    ''' <summary>
    ''' Converts the letters of a reference such as AB12 into a zero-based column position, returned
    ''' as text. The first letter sets A=0 and B=1, and each later letter computes (n + 1) * 26 plus
    ''' its own value. So AB gives (0 + 1) * 26 + 1 = 27, and BA gives (1 + 1) * 26 + 0 = 52.
    ''' Reading stops at the first non-letter.
    ''' </summary>
    Private Shared Function GetColumnIndex(excelCell As Cell) As String
        Dim n As Integer = 0
        Dim name As String = excelCell.CellReference.ToString().ToUpper
        Dim count As Integer = 0
        For Each c As Char In name
            If Char.IsLetter(c) Then
                count += 1
                Dim lv As Integer = Asc(c) - 65
                ' The count check keeps a leading A, whose value is 0, from being treated as if no
                ' letter had been read yet, so AA gives 26 rather than 0.
                If (n = 0 And count = 1) Then
                    n = lv
                Else
                    n = (n + 1) * 26 + lv

                End If
            Else
                Return CStr(n)
            End If
        Next
        Return CStr(n)
    End Function

    ''' <summary>
    ''' Looks up the import record and maps its template file name to a server path. It then returns
    ''' script that sets window.location to the resolved download link; the file itself is not read
    ''' here.
    ''' </summary>
    Public Shared Function DownloadTemplate(ByVal Entity As EntityObject, ByVal ImportId As String, ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        Const DUrlJS = "window.location='{0}'"
        Try
            Dim Import As New EntityObject(LocalizedApplication.Current.Strings.SysImportsSource, LocalizedApplication.Current.Strings.ImportIdWherePrefix & ImportId & LocalizedApplication.Current.Strings.ImportIdWhereSuffix, Ret.ConfToken)


            Dim dwnld As New Download
            dwnld.Path = Ret.ConfToken.MapPath(Import(LocalizedApplication.Current.Strings.FileName))
            Ret.JSCode = String.Format(DUrlJS, Ret.ConfToken.ResolveUrl(dwnld.GetLink(False, Nothing)))
            Ret.Success = True
            Return Ret.Success
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function


End Class
