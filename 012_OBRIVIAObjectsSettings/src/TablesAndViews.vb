''' <summary>
''' Views of database/012_processes.sql that Tags.GetReport returns a report's parameters and
''' their dependencies from, and the names of those result tables.
''' </summary>
Friend NotInheritable Class TablesAndViews

    Private Sub New()
    End Sub

    Public Const ReportsParametersView As String = "ReportsParametersView"
    Public Const ReportDependantsPropertiesView As String = "ReportDependantsPropertiesView"

End Class
