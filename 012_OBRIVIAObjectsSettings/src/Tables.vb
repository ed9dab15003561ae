Namespace Tables

    ''' <summary>
    ''' Stored procedures of the configuration database that ObjectSettings loads an object's
    ''' sections with (database/012_objects.sql; Object_LoadProcesses and Object_LoadReports in
    ''' database/012_processes.sql).
    ''' </summary>
    Friend NotInheritable Class procedures

        Private Sub New()
        End Sub

        Public Const LoadProperties As String = "Object_LoadProperties"
        Public Const LoadDependencies As String = "Object_LoadDependencies"
        Public Const LoadSearchSettings As String = "Object_LoadSearchSettings"
        Public Const LoadRelations As String = "Object_LoadRelations"
        Public Const LoadDataViews As String = "Object_LoadDataViews"
        Public Const loadTemplates As String = "Object_LoadTemplates"
        Public Const LoadProcesses As String = "Object_LoadProcesses"
        Public Const LoadReports As String = "Object_LoadReports"

    End Class

End Namespace
