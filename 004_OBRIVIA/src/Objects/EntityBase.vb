Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Data
Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.User.Interface
Imports OBRIVIA.Utilities.General

Namespace Objects

    ''' <summary>The object's settings from the user's token, its data manager and where clause.</summary>
    Public MustInherit Class EntityBase
        Implements IEntity

        Protected _conf As ObjectSettings
        Protected _token As ConfToken
        Protected _dm As DataManager
        Protected _where As String
        Protected _name As String

        Protected Sub New(name As String, where As String, token As ConfToken, dm As DataManager)
            _name = name
            _token = token
            _where = If(where, String.Empty)
            _conf = token.ObjectsConfiguration(name)
            If _conf Is Nothing Then Throw New ArgumentException("Unknown object " & name, NameOf(name))
            _dm = If(dm, New DataManager(If(String.IsNullOrEmpty(_conf.ConnStringId), "DataConnectionString", _conf.ConnStringId), False, Nothing))
        End Sub

        Public ReadOnly Property Name As String Implements IEntity.Name
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property ParentName As String Implements IEntity.ParentName
            Get
                Return _conf.ParentName
            End Get
        End Property

        Public ReadOnly Property TableName As String Implements IEntity.TableName
            Get
                Return _conf.TableName
            End Get
        End Property

        ''' <summary>The key columns joined by "|".</summary>
        Public ReadOnly Property KeyFields As String Implements IEntity.KeyFields
            Get
                Return String.Join("|", _conf.KeyFields.Cast(Of String)())
            End Get
        End Property

        Public ReadOnly Property Configuration As ObjectSettings Implements IEntity.Configuration
            Get
                Return _conf
            End Get
        End Property

        Public ReadOnly Property ConfToken As ConfToken Implements IEntity.ConfToken
            Get
                Return _token
            End Get
        End Property

        Public ReadOnly Property DataManager As DataManager Implements IEntity.DataManager
            Get
                Return _dm
            End Get
        End Property

        Public ReadOnly Property ObjectWhere As String Implements IEntity.ObjectWhere
            Get
                Return _where
            End Get
        End Property

        Public Property LastException As Exception Implements IEntity.LastException

        ''' <summary>The settings of the object's data view viewName; an unknown view is an ArgumentException.</summary>
        Private Function View(viewName As String) As ObjectDataViewSettings
            If viewName Is Nothing OrElse Not _conf.DataViews.Contains(viewName) Then Throw New ArgumentException("Unknown view " & viewName & " of " & _name, NameOf(viewName))
            Return _conf.DataViews(viewName)
        End Function

        ''' <summary>The columns of the view's rows that meet every non-blank condition.</summary>
        Private Shared Function ViewSql(view As ObjectDataViewSettings, columns As String, ParamArray conditions As String()) As String
            Dim parts As String() = conditions.Where(Function(c) Not String.IsNullOrWhiteSpace(c)).Select(Function(c) "(" & c & ")").ToArray()
            Dim sql As String = "SELECT " & columns & " FROM (" & view.SQL & ") v"
            If parts.Length > 0 Then sql &= " WHERE " & String.Join(" AND ", parts)
            Return sql
        End Function

        ''' <summary>result, or the data manager's failure (kept in LastException) thrown.</summary>
        Protected Function CheckedValue(Of T)(result As T) As T
            If _dm.LastException IsNot Nothing Then
                LastException = _dm.LastException
                Throw _dm.LastException
            End If
            Return result
        End Function

        ''' <summary>
        ''' One page (zero-based; size 0: all) of the object's data view viewName, limited to the rows that meet the
        ''' object's where and filter, in orderBy or else the view's order.
        ''' </summary>
        Public Function GetDataView(viewName As String, page As Integer, pageSize As Integer, filter As String, orderBy As String,
                                    Optional opt1 As String = Nothing, Optional opt2 As Object = Nothing) As DataTable
            Dim v As ObjectDataViewSettings = View(viewName)
            Dim sql As String = ViewSql(v, "*", _where, filter)
            If String.IsNullOrWhiteSpace(orderBy) Then orderBy = v.OrderBy
            If Not String.IsNullOrWhiteSpace(orderBy) Then sql &= " ORDER BY " & orderBy
            Return CheckedValue(_dm.DataTable(sql, viewName, page, pageSize))
        End Function

        ''' <summary>Every row of the data view viewName that meets the object's where, in the view's order.</summary>
        Public Function GetDataView(viewName As String) As DataTable
            Return GetDataView(viewName, 0, 0, Nothing, Nothing)
        End Function

        ''' <summary>How many rows of the data view viewName meet the object's where and filter.</summary>
        Public Function GetDataViewCount(viewName As String, filter As String) As Integer
            Return CInt(CheckedValue(_dm.GetValue(ViewSql(View(viewName), "COUNT(*)", _where, filter))))
        End Function

        ''' <summary>The columns of the data view viewName (name, type, length), read without rows.</summary>
        Public Function GetDataViewSchema(viewName As String) As List(Of OBRIVIA.Utilities.SQL.SQLUtilities.FieldData)
            Dim table As DataTable = CheckedValue(_dm.DataTable(ViewSql(View(viewName), "*", "1 = 0"), viewName))
            Return OBRIVIA.Utilities.SQL.SQLUtilities.GetTableSchema(table)
        End Function

        ''' <summary>
        ''' The column names of the data view viewName; when viewName is no view of the object, of that SELECT
        ''' (blank: the object's table). valueField, when given and found, comes first.
        ''' </summary>
        Public Function GetViewColumnsNames(viewName As String, Optional valueField As String = Nothing) As List(Of String)
            Dim source As String
            If Not String.IsNullOrWhiteSpace(viewName) AndAlso _conf.DataViews.Contains(viewName) Then
                source = _conf.DataViews(viewName).SQL
            ElseIf Not String.IsNullOrWhiteSpace(viewName) Then
                source = viewName
            Else
                source = "SELECT * FROM " & QuotedTable()
            End If
            Dim table As DataTable = CheckedValue(_dm.DataTable("SELECT * FROM (" & source & ") v WHERE 1 = 0", "Columns"))
            Dim names As List(Of String) = table.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).ToList()
            Dim i As Integer = If(String.IsNullOrWhiteSpace(valueField), -1, names.FindIndex(Function(n) String.Equals(n, valueField, StringComparison.OrdinalIgnoreCase)))
            If i > 0 Then
                Dim field As String = names(i)
                names.RemoveAt(i)
                names.Insert(0, field)
            End If
            Return names
        End Function

        ''' <summary>The object's templates of templateType (all when blank), by id; none is an ArgumentException.</summary>
        Public Function GetTemplateList(templateType As String) As TemplatesCollection
            Dim list As New TemplatesCollection()
            For Each t As Template In _conf.Templates.Values
                If String.IsNullOrWhiteSpace(templateType) OrElse String.Equals(t.TemplateType, templateType, StringComparison.OrdinalIgnoreCase) Then list.Add(t)
            Next
            If list.Count = 0 Then Throw New ArgumentException("No template " & templateType & " of " & _name, NameOf(templateType))
            Return list
        End Function

        ''' <summary>The object's template templateId; an unknown id is an ArgumentException.</summary>
        Public Function GetTemplate(templateId As String) As Template
            If Not _conf.Templates.Contains(templateId) Then Throw New ArgumentException("Unknown template " & templateId & " of " & _name, NameOf(templateId))
            Return _conf.Templates(templateId)
        End Function

        ''' <summary>Whether the user may see the object (within its where).</summary>
        Public Function CanView() As Boolean
            Return _token.UserSecurity.CanViewObject(_conf, _where, _dm)
        End Function

        ''' <summary>
        ''' str with each {Property} (or {Property|FORMAT…}) replaced by its value (a blank value left as it is
        ''' when onlyIfNotBlank), then with the user's default variables.
        ''' </summary>
        Public Function ParseString(str As String, onlyIfNotBlank As Boolean) As String
            If String.IsNullOrEmpty(str) Then Return str
            Return _token.UserSecurity.ParseDefaultVars(Util.ParseString(str, ParseValues(), onlyIfNotBlank))
        End Function

        ''' <summary>The values ParseString puts in: an entity's own; a collection has none.</summary>
        Protected Overridable Function ParseValues() As BaseCollection
            Return New BaseCollection()
        End Function

        ''' <summary>
        ''' The report reportName of the object (one of its ReportCollection the user may print) as a Crystal
        ''' document: its file (relative to the application's folder), the object's connection, mode and
        ''' parameters, limited to the object's rows by its where and the report's additional where (only the
        ''' latter when the report takes no filter). The description is the report's, when it has one; cultureUI
        ''' is taken for the callers and not used (the document has no culture of its own).
        ''' </summary>
        Public Function GetCrystalReportDocument(reportName As String, cultureUI As String, reportMode As Reporting.eReportModes,
                                                 params As List(Of KeyValuePairs)) As Reporting.CrystalReportDocument Implements IEntity.GetCrystalReportDocument
            If reportName Is Nothing OrElse Not _conf.ReportCollection.Contains(reportName) Then Throw New ArgumentException("No report " & reportName & " of " & _name, NameOf(reportName))
            If Not _token.UserSecurity.CanPrintObject(_conf) OrElse Not _token.UserSecurity.CanPrintReport(reportName) Then
                Throw New UnauthorizedAccessException("Print denied on " & reportName)
            End If
            Dim report As New ReportSettings(reportName)
            Dim filters As String() = {If(report.NoFilter, Nothing, _where), report.AdditionalWhere}.Where(Function(c) Not String.IsNullOrWhiteSpace(c)).Select(Function(c) "(" & c & ")").ToArray()
            Dim file As String = report.ReportPath
            If Not IO.Path.IsPathRooted(file) Then file = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, file)
            Dim doc As New Reporting.CrystalReportDocument(file, _dm.ConnectString, reportMode, params, _conf.TableName, String.Join(" AND ", filters),
                                                           Nothing, report.FilterReportReplacingSentence, _conf.KeyFields, report.UseTLS1_2)
            If Not String.IsNullOrWhiteSpace(report.ReportDescrip) Then doc.ReportDescrip = report.ReportDescrip
            Return doc
        End Function

        ''' <summary>
        ''' A node of nodeType (id: the object's name and the type's text) whose children link the processes the
        ''' user may run: Process all of the object's, StaticProcess those always enabled, DynamicProcess those
        ''' enabled by their SQL, Parent those of the parent object. The defaults go with each process.
        ''' </summary>
        Public Function NavigationNode(nodeType As UserNavigateNodes.eNodeType, defaults As KeyValuePairs()) As UserNavigateNodes.NavigationNode Implements IEntity.NavigationNode
            Dim conf As ObjectSettings = _conf
            If nodeType = UserNavigateNodes.eNodeType.Parent Then conf = If(String.IsNullOrEmpty(_conf.ParentName), Nothing, _token.ObjectsConfiguration(_conf.ParentName))
            Dim objectDefaults As New BaseCollection()
            For Each kv As KeyValuePairs In If(defaults, New KeyValuePairs() {})
                objectDefaults(kv.Key) = kv.Value
            Next
            Dim node As New UserNavigateNodes.NavigationNode With {.NodeId = _name & "_" & StringEnum.GetStringValue(nodeType), .Type = nodeType,
                .Title = If(conf Is Nothing, _name, conf.Description), .ObjectName = _name, .ObjectWhere = _where, .ObjectDefaults = objectDefaults}
            If conf Is Nothing Then Return node
            For Each p As ObjectProcess In conf.ProcessCollection.Values
                Dim dynamic As Boolean = Not String.IsNullOrWhiteSpace(p.SQLEnabled)
                If (nodeType = UserNavigateNodes.eNodeType.StaticProcess AndAlso dynamic) OrElse (nodeType = UserNavigateNodes.eNodeType.DynamicProcess AndAlso Not dynamic) Then Continue For
                If Not _token.UserSecurity.CanRunProcess(conf, p.ProcessName) Then Continue For
                node.ChildNodes.Add(New UserNavigateNodes.NavigationNode With {.NodeId = p.ProcessName, .ParentNodeId = node.NodeId, .Order = p.Order,
                    .Title = p.MenuText, .IconClass = p.IconClass, .IconPath = p.IconPath, .Type = UserNavigateNodes.eNodeType.ProcessLink,
                    .ProcessName = p.ProcessName, .ProcessHasParams = p.ParamCount > 0, .TargetId = p.TargetId, .ObjectName = _name,
                    .ObjectWhere = _where, .Defaults = p.Defaults, .ObjectDefaults = objectDefaults, .BagOnly = p.BagOnly,
                    .SQLEnabled = p.SQLEnabled, .SQLEnabledDescrip = p.SQLEnabledDescrip})
            Next
            Return node
        End Function

        ''' <summary>A parameter of the object's connection, named @name, with its value.</summary>
        Protected Function NewParameter(name As String, value As Object) As System.Data.Common.DbParameter
            Return _dm.Parameter("@" & name, value)
        End Function

        ''' <summary>The object's table quoted for its connection.</summary>
        Protected Function QuotedTable() As String
            Return _dm.QuoteName(_conf.TableName)
        End Function

        Protected Function WhereSql() As String
            Return If(String.IsNullOrWhiteSpace(_where), String.Empty, " WHERE " & _where)
        End Function

    End Class

End Namespace
