Namespace UI

    ''' <summary>A funnel of a module: its stages are the labels, in the order of the rows, each as wide as its value.</summary>
    Public NotInheritable Class Funnel

        Private Sub New()
        End Sub

        ''' <summary>The funnel of the module over the rows of ObjectName, ObjectWhere and AdditionalWhere (a "funnel" chart unless the module names a type).</summary>
        Public Shared Function GetHTML(ObjectName As String, ObjectWhere As String, AdditionalWhere As String, ModuleName As String, PageName As String) As Chart.ChartResult
            Return Chart.Widget(ObjectName, ObjectWhere, AdditionalWhere, ModuleName, PageName, "funnel")
        End Function

    End Class

End Namespace
