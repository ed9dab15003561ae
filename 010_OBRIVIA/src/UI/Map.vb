Imports OBRIVIA.Utilities.General

Namespace UI

    ''' <summary>
    ''' A map of a module: a marker per row that has a position, in the columns its Params name (Latitude=...&amp;Longitude=...;
    ''' by default the columns Latitude and Longitude), titled by its Labels column, its HTMLText filled with the row.
    ''' </summary>
    Public NotInheritable Class Map

        Private Sub New()
        End Sub

        ''' <summary>One marker: position, title, the HTML of its window and the key of its row.</summary>
        Public Class MapMarker
            Public Latitude As Object
            Public Longitude As Object
            Public Title As String
            Public Html As String
            Public ObjectWhere As String
        End Class

        ''' <summary>The markers and the module's JSON options.</summary>
        Public Class MapResult
            Public Markers As New List(Of MapMarker)
            Public Options As String
        End Class

        ''' <summary>The markers of the rows of ObjectName and ObjectWhere (or of the module's SQL).</summary>
        Public Shared Function GetHTML(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String) As MapResult
            Dim envModule As Environment.ModuleDefinition = Chart.ModuleOf(ModuleName)
            Dim lat As String = Chart.Param(envModule, "Latitude"), lng As String = Chart.Param(envModule, "Longitude")
            Dim result As New MapResult With {.Options = envModule.JsonOptions}
            For Each row As BaseCollection In If(Chart.Rows(envModule, ObjectName, ObjectWhere, Nothing, PageName, Nothing), New List(Of BaseCollection))
                If Chart.Text(row, lat) Is Nothing OrElse Chart.Text(row, lng) Is Nothing Then Continue For
                result.Markers.Add(New MapMarker With {.Latitude = row(lat), .Longitude = row(lng), .Title = Chart.Text(row, envModule.Labels),
                    .Html = Util.ParseString(envModule.HTMLText, row), .ObjectWhere = Chart.Text(row, "ObjectWhere")})
            Next
            Return result
        End Function

    End Class

End Namespace
