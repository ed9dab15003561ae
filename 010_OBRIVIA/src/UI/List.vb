Imports OBRIVIA.Filtering
Imports OBRIVIA.Objects
Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.Utilities.Cryptography
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.SQL
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>The grid helpers that the controllers call: saved filters and the key of each row.</summary>
    Public NotInheritable Class List

        Private Sub New()
        End Sub

        ''' <summary>
        ''' One page (zero-based) of a collection's rows for its list module: those of ObjectWhere, AdditionalWhere and
        ''' the search (Mode is the search type: a saved search SearchId, or else the filter FilterValues), read through
        ''' ViewId (else the template's view, else the default view, else the table), in OrderInfo after the groups.
        ''' Comes back as the template TemplateId (a blank one when none) with the rows in TableData and the SQL, to
        ''' page and count with, crypted in TableSQL; Defaults are the SQL's @parameters.
        ''' </summary>
        Public Shared Function GetList(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String, Page As Integer,
                                       OrderInfo As List(Of PropertyOrder), AdditionalWhere As String, Mode As String, SearchId As Object,
                                       FilterValues As filterHelper(), TemplateId As String, ViewId As String, PageSize As Integer?,
                                       PresetId As String, GroupsInfo As Dictionary(Of String, TemplateGroup), Defaults As KeyValuePairs()) As Template
            Dim coll As New EntityCollection(ObjectName, ObjectWhere, GlobalVars.ConfToken)
            If Not coll.CanView() Then Throw New Exceptions.LocalizedException(New UnauthorizedAccessException(ObjectName))
            Dim tpl As Template = If(Util.IsBlank(TemplateId), New Template With {.ObjectName = ObjectName}, coll.GetTemplate(TemplateId).Clone())
            If GroupsInfo IsNot Nothing Then tpl.Groups = GroupsInfo
            Dim sql As String = ListSql(coll, If(Util.IsBlank(ViewId), tpl.DataViewName, ViewId), AdditionalWhere, SearchWhere(coll, Mode, SearchId, FilterValues))
            Dim dm As Data.DataManager = coll.DataManager
            Dim order As List(Of PropertyOrder) = If(tpl.Groups.Count > 0, tpl.GetOrderBy(OrderInfo), OrderInfo)
            If order IsNot Nothing AndAlso order.Count > 0 Then
                Dim columns As DataColumnCollection = dm.DataTable("SELECT * FROM (" & sql & ") l WHERE 1 = 0", Parameters(dm, Defaults)).Columns
                Dim known As List(Of String) = order.Where(Function(o) columns.Contains(o.PropertyName)).Select(Function(o) dm.QuoteName(columns(o.PropertyName).ColumnName) & If(o.Asc, " ASC", " DESC")).ToList()
                If known.Count > 0 Then sql = "SELECT * FROM (" & sql & ") l ORDER BY " & String.Join(", ", known)
            End If
            Dim envModule As Environment.ModuleDefinition = If(Util.IsBlank(ModuleName), Nothing, GlobalVars.ConfToken.EnvironmentSettings.GetModule(ModuleName))
            tpl.PageSize = If(PageSize, If(envModule IsNot Nothing AndAlso envModule.PageSize > 0, envModule.PageSize, tpl.PageSize))
            tpl.TableSQL = New Encryption().Encrypt(sql)
            tpl.TableData = PageRows(dm, sql, Page, tpl.PageSize, Parameters(dm, Defaults), ObjectName, tpl.RemoveKeys)
            Return tpl
        End Function

        ''' <summary>GetList of the search (or filter) alone: the default view and template, the module's page size.</summary>
        Public Shared Function GetSearch(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String, Page As Integer,
                                         OrderInfo As List(Of PropertyOrder), AdditionalWhere As String, Mode As String, SearchId As Object,
                                         FilterValues As filterHelper()) As Template
            Return GetList(ObjectName, ObjectWhere, ModuleName, PageName, Page, OrderInfo, AdditionalWhere, Mode, SearchId, FilterValues, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Function

        ''' <summary>Another page of a list: the rows of the SQL that GetList crypted, Filters being its @parameters.</summary>
        Public Shared Function GetPageList(ObjectName As String, CryptedSql As String, Page As Integer, PageSize As Integer, RemoveKeys As Boolean,
                                           Filters() As KeyValuePairs, ModuleName As String, PageName As String) As List(Of BaseCollection)
            Dim dm As Data.DataManager = New EntityCollection(ObjectName, GlobalVars.ConfToken).DataManager
            Return PageRows(dm, New Encryption().DeCrypt(CryptedSql), Page, PageSize, Parameters(dm, Filters), ObjectName, RemoveKeys)
        End Function

        ''' <summary>How many rows the SQL that GetList crypted gives, Filters being its @parameters.</summary>
        Public Shared Function GetCount(ObjectName As String, CryptedSql As String, Filters() As KeyValuePairs, ModuleName As String, PageName As String) As Integer
            Dim dm As Data.DataManager = New EntityCollection(ObjectName, GlobalVars.ConfToken).DataManager
            Dim count As Object = dm.GetValue("SELECT COUNT(*) FROM (" & New Encryption().DeCrypt(CryptedSql) & ") c", Parameters(dm, Filters))
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            Return CInt(count)
        End Function

        ''' <summary>The rows of the selection bag: every row of the object that ObjectWhere (the selected keys) finds; none when blank.</summary>
        Public Shared Function GetBagPage(ObjectName As String, ObjectWhere As String) As List(Of BaseCollection)
            Dim coll As New EntityCollection(ObjectName, ObjectWhere, GlobalVars.ConfToken)
            If Util.IsBlank(ObjectWhere) Then Return New List(Of BaseCollection)
            If Not coll.CanView() Then Throw New Exceptions.LocalizedException(New UnauthorizedAccessException(ObjectName))
            Return SetTableDataKeys(SQLUtilities.DataTableToList(coll.GetData().Tables(0), GlobalVars.ConfToken), ObjectName, False)
        End Function

        ''' <summary>The clause of the search: Mode (else "search" for a SearchId, "filter" without) over the collection's child; blank without values.</summary>
        Friend Shared Function SearchWhere(coll As EntityCollection, Mode As String, SearchId As Object, FilterValues As filterHelper()) As String
            If FilterValues Is Nothing OrElse FilterValues.Length = 0 Then Return Nothing
            Dim id As String = If(SearchId Is Nothing, Nothing, SearchId.ToString())
            If Util.IsBlank(Mode) Then Mode = If(Util.IsBlank(id), "filter", "search")
            Return Search.GetSearchWhere(id, Mode, FilterValues, coll.ChildConfiguration.ObjectName, GlobalVars.ConfToken.UserSecurity.UserId)
        End Function

        ''' <summary>
        ''' The SELECT of the collection's rows that meet its where and every other non-blank condition: over its view
        ''' viewName (of it or its child; blank: the default view), else over its table.
        ''' </summary>
        Friend Shared Function ListSql(coll As EntityCollection, viewName As String, ParamArray conditions As String()) As String
            Dim views As New List(Of ObjectDataViewSettings)
            For Each os As ObjectSettings In {coll.Configuration, coll.ChildConfiguration}
                views.AddRange(os.DataViews.Values.Cast(Of ObjectDataViewSettings)())
            Next
            Dim view As ObjectDataViewSettings = views.FirstOrDefault(Function(v) If(Util.IsBlank(viewName), v.IsDefault, v.Name = viewName))
            Dim source As String = If(view Is Nothing, "SELECT * FROM " & coll.DataManager.QuoteName(coll.TableName), view.SQL)
            Dim parts As String() = {coll.ObjectWhere}.Concat(conditions).Where(Function(c) Not Util.IsBlank(c)).Select(Function(c) "(" & c & ")").ToArray()
            ' Named as the child's table: the search's clause refers to the rows by it.
            Return "SELECT * FROM (" & source & ") " & coll.DataManager.QuoteName(coll.ChildConfiguration.TableName) & If(parts.Length = 0, "", " WHERE " & String.Join(" AND ", parts))
        End Function

        ''' <summary>The @parameters of pairs (none: Nothing).</summary>
        Friend Shared Function Parameters(dm As Data.DataManager, pairs As KeyValuePairs()) As List(Of System.Data.Common.DbParameter)
            If pairs Is Nothing Then Return Nothing
            Return pairs.Select(Function(p) dm.Parameter("@" & p.Key, p.Value)).ToList()
        End Function

        ''' <summary>One page (zero-based; size 0: all) of the rows of sql, each with its key.</summary>
        Friend Shared Function PageRows(dm As Data.DataManager, sql As String, page As Integer, pageSize As Integer, params As List(Of System.Data.Common.DbParameter),
                                        ObjectName As String, removeKeys As Boolean) As List(Of BaseCollection)
            Dim table As DataTable = dm.DataTable(sql, page, pageSize, params)
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            Return SetTableDataKeys(SQLUtilities.DataTableToList(table, GlobalVars.ConfToken), ObjectName, removeKeys)
        End Function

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
