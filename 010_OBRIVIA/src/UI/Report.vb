Imports OBRIVIA.Objects
Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>
    ''' The reports of an object (012's ReportSettings, printed through 007's Crystal documents by the entity): a
    ''' report's settings for the client, and the report of a set of rows as an Excel workbook.
    ''' </summary>
    Public NotInheritable Class Report

        Private Sub New()
        End Sub

        ''' <summary>An exported report: its file name, content type and content (Base64).</summary>
        Public Class ReportFile
            Public FileName As String
            Public ContentType As String
            Public Content As String
        End Class

        ''' <summary>
        ''' The report ReportName of the rows of ObjName that ObjWhere and AdditionalWhere meet, as an Excel workbook
        ''' without the empty columns and rows when the report asks so (ConfigReports ClearEmptyColumns, ClearEmptyRows).
        ''' </summary>
        Public Shared Function GetReportExcel(ObjName As String, ObjWhere As String, ReportName As String, AdditionalWhere As String) As ReportFile
            Dim where As String = String.Join(" AND ", {ObjWhere, AdditionalWhere}.Where(Function(w) Not Util.IsBlank(w)).Select(Function(w) "(" & w & ")"))
            Dim doc As Reporting.CrystalReportDocument = Document(ObjName, where, ReportName)
            Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xlsx")
            Try
                doc.ReportDoc.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Excel, path)
                Dim dm As New Data.DataManager(GlobalVars.ConfToken.ConfConnString, GlobalVars.ConfToken.ConfDBType)
                Dim clear As DataTable = dm.DataTable("SELECT r.ClearEmptyColumns, r.ClearEmptyRows FROM ConfigReports r WHERE r.ReportName = @ReportName",
                                                      New List(Of System.Data.Common.DbParameter) From {dm.Parameter("@ReportName", ReportName)})
                If dm.LastException IsNot Nothing Then Throw dm.LastException
                Excel.ClearEmptyColumnsRows(path, CBool(clear.Rows(0)("ClearEmptyColumns")), CBool(clear.Rows(0)("ClearEmptyRows")))
                Return New ReportFile With {.FileName = doc.ReportDescrip & ".xlsx", .ContentType = System.Web.MimeMapping.GetMimeMapping(path),
                                            .Content = Convert.ToBase64String(IO.File.ReadAllBytes(path))}
            Catch ex As Exception When Not TypeOf ex Is Exceptions.LocalizedException
                Throw New Exceptions.LocalizedException(ex)
            Finally
                doc.Dispose()
                IO.File.Delete(path)
            End Try
        End Function

        ''' <summary>
        ''' The settings of the report ReportName of ObjName, its parameters with their defaults (parsed with the values of
        ''' the record that ObjWhere meets, when ObjName is an entity).
        ''' </summary>
        Public Shared Function GetReportConfig(ReportName As String, ObjName As String, ObjWhere As String) As ReportSettings
            Dim conf As ObjectSettings = GlobalVars.ConfToken.ObjectsConfiguration(ObjName)
            If Not conf.ReportCollection.Contains(ReportName) OrElse Not GlobalVars.ConfToken.UserSecurity.CanPrintReport(ReportName) Then
                Throw New Exceptions.LocalizedException(New UnauthorizedAccessException(ReportName))
            End If
            Dim settings As New ReportSettings(ReportName)
            settings.Params = Edit.ReportParamsDefaults(settings.Params, If(Util.IsBlank(ObjWhere) OrElse conf.IsCollection, Nothing, New EntityObject(ObjName, ObjWhere, GlobalVars.ConfToken)), Nothing)
            Return settings
        End Function

        ''' <summary>The Crystal document of the report of the rows of ObjName (an entity or a collection) that where meets.</summary>
        Private Shared Function Document(ObjName As String, where As String, ReportName As String) As Reporting.CrystalReportDocument
            Dim entity As IEntity
            If GlobalVars.ConfToken.ObjectsConfiguration(ObjName).IsCollection Then
                entity = New EntityCollection(ObjName, where, GlobalVars.ConfToken)
            Else
                entity = New EntityObject(ObjName, where, GlobalVars.ConfToken)
            End If
            Try
                Return entity.GetCrystalReportDocument(ReportName, Nothing, Reporting.eReportModes.EXCEL, Nothing)
            Catch ex As Exception
                Throw New Exceptions.LocalizedException(ex)
            End Try
        End Function

    End Class

End Namespace
