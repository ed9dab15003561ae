Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web
Imports EnvMasterTable = OBRIVIA.Environment.MasterTable

Namespace UI

    ''' <summary>
    ''' The master (lookup) tables for the signed-in user: hands each call on to 005's Environment.MasterTable, which
    ''' reads and writes the table and checks the user's master-table rights (a refusal is a LocalizedException).
    ''' </summary>
    Public NotInheritable Class MasterTable

        Private Sub New()
        End Sub

        Private Shared Function Table(ByVal TableName As String) As EnvMasterTable
            Return New EnvMasterTable(TableName, GlobalVars.ConfToken.UserSecurity)
        End Function

        ''' <summary>The pairs the client sends (column, value) as the properties of 005's table.</summary>
        Private Shared Function Properties(ByVal pairs() As KeyValuePairs) As EnvMasterTable.MasterTableProperties
            Dim result As New EnvMasterTable.MasterTableProperties()
            If pairs Is Nothing Then Return result
            For Each p As KeyValuePairs In pairs
                result.Add(p.Key, New EnvMasterTable.MasterTableProperty With {.name = p.Key, .value = p.Value})
            Next
            Return result
        End Function

        ''' <summary>The columns of the table and what the user may do on it.</summary>
        Public Shared Function GetSettings(ByVal TableName As String) As EnvMasterTable.MasterTableSettings
            Return Table(TableName).GetSettings
        End Function

        ''' <summary>Every row of the table.</summary>
        Public Shared Function GetTableData(ByVal TableName As String) As List(Of BaseCollection)
            Return Table(TableName).GetData()
        End Function

        ''' <summary>Inserts a row and gives it back as the table now holds it.</summary>
        Public Shared Function Insert(ByVal TableName As String, ByVal values() As KeyValuePairs) As BaseCollection
            Dim row As BaseCollection = Nothing
            Table(TableName).Insert(Properties(values), row)
            Return row
        End Function

        ''' <summary>Updates the row of the keys and gives it back as the table now holds it.</summary>
        Public Shared Function Update(ByVal TableName As String, ByVal keys() As KeyValuePairs, ByVal values() As KeyValuePairs) As BaseCollection
            Dim row As BaseCollection = Nothing
            Table(TableName).Update(Properties(keys), Properties(values), row)
            Return row
        End Function

        ''' <summary>Deletes the row of the keys.</summary>
        Public Shared Function Delete(ByVal TableName As String, ByVal keys() As KeyValuePairs) As Boolean
            Return Table(TableName).Delete(Properties(keys))
        End Function

    End Class

End Namespace
