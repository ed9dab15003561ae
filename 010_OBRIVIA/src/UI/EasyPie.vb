Namespace UI

    ''' <summary>Easy pie charts of a module: one pie per label, its share the value of the first serie.</summary>
    Public NotInheritable Class EasyPie

        Private Sub New()
        End Sub

        ''' <summary>The pies of the module over the rows of ObjectName and ObjectWhere (a "pie" chart unless the module names a type).</summary>
        Public Shared Function GetHTML(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String) As Chart.ChartResult
            Return Chart.Widget(ObjectName, ObjectWhere, Nothing, ModuleName, PageName, "pie")
        End Function

    End Class

End Namespace
