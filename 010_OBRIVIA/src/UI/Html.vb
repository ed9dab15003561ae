Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>An HTML module: its Header, its HTMLText once per row filled with the row's values, its Footer.</summary>
    Public NotInheritable Class Html

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The module's HTML over the rows of its SQL or of ObjectName and ObjectWhere (without either, HTMLText once):
        ''' the {Name} marks of HTMLText take each row's values, then those of Defaults (also the SQL's @parameters),
        ''' and the user's variables; the module's Empty when there are no rows.
        ''' </summary>
        Public Shared Function GetHTML(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String, Defaults As KeyValuePairs()) As String
            Dim envModule As Environment.ModuleDefinition = Chart.ModuleOf(ModuleName)
            Dim given As New BaseCollection()
            For Each d As KeyValuePairs In If(Defaults, New KeyValuePairs() {})
                given(d.Key) = d.Value
            Next
            Dim rows As List(Of BaseCollection) = If(Chart.Rows(envModule, ObjectName, ObjectWhere, Nothing, PageName, Defaults), New List(Of BaseCollection) From {New BaseCollection()})
            If rows.Count = 0 Then Return envModule.Empty
            Dim body As String = String.Concat(rows.Select(Function(r) Util.ParseString(Util.ParseString(envModule.HTMLText, r), given)))
            Return GlobalVars.ConfToken.UserSecurity.ParseDefaultVars(envModule.Header & body & envModule.Footer)
        End Function

    End Class

End Namespace
