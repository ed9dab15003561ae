Namespace UI

    ''' <summary>Sparklines of a module: a tiny chart per serie, without axes, of its values in the order of the labels.</summary>
    Public NotInheritable Class SparkLine

        Private Sub New()
        End Sub

        ''' <summary>The sparklines of the module over the rows of ObjectName and ObjectWhere (a "line" chart unless the module names a type).</summary>
        Public Shared Function GetHTML(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String) As Chart.ChartResult
            Return Chart.Widget(ObjectName, ObjectWhere, Nothing, ModuleName, PageName, "line")
        End Function

    End Class

End Namespace
