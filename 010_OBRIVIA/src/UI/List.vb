Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>The grid helpers that the controllers call: saved filters and the key of each row.</summary>
    Public NotInheritable Class List

        Private Sub New()
        End Sub

        ''' <summary>The saved filters (searches) of an object; of its default child when it is a collection.</summary>
        Public Shared Function LoadFilters(ByVal CollectionName As String) As SearchSettingsCollection
            Dim os As ObjectSettings = GlobalVars.ConfToken.ObjectsConfiguration(CollectionName)
            If os.IsCollection Then os = GlobalVars.ConfToken.ObjectsConfiguration(os.DefaultChild)
            Return os.SearchSettings(GlobalVars.ConfToken.UserSecurity)
        End Function

        ''' <summary>
        ''' Gives each row its key: ObjectWhere, the where clause that finds it by the key columns of the object (of
        ''' its default child when a collection), so the client can open the row; removeKeys takes the key columns out.
        ''' </summary>
        Public Shared Function SetTableDataKeys(ByVal rows As List(Of BaseCollection), ByVal ObjectName As String, ByVal removeKeys As Boolean) As List(Of BaseCollection)
            Dim os As ObjectSettings = GlobalVars.ConfToken.ObjectsConfiguration(ObjectName)
            If os.IsCollection Then os = GlobalVars.ConfToken.ObjectsConfiguration(os.DefaultChild)
            Dim dm As New Data.DataManager(os.ConnStringId, False, Nothing)
            For Each row As BaseCollection In rows
                Dim parts As New List(Of String)
                For Each k As String In os.KeyFields
                    If Not row.ContainsKey(k) Then Continue For
                    Dim v As Object = row(k)
                    parts.Add(dm.QuoteName(k) & If(Util.IsBlank(v), " IS NULL", " = '" & v.ToString().Replace("'", "''") & "'"))
                    If removeKeys Then row.Remove(k)
                Next
                row("ObjectWhere") = String.Join(" AND ", parts)
            Next
            Return rows
        End Function

    End Class

End Namespace
