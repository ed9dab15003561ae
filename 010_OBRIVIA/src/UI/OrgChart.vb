Imports OBRIVIA.Utilities.General

Namespace UI

    ''' <summary>
    ''' An organisation chart of a module: a node per row, under the node its parent column names; the columns are named
    ''' by its Params (Id=...&amp;ParentId=...; by default Id and ParentId), the title by its Labels column.
    ''' </summary>
    Public NotInheritable Class OrgChart

        Private Sub New()
        End Sub

        ''' <summary>One node: its id, its parent's (Nothing: a root), title, its HTMLText filled with the row, the row's key.</summary>
        Public Class OrgNode
            Public Id As String
            Public ParentId As String
            Public Title As String
            Public Html As String
            Public ObjectWhere As String
        End Class

        ''' <summary>The nodes of the rows of ObjectName and ObjectWhere (or of the module's SQL), in their order.</summary>
        Public Shared Function GetNodes(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String) As List(Of OrgNode)
            Dim envModule As Environment.ModuleDefinition = Chart.ModuleOf(ModuleName)
            Dim id As String = Chart.Param(envModule, "Id"), parent As String = Chart.Param(envModule, "ParentId")
            Return If(Chart.Rows(envModule, ObjectName, ObjectWhere, Nothing, PageName, Nothing), New List(Of BaseCollection)).Select(Function(row) New OrgNode With {
                .Id = Chart.Text(row, id), .ParentId = Chart.Text(row, parent), .Title = Chart.Text(row, envModule.Labels),
                .Html = Util.ParseString(envModule.HTMLText, row), .ObjectWhere = Chart.Text(row, "ObjectWhere")}).ToList()
        End Function

    End Class

End Namespace
