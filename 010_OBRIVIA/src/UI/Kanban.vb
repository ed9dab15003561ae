Imports OBRIVIA.Objects
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>
    ''' A board of a collection's rows in columns: one a value of the column field that the module's kanban settings
    ''' (KanbanSettings) name, listed by their SQL (else every value the rows hold).
    ''' </summary>
    Public NotInheritable Class Kanban

        Private Sub New()
        End Sub

        ''' <summary>One column: its value, title, how many rows it holds and the first page of them.</summary>
        Public Class KanbanColumn
            Public ColumnId As String
            Public Title As String
            Public Count As Integer
            Public Items As List(Of BaseCollection)
        End Class

        ''' <summary>The board: the settings' name and field, and its columns in order.</summary>
        Public Class KanbanBoard
            Public SettingName As String
            Public ColumnField As String
            Public Columns As New List(Of KanbanColumn)
        End Class

        ''' <summary>Every column of the module's board over the rows of ObjectWhere, AdditionalWhere and the search.</summary>
        Public Shared Function GetKanban(ObjectName As String, ObjectWhere As String, ModuleName As String, AdditionalWhere As String, searchId As Object, filterValues As filterHelper()) As KanbanBoard
            Dim settings As DataRow = Nothing
            Dim coll As EntityCollection = Nothing
            Dim sql As String = Rows(ObjectName, ObjectWhere, ModuleName, AdditionalWhere, searchId, filterValues, settings, coll)
            Dim dm As Data.DataManager = coll.DataManager
            Dim field As String = settings("ColumnField").ToString()
            Dim columns As DataTable = dm.DataTable(If(Util.IsBlank(settings("ColumnsSQL")),
                "SELECT DISTINCT l." & dm.QuoteName(field) & " FROM (" & sql & ") l ORDER BY 1", settings("ColumnsSQL").ToString()))
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            Dim board As New KanbanBoard With {.SettingName = settings("SettingName").ToString(), .ColumnField = field}
            For Each c As DataRow In columns.Rows
                Dim col As KanbanColumn = Column(ObjectName, dm, sql, settings, If(IsDBNull(c(0)), Nothing, c(0).ToString()))
                col.Title = c(Math.Min(1, columns.Columns.Count - 1)).ToString()
                board.Columns.Add(col)
            Next
            Return board
        End Function

        ''' <summary>The column ColumnId (blank: the rows without a value) of the module's board.</summary>
        Public Shared Function GetKanbanColumn(ObjectName As String, ObjectWhere As String, ModuleName As String, AdditionalWhere As String, ColumnId As String, searchId As Object, filterValues As filterHelper()) As KanbanColumn
            Dim settings As DataRow = Nothing
            Dim coll As EntityCollection = Nothing
            Dim sql As String = Rows(ObjectName, ObjectWhere, ModuleName, AdditionalWhere, searchId, filterValues, settings, coll)
            Dim col As KanbanColumn = Column(ObjectName, coll.DataManager, sql, settings, If(Util.IsBlank(ColumnId), Nothing, ColumnId))
            col.Title = ColumnId
            Return col
        End Function

        ''' <summary>The SELECT of the board's rows; settings gets the module's kanban settings, coll the collection.</summary>
        Private Shared Function Rows(ObjectName As String, ObjectWhere As String, ModuleName As String, AdditionalWhere As String, searchId As Object,
                                     filterValues As filterHelper(), ByRef settings As DataRow, ByRef coll As EntityCollection) As String
            Dim envModule As Environment.ModuleDefinition = GlobalVars.ConfToken.EnvironmentSettings.GetModule(ModuleName)
            If envModule Is Nothing OrElse Util.IsBlank(envModule.KanbanSettingsName) Then Throw New Exceptions.LocalizedException(New ArgumentException(ModuleName, NameOf(ModuleName)))
            Dim conf As New Data.DataManager(GlobalVars.ConfToken.ConfConnString, GlobalVars.ConfToken.ConfDBType)
            Dim found As DataTable = conf.DataTable("SELECT k.SettingName, k.ColumnField, k.ColumnsSQL, k.OrderField, k.PageSize FROM KanbanSettings k WHERE k.SettingName = @SettingName",
                                                    New List(Of System.Data.Common.DbParameter) From {conf.Parameter("@SettingName", envModule.KanbanSettingsName)})
            If conf.LastException IsNot Nothing Then Throw conf.LastException
            If found.Rows.Count = 0 Then Throw New Exceptions.LocalizedException(New ArgumentException(envModule.KanbanSettingsName, NameOf(ModuleName)))
            settings = found.Rows(0)
            coll = New EntityCollection(ObjectName, ObjectWhere, GlobalVars.ConfToken)
            If Not coll.CanView() Then Throw New Exceptions.LocalizedException(New UnauthorizedAccessException(ObjectName))
            Return List.ListSql(coll, Nothing, AdditionalWhere, List.SearchWhere(coll, Nothing, searchId, filterValues))
        End Function

        ''' <summary>The count and first page (the settings' PageSize, 0: all) of the rows whose column field is value.</summary>
        Private Shared Function Column(ObjectName As String, dm As Data.DataManager, sql As String, settings As DataRow, value As String) As KanbanColumn
            Dim field As String = "l." & dm.QuoteName(settings("ColumnField").ToString())
            Dim rows As String = "SELECT * FROM (" & sql & ") l WHERE " & If(value Is Nothing, field & " IS NULL", field & " = @ColumnId")
            Dim params As New List(Of System.Data.Common.DbParameter) From {dm.Parameter("@ColumnId", value)}
            Dim count As Object = dm.GetValue("SELECT COUNT(*) FROM (" & rows & ") c", params)
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            If Not Util.IsBlank(settings("OrderField")) Then rows &= " ORDER BY l." & dm.QuoteName(settings("OrderField").ToString())
            Dim size As Integer = If(IsDBNull(settings("PageSize")), 0, CInt(settings("PageSize")))
            Return New KanbanColumn With {.ColumnId = value, .Count = CInt(count),
                .Items = List.PageRows(dm, rows, 0, size, New List(Of System.Data.Common.DbParameter) From {dm.Parameter("@ColumnId", value)}, ObjectName, False)}
        End Function

    End Class

End Namespace
