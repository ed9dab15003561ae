Namespace UI

    ''' <summary>A small line chart of a module: its labels along the line and a serie per value column.</summary>
    Public NotInheritable Class EasyLine

        Private Sub New()
        End Sub

        ''' <summary>The line chart of the module over the rows of ObjectName and ObjectWhere (a "line" chart unless the module names a type).</summary>
        Public Shared Function GetHTML(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String) As Chart.ChartResult
            Return Chart.Widget(ObjectName, ObjectWhere, Nothing, ModuleName, PageName, "line")
        End Function

    End Class

End Namespace
