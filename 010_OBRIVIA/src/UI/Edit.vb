Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Data
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Objects
Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.Processing
Imports OBRIVIA.Utilities.Cryptography
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>
    ''' Edit forms: the templates of an object's record and of the parameters of its reports and processes, the combos,
    ''' the dependencies between properties (of an object, a process or a report: Mode/names say which) and the form
    ''' designer, whose changes go to the configuration tables and reload the object.
    ''' </summary>
    Public NotInheritable Class Edit

        ''' <summary>
        ''' The constructor is private and every member is Shared, so the class is only a set of
        ''' functions called by name and is never instantiated.
        ''' </summary>
        Private Sub New()
        End Sub

#Region "Types"

        ''' <summary>New place and size of a property (or parameter) on the designer's grid.</summary>
        Public Class PropertyResize
            ''' <summary>
            ''' In process mode ResizeProperties matches this against the process column codigo, so
            ''' it holds the process's name there rather than an object's.
            ''' </summary>
            Public Property ObjectName As String
            Public Property PropertyName As String
            ''' <summary>
            ''' PositionX is written only for object forms; in process mode ResizeProperties stores
            ''' PositionY as the parameter's order and drops PositionX.
            ''' </summary>
            Public Property PositionX As Integer
            Public Property PositionY As Integer
            Public Property Width As Integer
            Public Property Height As Integer
        End Class

        ''' <summary>One row of a list whose dependencies are processed as those of an edit form (RowId comes back).</summary>
        Public Class ObjectRowDependencyHelper
            ''' <summary>
            ''' This is the key of the dictionary that ProcessAllListDependencies returns; if two
            ''' rows share a RowId, the later row's result replaces the earlier one.
            ''' </summary>
            Public Property RowId As String
            Public Property ObjectName As String
            Public Property ProcessName As String
            Public Property ReportName As String
            ''' <summary>
            ''' IsNew becomes the withValue flag of each dependency (dependant values are computed
            ''' only for new rows), and IsView turns off the combo lists.
            ''' </summary>
            Public Property IsNew As Boolean
            Public Property IsView As Boolean
            ''' <summary>
            ''' These are the row's current values; Values turns them into a collection in which
            ''' Nothing becomes an empty string and a repeated key keeps its last value.
            ''' </summary>
            Public Property Properties As KeyValuePairs()
        End Class

        ''' <summary>A dependency of a property on the designer: the dependant property and its rules.</summary>
        Public Class DependencyHelper
            ''' <summary>
            ''' SaveDependenciesConfig writes these properties in this exact sequence, after the
            ''' owner and property name, matched one to one with the column names of whichever
            ''' dependency table it chooses.
            ''' </summary>
            Public Property DependantPropertyName As String
            Public Property ConnStringId As String
            ''' <summary>
            ''' This is evaluated only when the caller asks for values (a new record or a property
            ''' change); its result becomes the reply's Value entry.
            ''' </summary>
            Public Property SQLValue As String
            Public Property SQLComboSentence As String
            Public Property SQLComboFilter As String
            Public Property SQLEnabled As String
            ''' <summary>
            ''' These are pipe-separated lists compared with the driving property's value, and they
            ''' are used only when SQLEnabled is blank. The same holds for the Visible and Required
            ''' pairs below.
            ''' </summary>
            Public Property EnabledValues As String
            Public Property DisabledValues As String
            Public Property SQLVisible As String
            Public Property VisibleValues As String
            Public Property HiddenValues As String
            Public Property SQLRequired As String
            Public Property RequiredValues As String
            Public Property NotRequiredValues As String
            Public Property SQLClass As String
        End Class

        ''' <summary>A dependency of a search property: the list of DependantObjectName.DependantPropertyName.</summary>
        Public Class DependencyFilterHelper
            ''' <summary>
            ''' When this is Nothing, SaveFilterDependenciesConfig stores the searched ObjectName in
            ''' its place.
            ''' </summary>
            Public Property DependantObjectName As String
            Public Property DependantPropertyName As String
            Public Property SQLComboSentence As String
            Public Property SQLComboFilter As String
            ''' <summary>
            ''' When this is blank in the table, ProcessFilterDependencies runs the combo on the
            ''' connection of the search's object.
            ''' </summary>
            Public Property ConnStringId As String
        End Class

#End Region

#Region "Helpers"

        ''' <summary>Runs a change; its failure is thrown (ExecuteSql keeps it in LastException).</summary>
        Private Shared Sub Exec(dm As DataManager, sql As String, ps As List(Of System.Data.Common.DbParameter))
            ' ExecuteSql reports failure through LastException instead of throwing. Turning that
            ' into an exception here is what sends the transactional callers into their Catch
            ' blocks so they roll back.
            dm.ExecuteSql(sql, ps)
            If dm.LastException IsNot Nothing Then Throw New LocalizedException(dm.LastException, dm.LastException.Message)
        End Sub

        ''' <summary>
        ''' GlobalVars.ConfToken is read again on every call, so each method sees the token current
        ''' at the moment it runs.
        ''' </summary>
        Private Shared Function Token() As ConfToken
            Return GlobalVars.ConfToken
        End Function

        ''' <summary>
        ''' Each call opens a new manager on the configuration database, and every caller closes it
        ''' in a Finally block.
        ''' </summary>
        Private Shared Function ConfigDm() As DataManager
            Return New DataManager(Token.ObjectsConfiguration.ConfConnString, Token.ObjectsConfiguration.ConfDbType)
        End Function

        ''' <summary>
        ''' Every method that changes the configuration, as well as GetEditConfig, calls this first,
        ''' so a user who is not a designer gets a security exception before anything is read or
        ''' written.
        ''' </summary>
        Private Shared Sub CheckDesigner()
            If Not Token.UserSecurity.IsDesigner Then Throw New LocalizedException("Only designers can change forms.", LocalizedException.SeverityTypes.Security)
        End Sub

        ''' <summary>
        ''' A Nothing array yields an empty collection. For example, {A:"1"}, {B:Nothing}, {A:"2"}
        ''' becomes A="2" and B="", because later pairs overwrite earlier ones and Nothing values
        ''' are stored as empty strings.
        ''' </summary>
        Friend Shared Function Values(pairs As KeyValuePairs()) As BaseCollection
            Dim col As New BaseCollection()
            If pairs IsNot Nothing Then
                For Each p As KeyValuePairs In pairs
                    col(p.Key) = If(p.Value, String.Empty)
                Next
            End If
            Return col
        End Function

        ''' <summary>
        ''' The properties of a process's parameters, a report's parameters or else an object; LoadProcessName gets the
        ''' process that loads that form.
        ''' </summary>
        Private Shared Function Props(ObjectName As String, ProcessName As String, ReportName As String, Optional ByRef LoadProcessName As String = Nothing) As ObjectPropertyCollection
            ' The arguments are tested in order of precedence: a non-blank ProcessName wins, then
            ' ReportName, and only when both are blank is ObjectName used. LoadProcessName is set
            ' on every path.
            If Not Util.IsBlank(ProcessName) Then
                Dim process As New ProcessConfig(ProcessName)
                LoadProcessName = process.LoadProcessName
                Return process.Params
            End If
            If Not Util.IsBlank(ReportName) Then
                Dim report As New ReportSettings(ReportName)
                LoadProcessName = report.LoadProcessName
                Return report.Params
            End If
            Dim item As ObjectSettings = Token.ObjectsConfiguration(ObjectName)
            LoadProcessName = item.LoadProcessName
            Return item.Properties
        End Function

        ''' <summary>Mode process or report: Name is the process's or report's; otherwise the object's.</summary>
        Friend Shared Function PropsByMode(Mode As String, Name As String) As ObjectPropertyCollection
            ' Mode is compared case-insensitively: "process" or "report" passes Name in that slot,
            ' and any other Mode, including Nothing, falls through to the object named Name.
            Return Props(Name, If(String.Equals(Mode, "process", StringComparison.OrdinalIgnoreCase), Name, Nothing),
                         If(String.Equals(Mode, "report", StringComparison.OrdinalIgnoreCase), Name, Nothing))
        End Function

        ''' <summary>
        ''' This converts a DataTable into name-to-value collections, with DBNull turned into
        ''' Nothing. A Nothing table gives an empty list, so callers can return the result directly.
        ''' </summary>
        Private Shared Function Rows(dt As DataTable) As List(Of BaseCollection)
            Dim list As New List(Of BaseCollection)
            If dt Is Nothing Then Return list
            For Each r As DataRow In dt.Rows
                Dim row As New BaseCollection()
                For Each c As DataColumn In dt.Columns
                    row(c.ColumnName) = If(IsDBNull(r(c)), Nothing, r(c))
                Next
                list.Add(row)
            Next
            Return list
        End Function

        ''' <summary>
        ''' This returns Nothing rather than the input when the text is blank or not encrypted.
        ''' Callers depend on that, as in If(Plain(a), Plain(b)), to fall back to a second source.
        ''' </summary>
        Private Shared Function Plain(crypted As String) As String
            Dim enc As New Encryption
            If Util.IsBlank(crypted) OrElse Not enc.IsEncrypted(crypted) Then Return Nothing
            Return enc.DeCrypt(crypted)
        End Function

        ''' <summary>
        ''' The form's values are substituted into the SQL first, and then the user's default
        ''' variables are applied to the result.
        ''' </summary>
        Private Shared Function Parse(sql As String, vals As BaseCollection) As String
            Return Token.UserSecurity.ParseDefaultVars(Util.ParseString(sql, vals))
        End Function

        ''' <summary>
        ''' The value is trimmed and lower-cased before testing. Examples: Nothing, DBNull, "", "0"
        ''' and " False " are False, while "1", "2" and "yes" are True.
        ''' </summary>
        Private Shared Function Truth(v As Object) As Boolean
            If v Is Nothing OrElse IsDBNull(v) Then Return False
            Dim s As String = v.ToString().Trim().ToLower()
            Return s <> "" AndAlso s <> "0" AndAlso s <> "false"
        End Function

        ''' <summary>Sets each parameter's DefaultValue: a given default, else its own parsed with the record's values.</summary>
        Private Shared Function ApplyDefaults(Of T As ObjectPropertyCollection)(params As T, entity As EntityObject, Defaults As KeyValuePairs()) As T
            ' Being generic, this returns the caller's own collection type (process or report
            ' parameters) without a cast. The parameters are changed in place and the same
            ' instance is returned.
            Dim given As BaseCollection = Values(Defaults)
            For Each p As ObjectProperty In params.Values
                If given.ContainsKey(p.Name) Then
                    ' A given default wins even when it is empty, because Values has already
                    ' turned a Nothing value into "".
                    p.DefaultValue = If(given(p.Name), String.Empty).ToString()
                ElseIf Not Util.IsBlank(p.DefaultValue) Then
                    ' Without a record, only the user's default variables are filled in; with one,
                    ' the record's values are parsed into the default as well.
                    p.DefaultValue = If(entity Is Nothing, Token.UserSecurity.ParseDefaultVars(p.DefaultValue), entity.ParseString(p.DefaultValue, True))
                End If
            Next
            Return params
        End Function

        Private Shared Function Record(ObjectName As String, ObjectWhere As String) As EntityObject
            ' There is no record when ObjectWhere is blank or the object is a collection, so
            ' ApplyDefaults then parses defaults with the user's variables alone.
            If Util.IsBlank(ObjectWhere) OrElse Token.ObjectsConfiguration(ObjectName).IsCollection Then Return Nothing
            Return New EntityObject(ObjectName, ObjectWhere, Token)
        End Function

        ''' <summary>What a dependency makes of the dependant property, given the form's values.</summary>
        Private Shared Function Dependency(d As ObjectDependantProperty, vals As BaseCollection, withValue As Boolean, withList As Boolean) As BaseCollection
            ' The reply always carries PropertyName, and it gains only the keys whose rule is
            ' configured (Value, List, Enabled, Visible, Required, CssClass). A missing key leaves
            ' that aspect of the dependant property as it is.
            Dim r As New BaseCollection()
            r("PropertyName") = d.DependantPropertyName
            ' This is the driving property's current value; it is "" when the property is absent
            ' from the form or Nothing.
            Dim v As String = If(vals.ContainsKey(d.PropertyName), If(vals(d.PropertyName), String.Empty).ToString(), String.Empty)
            ' Matching is exact and case-sensitive against the pipe-separated items; for example
            ' "A|B" matches "B" but not "b" or "A|B".
            Dim inList = Function(list As String) Not Util.IsBlank(list) AndAlso list.Split("|"c).Contains(v)
            ' A new manager opens on the dependency's own connection for every call, and the
            ' Finally block closes it even when one of the queries throws.
            Dim dm As New DataManager(d.ConnStringId, False, Nothing)
            Try
                If withValue AndAlso Not Util.IsBlank(d.SQLValue) Then r("Value") = dm.GetValue(Parse(d.SQLValue, vals))
                If withList AndAlso Not Util.IsBlank(d.SQLComboSentence) Then
                    Dim sql As String = Parse(d.SQLComboSentence, vals)
                    ' The filter is applied outside the combo's sentence, which is wrapped as
                    ' subquery c, so the filter can name the sentence's output columns.
                    If Not Util.IsBlank(d.SQLComboFilter) Then sql = "SELECT * FROM (" & sql & ") c WHERE " & Parse(d.SQLComboFilter, vals)
                    r("List") = Rows(dm.DataTable(sql))
                End If
                ' An SQL rule takes precedence over the value lists. When both lists are set, only
                ' EnabledValues decides; DisabledValues counts only when EnabledValues is blank.
                If Not Util.IsBlank(d.SQLEnabled) Then
                    r("Enabled") = Truth(dm.GetValue(Parse(d.SQLEnabled, vals)))
                ElseIf Not Util.IsBlank(d.EnabledValues) OrElse Not Util.IsBlank(d.DisabledValues) Then
                    ' For example, with DisabledValues "X|Y" and EnabledValues blank, a value of
                    ' "Z" gives Enabled True and "X" gives False. With EnabledValues "A|B", a
                    ' value of "C" gives False.
                    r("Enabled") = If(Util.IsBlank(d.EnabledValues), Not inList(d.DisabledValues), inList(d.EnabledValues))
                End If
                If Not Util.IsBlank(d.SQLVisible) Then
                    r("Visible") = Truth(dm.GetValue(Parse(d.SQLVisible, vals)))
                ElseIf Not Util.IsBlank(d.VisibleValues) OrElse Not Util.IsBlank(d.HiddenValues) Then
                    r("Visible") = If(Util.IsBlank(d.VisibleValues), Not inList(d.HiddenValues), inList(d.VisibleValues))
                End If
                If Not Util.IsBlank(d.SQLRequired) Then
                    r("Required") = Truth(dm.GetValue(Parse(d.SQLRequired, vals)))
                ElseIf Not Util.IsBlank(d.RequiredValues) OrElse Not Util.IsBlank(d.NotRequiredValues) Then
                    r("Required") = If(Util.IsBlank(d.RequiredValues), Not inList(d.NotRequiredValues), inList(d.RequiredValues))
                End If
                ' The class comes back as the query returns it, with no Truth conversion.
                If Not Util.IsBlank(d.SQLClass) Then r("CssClass") = dm.GetValue(Parse(d.SQLClass, vals))
            Finally
                dm.Close()
            End Try
            Return r
        End Function

        ''' <summary>The form's record of ObjectName: a new one when IsNew, else the one of the key values in vals (new when they are blank).</summary>
        Private Shared Function FormEntity(ObjectName As String, IsNew As Boolean, vals As BaseCollection) As EntityObject
            ' Collection objects and a blank name give Nothing, so the form process then runs with
            ' no record.
            If Util.IsBlank(ObjectName) OrElse Token.ObjectsConfiguration(ObjectName).IsCollection Then Return Nothing
            Dim e As New EntityObject(ObjectName, Token)
            If IsNew Then Return e
            ' Only key values that are present and non-blank are copied onto a blank record. Its
            ' KeyWhereString then builds the where clause that loads the stored record.
            For Each k As String In e.KeyCollection.Keys
                If vals.ContainsKey(k) AndAlso Not Util.IsBlank(vals(k)) Then e(k) = vals(k)
            Next
            Return New EntityObject(ObjectName, e.KeyWhereString, Token)
        End Function

        ''' <summary>
        ''' What the form process ProcessName (none when blank) asks of the form, as entries of the reply (the FormAction's
        ''' fields): it runs with a FormSender of the form's record, its values and the property changed (blank on load).
        ''' </summary>
        Private Shared Function FormActions(ProcessName As String, ObjectName As String, IsNew As Boolean, vals As BaseCollection, PropertyName As String) As List(Of BaseCollection)
            ' A blank process name gives an empty list, so callers can always AddRange the result.
            Dim result As New List(Of BaseCollection)
            If Util.IsBlank(ProcessName) Then Return result
            Dim entity As EntityObject = FormEntity(ObjectName, IsNew, vals)
            Dim manager As New ProcessManager(ProcessName, Token)
            ' The record and the form's values travel in the FormSender, whose PropertyName tells
            ' the process which change triggered it.
            Dim ret As ProcessManager.ProcessHelper = manager.run(entity, Nothing, True, New ProcessManager.FormSender With {.Entity = entity, .FormValues = vals, .PropertyName = PropertyName})
            ' A run that reports no success, or that leaves an exception, is thrown. The message
            ' is the exception's if there is one, otherwise the process's name.
            If Not ret.Success OrElse ret.LastException IsNot Nothing Then Throw New LocalizedException(ret.LastException, If(ret.LastException Is Nothing, ProcessName, ret.LastException.Message))
            ' Actions the process queued on the manager are read after the run; Nothing is treated
            ' as none.
            For Each a As ProcessManager.FormAction In If(manager.FormActions, New List(Of ProcessManager.FormAction))
                Dim r As New BaseCollection()
                ' Every public property of FormAction is copied by reflection into an entry of the
                ' same name, so a property added to FormAction reaches the reply with no change
                ' here.
                For Each f As Reflection.PropertyInfo In GetType(ProcessManager.FormAction).GetProperties()
                    r(f.Name) = f.GetValue(a)
                Next
                result.Add(r)
            Next
            Return result
        End Function

        ''' <summary>Runs an object's property lists: the combo's sentence with the conditions, a page of DropDownRows.</summary>
        Private Shared Function ComboRows(dm As DataManager, sql As String, where As List(Of String), ps As List(Of System.Data.Common.DbParameter), Page As Integer, PageSize As Integer) As DataTable
            ' Conditions are ANDed over the sentence wrapped as c. For example, "SELECT id, name
            ' FROM t" with "c.name LIKE @Value" becomes "SELECT * FROM (SELECT id, name FROM t) c
            ' WHERE c.name LIKE @Value".
            If where.Count > 0 Then sql = "SELECT * FROM (" & sql & ") c WHERE " & String.Join(" AND ", where)
            ' Page arrives 1-based and is passed 0-based: Page 1 becomes 0, and 0 or a negative
            ' number is also clamped to 0.
            Return dm.DataTable(sql, Math.Max(Page - 1, 0), PageSize, ps)
        End Function

#End Region

#Region "Templates"

        ''' <summary>The form of a record (a new one when ObjectWhere is blank, a copy of it when Clone), with Defaults set.</summary>
        Public Shared Function GetEditTemplate(ObjectName As String, ObjectWhere As String, ModuleName As String, Defaults As KeyValuePairs(), TemplateId As String, Clone As Boolean) As Object
            ' A blank ObjectWhere builds a new record; otherwise the stored record is loaded.
            Dim e As EntityObject = If(Util.IsBlank(ObjectWhere), New EntityObject(ObjectName, Token), New EntityObject(ObjectName, ObjectWhere, Token))
            ' The view right is checked before defaults are applied or the view is logged.
            If Not e.CanView() Then Throw New LocalizedException("You may not see this object.", LocalizedException.SeverityTypes.Security)
            If Defaults IsNot Nothing Then
                For Each d As KeyValuePairs In Defaults
                    ' Keys that are not properties of the object are ignored. On an existing
                    ' record the defaults overwrite the loaded values.
                    If e.Properties().Contains(d.Key) Then e(d.Key) = d.Value
                Next
            End If
            ' A view is logged for every loaded record, including one opened in order to clone it.
            If Not e.IsNew Then e.LogView()
            ' For a clone, ObjectWhere is cleared and IsNew is set to True, so the client saves it
            ' as an insert, and CanUpdate then reflects the insert right. A template is fetched
            ' only when TemplateId is given.
            Return New With {.ObjectName = ObjectName, .ObjectWhere = If(Clone, String.Empty, ObjectWhere), .ModuleName = ModuleName,
                             .IsNew = e.IsNew OrElse Clone, .CanUpdate = If(e.IsNew OrElse Clone, e.CanInsert(), e.CanUpdate()),
                             .Template = If(Util.IsBlank(TemplateId), Nothing, e.GetTemplate(TemplateId)), .Properties = e.BasicProperties(Nothing, True)}
        End Function

        ''' <summary>The parameters of a report of the record (or of the list), with their defaults.</summary>
        Public Shared Function GetReportParamsTemplate(ObjectName As String, ObjectWhere As String, ModuleName As String, ReportName As String, Defaults As KeyValuePairs()) As ObjectReportsParamCollection
            ' The print right is checked before the report's settings are loaded.
            If Not Token.UserSecurity.CanPrintReport(ReportName) Then Throw New LocalizedException("You may not print this report.", LocalizedException.SeverityTypes.Security)
            Return ReportParamsDefaults(New ReportSettings(ReportName).Params, Record(ObjectName, ObjectWhere), Defaults)
        End Function

        ''' <summary>The parameters of a process run on the record (or on the list), with their defaults.</summary>
        Public Shared Function GetProcessParamsTemplate(ObjectName As String, ObjectWhere As String, ModuleName As String, ProcessName As String, Defaults As KeyValuePairs()) As ProcessParamCollection
            ' Record gives Nothing on a list (blank ObjectWhere), so the parameters' defaults are
            ' then parsed with the user's variables only.
            Return ApplyDefaults(New ProcessConfig(ProcessName).Params, Record(ObjectName, ObjectWhere), Defaults)
        End Function

        ''' <summary>A report's parameters with their defaults: the given ones, else their own parsed with the record's values.</summary>
        Public Shared Function ReportParamsDefaults(Params As ObjectReportsParamCollection, Entity As EntityObject, Defaults As KeyValuePairs()) As ObjectReportsParamCollection
            ' This public wrapper is for callers that already hold a record and report parameters.
            Return ApplyDefaults(Params, Entity, Defaults)
        End Function

        ''' <summary>The designer's view of an object's form: all its properties with their settings.</summary>
        Public Shared Function GetEditConfig(ObjectName As String) As ObjectPropertyCollection
            ' Only designers reach the object's property settings through this method.
            CheckDesigner()
            Return Token.ObjectsConfiguration(ObjectName).Properties
        End Function

#End Region

#Region "Combos"

        ''' <summary>A page of a combo's rows: those whose text holds Value, else those of the combo's filter.</summary>
        Public Shared Function GetComboData(Mode As String, ObjectName As String, PropertyName As String, CryptedSql As String, CryptedFilter As String, Value As String, Page As Integer, AdditionalWhere As String) As List(Of BaseCollection)
            ' Mode decides whether PropertyName is looked up among a process's parameters, a
            ' report's parameters or the object's properties.
            Dim p As ObjectProperty = PropsByMode(Mode, ObjectName)(PropertyName)
            Dim dm As New DataManager(p.ConnStringId, False, Nothing)
            Dim where As New List(Of String), ps As New List(Of System.Data.Common.DbParameter)
            ' Typed text takes precedence over the combo's filter; when Value is given, the filter
            ' is not applied. Value "ab" matches display text containing "ab" anywhere.
            If Not Util.IsBlank(Value) Then
                where.Add("c." & dm.QuoteName(p.SQLDisplayField) & " LIKE @Value")
                ps.Add(dm.Parameter("@Value", "%" & Value & "%"))
            ElseIf Not Util.IsBlank(Plain(CryptedFilter)) Then
                where.Add(Token.UserSecurity.ParseDefaultVars(Plain(CryptedFilter)))
            End If
            ' AdditionalWhere is ANDed in on both paths, whether or not Value is given.
            If Not Util.IsBlank(AdditionalWhere) Then where.Add(Token.UserSecurity.ParseDefaultVars(AdditionalWhere))
            Try
                ' The sentence is the client's encrypted one if it decrypts, otherwise the
                ' property's own. The page size is the property's DropDownRows when positive,
                ' otherwise the interface's default.
                Return Rows(ComboRows(dm, Token.UserSecurity.ParseDefaultVars(If(Plain(CryptedSql), Plain(p.SQLSentence))), where, ps, Page,
                                      If(p.DropDownRows > 0, p.DropDownRows, Token.UserSecurity.Profile.ActiveInterface.DefaultDropDownRows)))
            Finally
                dm.Close()
            End Try
        End Function

        ''' <summary>The text a combo shows for Value (the row whose SQLValueField is Value).</summary>
        Public Shared Function GetComboText(Mode As String, ObjectName As String, PropertyName As String, CryptedSql As String, CryptedFilter As String, Value As String, Page As Integer, AdditionalWhere As String, SQLValueField As String) As String
            Dim p As ObjectProperty = PropsByMode(Mode, ObjectName)(PropertyName)
            Dim dm As New DataManager(p.ConnStringId, False, Nothing)
            ' A non-Nothing SQLValueField argument replaces the property's value field in the
            ' match.
            Dim where As New List(Of String) From {"c." & dm.QuoteName(If(SQLValueField, p.SQLValueField)) & " = @Value"}
            If Not Util.IsBlank(AdditionalWhere) Then where.Add(Token.UserSecurity.ParseDefaultVars(AdditionalWhere))
            Try
                ' This asks for page 1 with size 1, so at most one row comes back.
                Dim dt As DataTable = ComboRows(dm, Token.UserSecurity.ParseDefaultVars(If(Plain(CryptedSql), Plain(p.SQLSentence))), where,
                                                New List(Of System.Data.Common.DbParameter) From {dm.Parameter("@Value", Value)}, 1, 1)
                ' No matching row gives an empty string rather than an exception.
                If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return String.Empty
                Return dt.Rows(0)(p.SQLDisplayField).ToString()
            Finally
                dm.Close()
            End Try
        End Function

        ''' <summary>The text of the row of a data view whose ValueField is Value (the first other column).</summary>
        Public Shared Function GetComboTextByView(ObjectName As String, ViewName As String, ValueField As String, Value As String) As String
            ' The view's own connection is used when it is set, and the object's connection
            ' otherwise.
            Dim v As ObjectDataViewSettings = Token.ObjectsConfiguration(ObjectName).DataViews(ViewName)
            Dim dm As New DataManager(If(Util.IsBlank(v.ConnStringId), Token.ObjectsConfiguration(ObjectName).ConnStringId, v.ConnStringId), False, Nothing)
            Try
                Dim dt As DataTable = ComboRows(dm, Token.UserSecurity.ParseDefaultVars(v.SQL), New List(Of String) From {"c." & dm.QuoteName(ValueField) & " = @Value"},
                                                New List(Of System.Data.Common.DbParameter) From {dm.Parameter("@Value", Value)}, 1, 1)
                If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return String.Empty
                ' For example, with columns (Id, Name) and ValueField "id", Name is returned,
                ' since the comparison ignores case. When the value field is the only column, its
                ' own value is returned.
                For Each c As DataColumn In dt.Columns
                    If Not String.Equals(c.ColumnName, ValueField, StringComparison.OrdinalIgnoreCase) Then Return dt.Rows(0)(c).ToString()
                Next
                Return dt.Rows(0)(0).ToString()
            Finally
                dm.Close()
            End Try
        End Function

        ''' <summary>A page of a data view's rows whose DisplayField holds Value, on CnnString (blank: the view's).</summary>
        Public Shared Function GetComboDataView(ObjectName As String, ViewName As String, DisplayField As String, Value As String, Page As Integer, PageSize As String, AdditionalWhere As String, SQLFilter As String, CnnString As String) As List(Of BaseCollection)
            Dim os As ObjectSettings = Token.ObjectsConfiguration(ObjectName)
            Dim v As ObjectDataViewSettings = os.DataViews(ViewName)
            ' The connection is chosen in order of precedence: the given CnnString, then the
            ' view's connection, then the object's.
            Dim dm As New DataManager(If(Not Util.IsBlank(CnnString), CnnString, If(Util.IsBlank(v.ConnStringId), os.ConnStringId, v.ConnStringId)), False, Nothing)
            Dim where As New List(Of String), ps As New List(Of System.Data.Common.DbParameter)
            If Not Util.IsBlank(Value) Then
                where.Add("c." & dm.QuoteName(DisplayField) & " LIKE @Value")
                ps.Add(dm.Parameter("@Value", "%" & Value & "%"))
            End If
            ' Unlike GetComboData, here the filter is applied together with the typed text, and
            ' both conditions are parsed for the user's variables.
            For Each w As String In {SQLFilter, AdditionalWhere}
                If Not Util.IsBlank(w) Then where.Add(Token.UserSecurity.ParseDefaultVars(w))
            Next
            Dim size As Integer = 0
            ' PageSize arrives as text. For example, "25" gives 25, while "abc", "0" or "-3" fall
            ' back to the interface's default number of rows.
            If Not Integer.TryParse(PageSize, size) OrElse size <= 0 Then size = Token.UserSecurity.Profile.ActiveInterface.DefaultDropDownRows
            Try
                Return Rows(ComboRows(dm, Token.UserSecurity.ParseDefaultVars(v.SQL), where, ps, Page, size))
            Finally
                dm.Close()
            End Try
        End Function

#End Region

#Region "Dependencies"

        ''' <summary>
        ''' What every dependency of the form makes of its dependant property. A new record gets the dependants' values;
        ''' a form only to be viewed gets no lists.
        ''' </summary>
        Public Shared Function ProcessAllDependencies(ObjectName As String, ProcessName As String, ReportName As String, IsNew As Boolean, IsView As Boolean, Properties As KeyValuePairs()) As List(Of BaseCollection)
            Dim vals As BaseCollection = Values(Properties)
            Dim result As New List(Of BaseCollection)
            Dim loadProcessName As String = Nothing
            ' Props also fills loadProcessName through ByRef, and that value drives the form
            ' actions below.
            For Each p As ObjectProperty In Props(ObjectName, ProcessName, ReportName, loadProcessName).Values
                ' Properties with no dependencies add nothing to the reply.
                If p.DependingProperties Is Nothing Then Continue For
                For Each d As ObjectDependantProperty In p.DependingProperties
                    ' IsNew controls whether dependant values are computed (withValue), and IsView
                    ' suppresses the combo lists (withList).
                    result.Add(Dependency(d, vals, IsNew, Not IsView))
                Next
            Next
            ' The load process's actions follow all dependency entries; the blank property name
            ' marks the call as a load.
            result.AddRange(FormActions(loadProcessName, ObjectName, IsNew, vals, String.Empty))
            Return result
        End Function

        ''' <summary>The dependencies of each row of a list, by RowId.</summary>
        Public Shared Function ProcessAllListDependencies(ObjectRowDependency As List(Of ObjectRowDependencyHelper)) As Dictionary(Of String, List(Of BaseCollection))
            ' Each row is processed independently with its own object, process or report and its
            ' own values.
            Dim result As New Dictionary(Of String, List(Of BaseCollection))
            For Each r As ObjectRowDependencyHelper In ObjectRowDependency
                result(r.RowId) = ProcessAllDependencies(r.ObjectName, r.ProcessName, r.ReportName, r.IsNew, r.IsView, r.Properties)
            Next
            Return result
        End Function

        ''' <summary>What the change of PropertyName makes of each property depending on it.</summary>
        Public Shared Function ProcessDependencies(ObjectName As String, ProcessName As String, ReportName As String, PropertyName As String, Properties As KeyValuePairs()) As List(Of BaseCollection)
            Dim vals As BaseCollection = Values(Properties)
            Dim result As New List(Of BaseCollection)
            ' An unknown PropertyName surfaces from this lookup before any dependency query runs.
            Dim p As ObjectProperty = Props(ObjectName, ProcessName, ReportName)(PropertyName)
            If p.DependingProperties IsNot Nothing Then
                For Each d As ObjectDependantProperty In p.DependingProperties
                    result.Add(Dependency(d, vals, True, True))
                Next
            End If
            ' IsNew is passed as False, so FormEntity loads the record through the key values in
            ' the form before running the property's on-change process.
            result.AddRange(FormActions(p.OnChangeProcessName, ObjectName, False, vals, PropertyName))
            Return result
        End Function

        ''' <summary>The lists of the search properties that depend on PropertyObjectName.PropertyName in search SearchId.</summary>
        Public Shared Function ProcessFilterDependencies(SearchId As String, ObjectName As String, PropertyObjectName As String, PropertyName As String, Properties As KeyValuePairs()) As List(Of BaseCollection)
            Dim vals As BaseCollection = Values(Properties)
            Dim result As New List(Of BaseCollection)
            ' The dependency rows are read and the configuration connection is closed before any
            ' dependant combo query opens its own connection.
            Dim cdm As DataManager = ConfigDm()
            Dim deps As DataTable
            Try
                ' The ObjectName column is matched against PropertyObjectName, the owner of the
                ' changed property; ObjectName is used only for the fallback connection.
                deps = cdm.DataTable("SELECT d.DependantObjectName, d.DependantPropertyName, d.SQLComboSentence, d.SQLComboFilter, d.ConnStringId FROM ConfigObjectSearchDependencies d WHERE d.SearchId = @SearchId AND d.ObjectName = @ObjectName AND d.PropertyName = @PropertyName",
                                     New List(Of System.Data.Common.DbParameter) From {cdm.Parameter("@SearchId", SearchId), cdm.Parameter("@ObjectName", PropertyObjectName), cdm.Parameter("@PropertyName", PropertyName)})
            Finally
                cdm.Close()
            End Try
            For Each r As DataRow In deps.Rows
                ' Search dependencies are wrapped as an ObjectDependantProperty so the Dependency
                ' method can be reused. With withValue False and withList True, the combo list is
                ' what this path computes from the search table.
                Dim d As New ObjectDependantProperty With {.PropertyName = PropertyName, .DependantPropertyName = r("DependantPropertyName").ToString(),
                    .SQLComboSentence = r("SQLComboSentence").ToString(), .SQLComboFilter = r("SQLComboFilter").ToString(),
                    .ConnStringId = If(Util.IsBlank(r("ConnStringId")), Token.ObjectsConfiguration(ObjectName).ConnStringId, r("ConnStringId").ToString())}
                Dim one As BaseCollection = Dependency(d, vals, False, True)
                ' Each entry also names the dependant's object, because a search can span several
                ' objects.
                one("ObjectName") = r("DependantObjectName").ToString()
                result.Add(one)
            Next
            Return result
        End Function

        ''' <summary>Whether the value of PropertyName is valid: given when required, matching its RegExp and its SQL validator.</summary>
        Public Shared Function ValidateProperty(ObjectName As String, ProcessName As String, ReportName As String, PropertyName As String, Properties As KeyValuePairs()) As Object
            ' Checks run in order (required, then pattern, then the SQL validator), and the first
            ' failure is returned along with its configured message.
            Dim vals As BaseCollection = Values(Properties)
            Dim p As ObjectProperty = Props(ObjectName, ProcessName, ReportName)(PropertyName)
            Dim v As String = If(vals.ContainsKey(PropertyName), If(vals(PropertyName), String.Empty).ToString(), String.Empty)
            If p.IsRequired AndAlso Util.IsBlank(v) Then Return New With {.Valid = False, .Message = p.IsRequiredMessage}
            ' The pattern is tested only on a non-blank value, so an empty value of a property
            ' that is not required passes.
            If Not Util.IsBlank(v) AndAlso Not Util.IsBlank(p.RegExp) AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(v, p.RegExp) Then Return New With {.Valid = False, .Message = p.RegExpText}
            ' The validator is run only when it is stored encrypted; Plain turns unencrypted text
            ' into Nothing, which skips the SQL check.
            Dim sql As String = Plain(p.SQLValidator)
            If Not Util.IsBlank(sql) Then
                Dim dm As New DataManager(p.ConnStringId, False, Nothing)
                Try
                    ' The first value of the validator's query is read through Truth; for example,
                    ' 0 or "false" fails the validation.
                    If Not Truth(dm.GetValue(Parse(sql, vals))) Then Return New With {.Valid = False, .Message = p.ValidatorMessage}
                Finally
                    dm.Close()
                End Try
            End If
            Return New With {.Valid = True, .Message = String.Empty}
        End Function

        ''' <summary>Replaces the dependencies of PropertyName (of a process's or report's parameters, else an object's).</summary>
        Public Shared Function SaveDependenciesConfig(ObjectName As String, ProcessName As String, ReportName As String, PropertyName As String, Dependencies As DependencyHelper()) As Boolean
            CheckDesigner()
            Dim t As String(), owner As String
            If Not Util.IsBlank(ProcessName) Then
                ' t(0) is the table, and t(1) to t(17) are its columns in the order owner,
                ' property, dependant, connection, and then the rule columns. The column names are
                ' used exactly as the tables define them.
                t = {"ConfigProcessDependencies", "codigo", "par_id", "dep_par_id", "cnn_id", "cde_sql_value", "cde_sql_combo", "cde_sql_combo_flt", "cde_sql_enabled", "cde_enabled", "cde_disabled", "cde_sql_visible", "cde_visible", "cde_hidden", "cde_sql_required", "cde_required", "cde_not_required", "cde_sql_class"}
                owner = ProcessName
            ElseIf Not Util.IsBlank(ReportName) Then
                t = {"ConfigReportDependencies", "ReportName", "PropertyName", "DependantProperty", "ConnStringId", "DependantSqlValue", "DependantSqlCombo", "DependentComboFilter", "DependantSqlEnabled", "DependantEnabledValues", "DependantDisabledValues", "DependentSqlVisible", "DependentVisibleValues", "DependentHiddenValues", "DependentSqlRequired", "DependantRequiredValues", "DependantNotRequiredValues", "DependentSqlClass"}
                owner = ReportName
            Else
                t = {"ConfigObjectDependencies", "ObjectName", "PropertyName", "DependantPropertyName", "ConnStringId", "SQLValue", "SQLComboSentence", "SQLComboFilter", "SQLEnabled", "EnabledValues", "DisabledValues", "SQLVisible", "VisibleValues", "HiddenValues", "SQLRequired", "RequiredValues", "NotRequiredValues", "SQLClass"}
                owner = ObjectName
            End If
            Dim dm As DataManager = ConfigDm()
            Try
                dm.BeginTrans()
                ' Saving replaces the whole set: every existing row of this owner and property is
                ' deleted and the given rows are inserted, all in one transaction.
                Exec(dm, "DELETE FROM " & t(0) & " WHERE " & t(1) & " = @p0 AND " & t(2) & " = @p1",
                                         New List(Of System.Data.Common.DbParameter) From {dm.Parameter("@p0", owner), dm.Parameter("@p1", PropertyName)})
                ' Nothing or an empty array performs only the delete, which clears the property's
                ' dependencies.
                For Each d As DependencyHelper In If(Dependencies, {})
                    Dim v As Object() = {owner, PropertyName, d.DependantPropertyName, d.ConnStringId, d.SQLValue, d.SQLComboSentence, d.SQLComboFilter, d.SQLEnabled,
                        d.EnabledValues, d.DisabledValues, d.SQLVisible, d.VisibleValues, d.HiddenValues, d.SQLRequired, d.RequiredValues, d.NotRequiredValues, d.SQLClass}
                    ' The columns t(1..17) are paired by position with parameters @p0..@p16. For
                    ' example, owner goes to @p0 in t(1) and SQLClass to @p16 in t(17). Nothing
                    ' values are sent as DBNull.
                    Exec(dm, "INSERT INTO " & t(0) & " (" & String.Join(", ", t.Skip(1)) & ") VALUES (" & String.Join(", ", v.Select(Function(x, i) "@p" & i)) & ")",
                                             v.Select(Function(x, i) dm.Parameter("@p" & i, If(x, DBNull.Value))).ToList())
                Next
                dm.CommitTrans()
            Catch
                dm.RollbackTrans()
                Throw
            Finally
                dm.Close()
            End Try
            ' The object's cached settings are reloaded only for object dependencies, and only
            ' after a successful commit.
            If Util.IsBlank(ProcessName) AndAlso Util.IsBlank(ReportName) Then Token.ObjectsConfiguration.Reload(ObjectName)
            Return True
        End Function

        ''' <summary>Replaces the dependencies of ObjectName.PropertyName in search SearchId.</summary>
        Public Shared Function SaveFilterDependenciesConfig(SearchId As String, ObjectName As String, PropertyName As String, Dependencies As DependencyFilterHelper()) As Boolean
            CheckDesigner()
            Dim dm As DataManager = ConfigDm()
            Try
                dm.BeginTrans()
                Exec(dm, "DELETE FROM ConfigObjectSearchDependencies WHERE SearchId = @SearchId AND ObjectName = @ObjectName AND PropertyName = @PropertyName",
                                         New List(Of System.Data.Common.DbParameter) From {dm.Parameter("@SearchId", SearchId), dm.Parameter("@ObjectName", ObjectName), dm.Parameter("@PropertyName", PropertyName)})
                ' Nothing or an empty array only clears the search's dependencies on this
                ' property.
                For Each d As DependencyFilterHelper In If(Dependencies, {})
                    ' The CObj casts let If fall back to DBNull for Nothing strings, since String
                    ' and DBNull share no common type.
                    Exec(dm, "INSERT INTO ConfigObjectSearchDependencies (SearchId, ObjectName, PropertyName, DependantObjectName, DependantPropertyName, SQLComboSentence, SQLComboFilter, ConnStringId) VALUES (@SearchId, @ObjectName, @PropertyName, @DependantObjectName, @DependantPropertyName, @SQLComboSentence, @SQLComboFilter, @ConnStringId)",
                        New List(Of System.Data.Common.DbParameter) From {dm.Parameter("@SearchId", SearchId), dm.Parameter("@ObjectName", ObjectName), dm.Parameter("@PropertyName", PropertyName),
                            dm.Parameter("@DependantObjectName", If(d.DependantObjectName, ObjectName)), dm.Parameter("@DependantPropertyName", d.DependantPropertyName),
                            dm.Parameter("@SQLComboSentence", If(CObj(d.SQLComboSentence), DBNull.Value)), dm.Parameter("@SQLComboFilter", If(CObj(d.SQLComboFilter), DBNull.Value)),
                            dm.Parameter("@ConnStringId", If(CObj(d.ConnStringId), DBNull.Value))})
                Next
                dm.CommitTrans()
            Catch
                dm.RollbackTrans()
                Throw
            Finally
                dm.Close()
            End Try
            Return True
        End Function

#End Region

#Region "Designer"

        ''' <summary>Places and sizes the properties (Mode process: the parameters of process ObjectName, in order of PositionY).</summary>
        Public Shared Function ResizeProperties(Mode As String, Properties As PropertyResize()) As Boolean
            ' In process mode the object name holds the process name and only the parameter tables
            ' are touched.
            CheckDesigner()
            Dim process As Boolean = String.Equals(Mode, "process", StringComparison.OrdinalIgnoreCase)
            Dim dm As DataManager = ConfigDm()
            Try
                ' Each property is updated in its own statement with no transaction; an Exec
                ' failure stops the loop and leaves the earlier updates in place.
                For Each p As PropertyResize In Properties
                    Dim ps As New List(Of System.Data.Common.DbParameter) From {dm.Parameter("@ObjectName", p.ObjectName), dm.Parameter("@PropertyName", p.PropertyName),
                        dm.Parameter("@PositionX", p.PositionX), dm.Parameter("@PositionY", p.PositionY), dm.Parameter("@Width", p.Width), dm.Parameter("@Height", p.Height)}
                    If process Then
                        ' In process mode PositionY becomes the parameter's order; PositionX is
                        ' not stored.
                        Exec(dm, "UPDATE ConfigProcessParams SET cpar_order = @PositionY, cpar_width = @Width, cpar_height = @Height WHERE codigo = @ObjectName AND par_id = @PropertyName", ps)
                    Else
                        Exec(dm, "UPDATE ConfigObjectProperties SET PositionX = @PositionX, PositionY = @PositionY, Width = @Width, Height = @Height WHERE ObjectName = @ObjectName AND PropertyName = @PropertyName", ps)
                    End If
                Next
            Finally
                dm.Close()
            End Try
            If Not process Then
                ' Each changed object is reloaded once, however many of its properties were moved.
                For Each n As String In Properties.Select(Function(p) p.ObjectName).Distinct()
                    Token.ObjectsConfiguration.Reload(n)
                Next
            End If
            Return True
        End Function

        ''' <summary>
        ''' Puts a property of no field of kind Kind (its type: separator or placeholder) on the row of PropertyName of object
        ''' Name's form (Above: 1 above it, else below), moving the rows from there down. Mode as for ResizeProperties: only
        ''' object forms have rows of their own.
        ''' </summary>
        Private Shared Function InsertRow(Mode As String, Name As String, PropertyName As String, Above As Integer, Kind As String) As String
            CheckDesigner()
            ' Process parameters are rejected before anything is read or written.
            If String.Equals(Mode, "process", StringComparison.OrdinalIgnoreCase) Then Throw New LocalizedException("A process's parameters take no " & Kind & ".")
            Dim dm As DataManager = ConfigDm()
            ' The name is Kind followed by the first 8 hex digits of a new GUID, for example
            ' "separator" plus 8 characters.
            Dim newName As String = Kind & Guid.NewGuid().ToString("N").Substring(0, 8)
            Try
                Dim ps As New List(Of System.Data.Common.DbParameter) From {dm.Parameter("@ObjectName", Name), dm.Parameter("@PropertyName", PropertyName),
                    dm.Parameter("@Above", If(Above = 1, 0, 1)), dm.Parameter("@NewName", newName), dm.Parameter("@TypeId", Kind)}
                Dim y As Object = dm.GetValue("SELECT p.PositionY + @Above FROM ConfigObjectProperties p WHERE p.ObjectName = @ObjectName AND p.PropertyName = @PropertyName", ps)
                ' An unknown property throws before any row is shifted.
                If y Is Nothing OrElse IsDBNull(y) Then Throw New LocalizedException("The object has no property " & PropertyName & ".")
                ps.Add(dm.Parameter("@Y", y))
                ' Rows are shifted before the insert so the new row at Y is not itself pushed
                ' down.
                Exec(dm, "UPDATE ConfigObjectProperties SET PositionY = PositionY + 1 WHERE ObjectName = @ObjectName AND PositionY >= @Y", ps)
                ' The new row starts in column 0 with width 12 and an empty label.
                Exec(dm, "INSERT INTO ConfigObjectProperties (ObjectName, PropertyName, Label, TypeId, PositionX, PositionY, Width) VALUES (@ObjectName, @NewName, '', @TypeId, 0, @Y, 12)", ps)
            Finally
                dm.Close()
            End Try
            ' The object is reloaded so its form shows the new row.
            Token.ObjectsConfiguration.Reload(Name)
            Return newName
        End Function

        ''' <summary>Inserts a separator row into object Name's form; its new property's name comes back.</summary>
        Public Shared Function InsertSeparator(Mode As String, Name As String, PropertyName As String, Above As Integer) As String
            Return InsertRow(Mode, Name, PropertyName, Above, "separator")
        End Function

        ''' <summary>Inserts an empty placeholder row into object Name's form; its new property's name comes back.</summary>
        Public Shared Function InsertPlaceHolder(Mode As String, Name As String, PropertyName As String, Above As Integer) As String
            Return InsertRow(Mode, Name, PropertyName, Above, "placeholder")
        End Function

        ''' <summary>The fields of the object's table that are no property of it yet.</summary>
        Public Shared Function GetNewProperties(ObjectName As String) As List(Of String)
            CheckDesigner()
            Dim os As ObjectSettings = Token.ObjectsConfiguration(ObjectName)
            Dim result As New List(Of String)
            For Each f As FieldSettings In os.Fields.Values
                ' A field counts as new when no property with a definition carries its name.
                If Not os.PropertiesWithDefinition.Contains(f.FieldName) Then result.Add(f.FieldName)
            Next
            Return result
        End Function

        ''' <summary>Adds field FieldName (FieldType: a TypeCode) to the object's table (or TableName) and makes it a property.</summary>
        Public Shared Function AddNewFields(ObjectName As String, FieldName As String, FieldType As Integer, Optional TableName As String = "") As Boolean
            CheckDesigner()
            Dim os As ObjectSettings = Token.ObjectsConfiguration(ObjectName)
            Dim dm As New DataManager(os.ConnStringId, False, Nothing)
            Try
                ' FieldType is a TypeCode number turned into a type by name; for example
                ' TypeCode.Int32 gives "System.Int32". String fields get length 255 and all others
                ' 0.
                Dim t As TypeCode = CType(FieldType, TypeCode)
                Dim f As New FieldSettings(dm, FieldName, False, False, True, Type.GetType("System." & t.ToString()), False, If(Util.IsBlank(TableName), os.TableName, TableName),
                                           If(t = TypeCode.String, 255, 0))
                ' A failed column add throws with the manager's exception before the field cache
                ' is touched.
                If Not dm.AddColumnToTable(f) Then Throw New LocalizedException(dm.LastException, "The field could not be added.")
            Finally
                dm.Close()
            End Try
            ' The field cache is reloaded so the new column is known before it is registered as a
            ' property at the end of the form.
            os.ReloadFields()
            Return AddNewProperties(ObjectName, {FieldName})
        End Function

        ''' <summary>Adds a property that is no field of the table (detached from the database), labelled PropertyLabel.</summary>
        Public Shared Function AddNewDetachedProperty(ObjectName As String, PropertyName As String, PropertyLabel As String) As Boolean
            CheckDesigner()
            ' The given label is used instead of the property's name.
            Return AddProperties(ObjectName, {PropertyName}, PropertyLabel)
        End Function

        ''' <summary>Makes the given fields of the object's table properties of it, each at the end of the form.</summary>
        Public Shared Function AddNewProperties(ObjectName As String, Properties As String()) As Boolean
            CheckDesigner()
            ' With no label given, each property is labelled with its own name.
            Return AddProperties(ObjectName, Properties, Nothing)
        End Function

        Private Shared Function AddProperties(ObjectName As String, Names As String(), Label As String) As Boolean
            Dim dm As DataManager = ConfigDm()
            Try
                For Each n As String In Names
                    ' Each insert takes the object's highest PositionY plus one, or 0 when it has
                    ' no properties yet. Because each statement sees the one before, names A and B
                    ' after a maximum of 7 land at 8 and 9.
                    Exec(dm, "INSERT INTO ConfigObjectProperties (ObjectName, PropertyName, Label, TypeId, PositionY) SELECT @ObjectName, @PropertyName, @Label, 'text', COALESCE(MAX(p.PositionY), -1) + 1 FROM ConfigObjectProperties p WHERE p.ObjectName = @ObjectName",
                        New List(Of System.Data.Common.DbParameter) From {dm.Parameter("@ObjectName", ObjectName), dm.Parameter("@PropertyName", n),
                            dm.Parameter("@Label", If(Label, n))})
                Next
            Finally
                dm.Close()
            End Try
            ' The object is reloaded only after all the inserts have run.
            Token.ObjectsConfiguration.Reload(ObjectName)
            Return True
        End Function

#End Region

    End Class

End Namespace
