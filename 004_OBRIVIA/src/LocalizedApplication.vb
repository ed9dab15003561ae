''' <summary>
''' The names and texts of the Excel imports (SysImports) and of the structure install (StructuresObjects): the
''' connection, the import object and its columns, the import log procedure and its parameters, the JSON pieces of
''' the converted workbook, the structure queries and columns (database/004_quartz.sql), the messages.
''' </summary>
Friend NotInheritable Class LocalizedApplication

    Private Sub New()
    End Sub

    Friend NotInheritable Class Current

        Private Sub New()
        End Sub

        ''' <summary>The connection that holds the imports, their log and the structures.</summary>
        Public Const ConnectionString As String = "ApplicationServices"

        Friend NotInheritable Class Strings

            Private Sub New()
            End Sub

#Region " Imports "
            Public Const SysImportsSource As String = "SysImport"
            Public Const ImportIdWherePrefix As String = "ImportId = '"
            Public Const ImportIdWhereSuffix As String = "'"
            Public Const ImportTypeColumn As String = "ImportType"
            Public Const ExcelImport As String = "Excel"
            Public Const SuccessDeleteFileColumn As String = "SuccessDeleteFile"
            Public Const ErrorDeleteFileColumn As String = "ErrorDeleteFile"
            Public Const ProcessIdColumn As String = "ProcessId"
            ''' <summary>The import's template file.</summary>
            Public Const FileName As String = "FileName"
            ''' <summary>The parameter that carries the workbook's JSON to the import's process.</summary>
            Public Const ExcelData As String = "ExcelData"
            Public Const LogImportStore As String = "SysImports_Log"
            Public Const ImportIdSQlColumn As String = "ImportId"
            Public Const UserIdSqlColumn As String = "UserId"
            Public Const SuccessColumn As String = "Success"
            Public Const ErrorMessageColumn As String = "ErrorMessage"
            Public Const FileNameColumn As String = "FileName"
            Public Const StartSQlColumn As String = "StartTime"
            Public Const EndColumn As String = "EndTime"
#End Region

#Region " Workbook to JSON "
            Public Const JSONSyntaxStart As String = "{"
            Public Const JSONObjectStartName As String = """"
            Public Const JSONObjectStartQuotation As String = """:"
            ''' <summary>What a sheet's name and a column's name keep.</summary>
            Public Const NonStandardCharactersRegex As String = "[^A-Za-z0-9_]"
            Public Const EmptyString As String = ""
            ''' <summary>The sheets' separator; also the decimal comma a number's point is read as.</summary>
            Public Const DotReplacementString As String = ","
            Public Const DotReplaceString As String = "."
            Public Const CloseArray As String = "}"
            Public Const SearchAllString As String = "*"
#End Region

#Region " Structures "
            Public Const StructuresSqlCommand As String = "SELECT d.RequiredStructureId FROM StructureDependencies d WHERE d.StructureId = '{0}' ORDER BY d.RequiredStructureId"
            Public Const StructureColumn As String = "RequiredStructureId"
            Public Const StructureLinksSqlCommand As String = "SELECT l.ConnStringId, l.LinkSql FROM StructureLinks l WHERE l.StructureId = '{0}' ORDER BY l.LinkOrder, l.LinkId"
            Public Const DatabaseColumn As String = "ConnStringId"
            Public Const LinkColumn As String = "LinkSql"
            Public Const StructureRefreshSqlCommand As String = "UPDATE Structures SET Installed = 1, InstallDate = NOW() WHERE StructureId = '{0}'"
            ''' <summary>Reloads the page once the caches and sessions are cleared.</summary>
            Public Const ReloadPageScript As String = "window.top.location.reload();"
#End Region

#Region " Messages "
            Public Const FileNotExist As String = "The file does not exist: "
            Public Const ImportExcelError As String = "The Excel file could not be imported: "
            Public Const LogImportIssue As String = "The import could not be logged."
#End Region

        End Class

    End Class

End Class
