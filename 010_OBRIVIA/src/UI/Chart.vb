Imports OBRIVIA.Objects
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.SQL
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>
    ''' A chart of a module: a label per value of its Labels column and a serie per ChartValues column (or, when Series
    ''' names a column, per value of that column), over the rows of the module's SQLSentence or of the object; the
    ''' module's chart settings (ChartSettingName) take the place of its own.
    ''' </summary>
    Public NotInheritable Class Chart

        Private Sub New()
        End Sub

        ''' <summary>One serie: its name, chart type, colours, line style and one value per label (Nothing: none).</summary>
        Public Class ChartSerie
            Public Label As String
            Public Type As String
            Public Background As String
            Public Border As String
            Public BorderDash As Boolean
            Public Fill As Boolean
            Public Data As New List(Of Object)
        End Class

        ''' <summary>The chart: its type, title, labels, series and the module's JSON options.</summary>
        Public Class ChartResult
            Public ChartTypeId As String
            Public Title As String
            Public Labels As New List(Of String)
            Public Series As New List(Of ChartSerie)
            Public Options As String
        End Class

        ''' <summary>The chart of the module over the rows of ObjectName, ObjectWhere and AdditionalWhere.</summary>
        Public Shared Function GetHTML(ObjectName As String, ObjectWhere As String, AdditionalWhere As String, ModuleName As String, PageName As String) As ChartResult
            Return Widget(ObjectName, ObjectWhere, AdditionalWhere, ModuleName, PageName, "bar")
        End Function

        ''' <summary>The chart settings ChartSettingName (ChartSettings); an unknown one is an ArgumentException.</summary>
        Public Shared Function GetSettings(ChartSettingName As String) As BaseCollection
            Dim conf As New Data.DataManager(GlobalVars.ConfToken.ConfConnString, GlobalVars.ConfToken.ConfDBType)
            Dim table As DataTable = conf.DataTable("SELECT c.SettingName, c.Descrip, c.ChartTypeId, c.Labels, c.Series, c.ChartValues, c.ChartBackground, c.ChartBorder, c.MixedChartTypes, c.MixedChartLabels, c.JsonOptions FROM ChartSettings c WHERE c.SettingName = @SettingName",
                                                    New List(Of System.Data.Common.DbParameter) From {conf.Parameter("@SettingName", ChartSettingName)})
            If conf.LastException IsNot Nothing Then Throw conf.LastException
            If table.Rows.Count = 0 Then Throw New Exceptions.LocalizedException(New ArgumentException(ChartSettingName, NameOf(ChartSettingName)))
            Return SQLUtilities.DataTableToList(table, GlobalVars.ConfToken)(0)
        End Function

        ''' <summary>
        ''' The chart of the module ModuleName (with its chart settings, when it names them, over its own) over the rows of
        ''' ObjectName, ObjectWhere and AdditionalWhere; of type defaultType when the module names none.
        ''' </summary>
        Friend Shared Function Widget(ObjectName As String, ObjectWhere As String, AdditionalWhere As String, ModuleName As String, PageName As String, defaultType As String) As ChartResult
            Dim envModule As Environment.ModuleDefinition = ModuleOf(ModuleName)
            If Not Util.IsBlank(envModule.ChartSettingName) Then
                Dim settings As BaseCollection = GetSettings(envModule.ChartSettingName)
                For Each key As String In settings.Keys.Except({"SettingName", "Descrip"})
                    Dim field As Reflection.FieldInfo = GetType(Environment.ModuleDefinition).GetField(key)
                    If field IsNot Nothing AndAlso field.FieldType Is GetType(String) AndAlso Not Util.IsBlank(settings(key)) Then field.SetValue(envModule, settings(key).ToString())
                Next
            End If
            Return Build(envModule, Rows(envModule, ObjectName, ObjectWhere, AdditionalWhere, PageName, Nothing), defaultType)
        End Function

        ''' <summary>The module ModuleName; one unknown or hidden from the user is an ArgumentException.</summary>
        Friend Shared Function ModuleOf(ModuleName As String) As Environment.ModuleDefinition
            Dim envModule As Environment.ModuleDefinition = GlobalVars.ConfToken.EnvironmentSettings.GetModule(ModuleName)
            If envModule Is Nothing Then Throw New Exceptions.LocalizedException(New ArgumentException(ModuleName, NameOf(ModuleName)))
            Return envModule
        End Function

        ''' <summary>
        ''' The rows a widget shows, at most the module's PageSize (0: all) of those that meet AdditionalWhere: the rows of
        ''' the module's SQLSentence, its {Name} marks filled with the values of the record ObjectName/ObjectWhere (when not
        ''' a collection) and the user's variables, Defaults its @parameters, on the object's connection (without an object,
        ''' the module's); else the object's rows that meet ObjectWhere, the module's filter and its filter on PageName. Rows
        ''' of an object carry their key (ObjectWhere). Nothing when the module has neither an SQL nor an object.
        ''' </summary>
        Friend Shared Function Rows(envModule As Environment.ModuleDefinition, ObjectName As String, ObjectWhere As String, AdditionalWhere As String,
                                    PageName As String, Defaults As KeyValuePairs()) As List(Of BaseCollection)
            Dim token As Configuration.Tokens.ConfToken = GlobalVars.ConfToken
            Dim dm As Data.DataManager
            Dim sql As String
            If Util.IsBlank(ObjectName) Then
                If Util.IsBlank(envModule.SQLSentence) Then Return Nothing
                dm = New Data.DataManager(If(Util.IsBlank(envModule.ConnStringID), "DataConnectionString", envModule.ConnStringID), False, Nothing)
                sql = token.UserSecurity.ParseDefaultVars(envModule.SQLSentence)
            Else
                Dim coll As New EntityCollection(ObjectName, ObjectWhere, token)
                If Not coll.CanView() Then Throw New Exceptions.LocalizedException(New UnauthorizedAccessException(ObjectName))
                dm = coll.DataManager
                If Util.IsBlank(envModule.SQLSentence) Then
                    sql = List.ListSql(coll, Nothing, envModule.ObjectFilter, envModule.GetPageFilter(If(PageName, "")))
                Else
                    sql = If(coll.Configuration.IsCollection, coll, CType(New EntityObject(ObjectName, ObjectWhere, token), EntityBase)).ParseString(envModule.SQLSentence, False)
                End If
            End If
            If Not Util.IsBlank(AdditionalWhere) Then sql = "SELECT * FROM (" & sql & ") w WHERE " & AdditionalWhere
            Dim table As DataTable = dm.DataTable(sql, 0, Math.Max(0, envModule.PageSize), List.Parameters(dm, Defaults))
            If dm.LastException IsNot Nothing Then Throw dm.LastException
            Dim found As List(Of BaseCollection) = SQLUtilities.DataTableToList(table, token)
            Return If(Util.IsBlank(ObjectName), found, List.SetTableDataKeys(found, ObjectName, False))
        End Function

        ''' <summary>The column the module's Params (name=column&amp;...) give name; name itself when they give none.</summary>
        Friend Shared Function Param(envModule As Environment.ModuleDefinition, name As String) As String
            Return If(System.Web.HttpUtility.ParseQueryString(If(envModule.Params, ""))(name), name)
        End Function

        ''' <summary>The value of column in row as text; Nothing when blank or missing.</summary>
        Friend Shared Function Text(row As BaseCollection, column As String) As String
            If Util.IsBlank(column) OrElse Not row.ContainsKey(column) OrElse Util.IsBlank(row(column)) Then Return Nothing
            Return row(column).ToString()
        End Function

        ''' <summary>
        ''' The chart of the module's settings over rows (none: an empty chart), of type defaultType when the module names
        ''' none. ChartValues lists the value columns (blank: every column but the labels, the series and the key);
        ''' MixedChartTypes, MixedChartLabels, ChartBackground and ChartBorder give each serie in turn its type, name and
        ''' colours (comma-separated).
        ''' </summary>
        Private Shared Function Build(envModule As Environment.ModuleDefinition, rows As List(Of BaseCollection), defaultType As String) As ChartResult
            If rows Is Nothing Then rows = New List(Of BaseCollection)
            Dim result As New ChartResult With {.ChartTypeId = If(Util.IsBlank(envModule.ChartTypeId), defaultType, envModule.ChartTypeId),
                .Title = envModule.Title, .Options = envModule.JsonOptions}
            result.Labels = rows.Select(Function(r) Text(r, envModule.Labels)).Distinct().ToList()
            Dim values As String() = Split(envModule.ChartValues)
            If values.Length = 0 AndAlso rows.Count > 0 Then values = rows(0).Keys.Where(Function(k) Not {envModule.Labels, envModule.Series, "ObjectWhere"}.Contains(k, StringComparer.OrdinalIgnoreCase)).ToArray()
            Dim pivot As Boolean = Not Util.IsBlank(envModule.Series)
            Dim keys As String() = If(pivot, rows.Select(Function(r) Text(r, envModule.Series)).Distinct().ToArray(), values)
            Dim names As String() = Split(envModule.MixedChartLabels), types As String() = Split(envModule.MixedChartTypes)
            Dim backs As String() = Split(envModule.ChartBackground), borders As String() = Split(envModule.ChartBorder)
            For i As Integer = 0 To keys.Length - 1
                Dim key As String = keys(i)
                Dim column As String = If(pivot, values.FirstOrDefault(), key)
                Dim serie As New ChartSerie With {.Label = If(i < names.Length, names(i), key), .Type = If(i < types.Length, types(i), result.ChartTypeId),
                    .Background = If(i < backs.Length, backs(i), Nothing), .Border = If(i < borders.Length, borders(i), Nothing),
                    .BorderDash = envModule.ChartLineBorderDash, .Fill = envModule.ChartLineFill}
                For Each label As String In result.Labels
                    Dim row As BaseCollection = rows.FirstOrDefault(Function(r) Text(r, envModule.Labels) = label AndAlso (Not pivot OrElse Text(r, envModule.Series) = key))
                    serie.Data.Add(If(row Is Nothing OrElse column Is Nothing OrElse Not row.ContainsKey(column), Nothing, row(column)))
                Next
                result.Series.Add(serie)
            Next
            Return result
        End Function

        ''' <summary>The trimmed, non-blank items of a comma-separated list.</summary>
        Private Shared Function Split(list As String) As String()
            If Util.IsBlank(list) Then Return New String() {}
            Return list.Split(","c).Select(Function(s) s.Trim()).Where(Function(s) s <> "").ToArray()
        End Function

    End Class

End Namespace
