Imports OBRIVIA.Objects
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>
    ''' A collection's rows as events in time, newest first, laid out by the module's timeline settings
    ''' (TimelineSettings: the date, title and text fields and the icon of the events).
    ''' </summary>
    Public NotInheritable Class Timeline

        Private Sub New()
        End Sub

        ''' <summary>The settings the timeline used and its events, each row with its key.</summary>
        Public Class TimelineResult
            Public Settings As BaseCollection
            Public Items As List(Of BaseCollection)
        End Class

        ''' <summary>The events of the rows of ObjectWhere and the search (saved SearchId, else FilterValues), newest first.</summary>
        Public Shared Function GetTimeline(PageName As String, ModuleName As String, ObjectName As String, ObjectWhere As String, SearchId As String, FilterValues As filterHelper()) As TimelineResult
            Dim envModule As Environment.ModuleDefinition = GlobalVars.ConfToken.EnvironmentSettings.GetModule(ModuleName)
            If envModule Is Nothing OrElse Util.IsBlank(envModule.TimelineSettingName) Then Throw New Exceptions.LocalizedException(New ArgumentException(ModuleName, NameOf(ModuleName)))
            Dim settings As List(Of BaseCollection) = Read("SELECT t.SettingName, t.DateField, t.TitleField, t.TextField, t.IconClass, t.Descrip FROM TimelineSettings t WHERE t.SettingName = @SettingName", envModule.TimelineSettingName)
            If settings.Count = 0 Then Throw New Exceptions.LocalizedException(New ArgumentException(envModule.TimelineSettingName, NameOf(ModuleName)))
            Dim coll As New EntityCollection(ObjectName, ObjectWhere, GlobalVars.ConfToken)
            If Not coll.CanView() Then Throw New Exceptions.LocalizedException(New UnauthorizedAccessException(ObjectName))
            Dim dm As Data.DataManager = coll.DataManager
            Dim sql As String = "SELECT * FROM (" & List.ListSql(coll, Nothing, List.SearchWhere(coll, Nothing, SearchId, FilterValues)) & ") l ORDER BY l." & dm.QuoteName(settings(0)("DateField").ToString()) & " DESC"
            Return New TimelineResult With {.Settings = settings(0), .Items = List.PageRows(dm, sql, 0, 0, Nothing, ObjectName, False)}
        End Function

        ''' <summary>The timelines a module may show: every timeline setting, by name.</summary>
        Public Shared Function GetItems() As List(Of BaseCollection)
            Return Read("SELECT t.SettingName, t.Descrip, t.IconClass FROM TimelineSettings t ORDER BY t.SettingName", Nothing)
        End Function

        ''' <summary>The rows of a query of the configuration, @SettingName being name.</summary>
        Friend Shared Function Read(sql As String, name As String) As List(Of BaseCollection)
            Dim conf As New Data.DataManager(GlobalVars.ConfToken.ConfConnString, GlobalVars.ConfToken.ConfDBType)
            Dim table As DataTable = conf.DataTable(sql, New List(Of System.Data.Common.DbParameter) From {conf.Parameter("@SettingName", name)})
            If conf.LastException IsNot Nothing Then Throw conf.LastException
            Return Utilities.SQL.SQLUtilities.DataTableToList(table, GlobalVars.ConfToken)
        End Function

    End Class

End Namespace
