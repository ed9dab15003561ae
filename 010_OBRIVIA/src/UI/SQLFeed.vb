Imports OBRIVIA.Utilities.General

Namespace UI

    ''' <summary>A feed of the rows of a module's SQL sentence (without one, of the object), newest as the SQL orders them.</summary>
    Public NotInheritable Class SQLFeed

        Private Sub New()
        End Sub

        ''' <summary>The entries of the feed: at most the module's PageSize rows (0: all), each with its values.</summary>
        Public Shared Function GetHTML(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String) As List(Of BaseCollection)
            Return If(Chart.Rows(Chart.ModuleOf(ModuleName), ObjectName, ObjectWhere, Nothing, PageName, Nothing), New List(Of BaseCollection))
        End Function

    End Class

End Namespace
