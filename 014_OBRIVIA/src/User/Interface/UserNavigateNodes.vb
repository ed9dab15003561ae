' Builds a user's navigation menus from configuration data and checks each entry against the
' user's security settings. UserInterface holds two trees, MainNavigationNodes and
' NavigationNodes. Each tree is rooted at its own navigate id and filled through three
' loadNavigationNodes overloads that call each other. Nodes of type AutoGenerateObjects are not
' kept as they are: their SQL is run and the rows it returns become nodes in their place.
' deleteNode and relocateNode run a stored procedure and then call refreshNodes, which clears and
' reloads both trees. NavigationNodes is a collection keyed by NodeId, so every id in one
' collection must be unique.
Imports OBRIVIA.Utilities.SQL
Imports OBRIVIA.Data
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Localization
Imports OBRIVIA.Exceptions
Imports Resources

Namespace User.Interface

    ''' <summary>
    ''' Serializable container for the navigation types. The whole UserInterface, with its node
    ''' trees, can be serialized along with it.
    ''' </summary>
    <Serializable()>
    Public Class UserNavigateNodes
        ''' <summary>
        ''' Holds one user's interface settings and both navigation trees. The trees are built from
        ''' rows returned by a stored procedure and pruned by CheckNodeSecurity. Every loaded node
        ''' is a fresh NavigationNode, so rebuilding a tree replaces its nodes rather than updating
        ''' them.
        ''' </summary>
        <Serializable()>
        Public Class UserInterface
            Private Const mc_MaxLevel As Integer = 10
            Public InterfaceName As String
            Public Logo As String
            Public Skin As String
            Public Script As String
            Public Style As String
            Public MainNavigateId As String
            Public NavigateId As String
            Public StartUpPageName As String
            Public DefaultPageSize As Integer
            Public DefaultDropDownRows As Integer
            Public MainNavigationNodes As New NavigationNodes
            Public NavigationNodes As New NavigationNodes
            Public JSCollection As New ArrayList
            Public Plugins As New ArrayList
            Private _lastNodeNumber As Integer = 0
            ''' <summary>
            ''' Does nothing when MainNavigateId is blank. Otherwise it fetches the configuration
            ''' rows for that id and appends the resulting nodes to MainNavigationNodes without
            ''' clearing it first; refreshNodes clears the list before calling this.
            ''' </summary>
            Friend Sub LoadMainNavigateNodes(ByVal aUserSecurityConfig As OBRIVIA.Security.UserSecurityConfig, ByVal CallingDataManager As OBRIVIA.Data.DataManager)
                If Not Util.IsBlank(Me.MainNavigateId) Then
                    Dim nodesTable As New DataTable
                    Dim parameters As New BaseCollection
                    Dim NodesDataView As DataView
                    ' The parameter is keyed with the same column name that is later read into
                    ' NodeId, and the stored procedure fills nodesTable in place.
                    parameters.Add(StringTable.GetString137(), Me.MainNavigateId)
                    CallingDataManager.ExecuteStoredResult(StringTable.GetString252(), parameters, nodesTable)
                    NodesDataView = New DataView(nodesTable)
                    ' HideAutoSQLNodes is False, so auto-generate nodes in this tree are always
                    ' expanded into the rows their SQL returns.
                    loadNavigationNodes(Me.MainNavigationNodes, Me.MainNavigateId, aUserSecurityConfig, CallingDataManager, NodesDataView, False)
                End If
            End Sub
            ''' <summary>
            ''' Mirrors LoadMainNavigateNodes, but for NavigateId and the NavigationNodes list. It
            ''' also appends without clearing.
            ''' </summary>
            Friend Sub LoadNavigateNodes(ByVal aUserSecurityConfig As OBRIVIA.Security.UserSecurityConfig, ByVal CallingDataManager As OBRIVIA.Data.DataManager)
                If Not Util.IsBlank(Me.NavigateId) Then
                    Dim nodesTable As New DataTable
                    Dim parameters As New BaseCollection
                    Dim NodesDataView As DataView
                    parameters.Add(StringTable.GetString137(), Me.NavigateId)
                    CallingDataManager.ExecuteStoredResult(StringTable.GetString252(), parameters, nodesTable)
                    NodesDataView = New DataView(nodesTable)
                    loadNavigationNodes(Me.NavigationNodes, Me.NavigateId, aUserSecurityConfig, CallingDataManager, NodesDataView, False)
                End If
            End Sub
            Private Function CreateErrorNode(ByVal ex As Exception, ByVal nodeID As String, ReadLevel As Integer) As NavigationNode
                Dim nv As New NavigationNode
                nv.Level = ReadLevel
                nv.Title = StringTable.GetString253()
                nv.Type = eNodeType.TextNode
                nv.IconClass = StringTable.GetString254()
                nv.NodeId = nodeID
                nv.IconPath = StringTable.GetString52()
                ' Uses the inner exception's message when there is one, otherwise the exception's
                ' own message, and appends a separator and the node id. Only one level of nesting
                ' is unwrapped.
                nv.Descrip = If(ex.InnerException, ex).Message + StringTable.GetString255() + nodeID
                Return nv
            End Function
            ''' <summary>
            ''' Top-level overload used by the two Load methods. For each row under parentNodeId it
            ''' builds a node, runs the security check, and either adds the node and recurses into
            ''' its children or expands an auto-generate node. Any exception, including one raised
            ''' in a nested call, is rethrown as a LocalizedException that carries parentNodeId.
            ''' </summary>
            Private Sub loadNavigationNodes(ByVal aNavigationNodes As NavigationNodes,
                                            ByVal parentNodeId As String,
                                             ByVal aUserSecurityConfig As OBRIVIA.Security.UserSecurityConfig,
                                              ByVal CallingDataManager As OBRIVIA.Data.DataManager,
                                              ByVal NodesDataView As DataView,
                                              ByVal HideAutoSQLNodes As Boolean,
                                              Optional ReadLevel As Integer = 0)
                Dim node As OBRIVIA.User.Interface.UserNavigateNodes.NavigationNode
                Try
                    ' A blank parentNodeId leaves RowFilter untouched, so every row currently
                    ' visible in the view is walked. parentNodeId is formatted as a string literal
                    ' through SQLUtilities.FormatField before it goes into the filter expression.
                    If Not Util.IsBlank(parentNodeId) Then NodesDataView.RowFilter = StringTable.GetString256() & OBRIVIA.Utilities.SQL.SQLUtilities.FormatField(GetType(String), parentNodeId, 0, True, False, StringTable.GetString52())
                    For Each nodeRow As DataRowView In NodesDataView
                        node = New NavigationNode
                        node.Level = ReadLevel
                        With node
                            .NodeId = nodeRow(StringTable.GetString137()).ToString
                            .ParentNodeId = nodeRow(StringTable.GetString257()).ToString
                            .Title = New Translator().Translate(nodeRow(StringTable.GetString258()).ToString, OBRIVIA.Localization.eTranslation_Areas.UserInterface)
                            .IconClass = nodeRow(StringTable.GetString259()).ToString
                            .IconPath = nodeRow(StringTable.GetString260()).ToString
                            .Params = nodeRow(StringTable.GetString261()).ToString
                            ' The type text is parsed against the StringValue attributes of
                            ' eNodeType, with the third argument set to True.
                            .Type = CType(StringEnum.Parse(GetType(eNodeType), nodeRow(StringTable.GetString244()).ToString, True), eNodeType)
                            .TargetId = nodeRow(StringTable.GetString262()).ToString
                            .ProcessName = nodeRow(StringTable.GetString131()).ToString
                            .PageTypeId = nodeRow(StringTable.GetString263()).ToString
                            .PageName = nodeRow(StringTable.GetString157()).ToString
                            .ReportName = nodeRow(StringTable.GetString134()).ToString
                            .ReportWhere = nodeRow(StringTable.GetString264()).ToString
                            .HelpId = nodeRow(StringTable.GetString265()).ToString
                            .ObjectName = nodeRow(StringTable.GetString107()).ToString
                            .ObjectWhere = aUserSecurityConfig.ParseDefaultVars(nodeRow(StringTable.GetString266()).ToString)
                            .Defaults = aUserSecurityConfig.ParseDefaultVars(nodeRow(StringTable.GetString267()).ToString)
                            .SQLSentence = nodeRow(StringTable.GetString268()).ToString
                            .SQLConStringId = nodeRow(StringTable.GetString269()).ToString
                            .TableName = nodeRow(StringTable.GetString141()).ToString
                            .WebComponent = nodeRow(StringTable.GetString270()).ToString
                            .BadgeClass = nodeRow(StringTable.GetString271()).ToString
                            .BadgeSQL = nodeRow(StringTable.GetString272()).ToString
                            .BadgeConStringId = nodeRow(StringTable.GetString273()).ToString
                            ' CInt on the raw cell, so a DBNull or non-numeric badge refresh value
                            ' throws and aborts the whole load through the Catch below.
                            .BadgeRefresh = CInt(nodeRow(StringTable.GetString274()))
                            .cssClass = nodeRow(StringTable.GetString275()).ToString
                            .SQLSentence = nodeRow(StringTable.GetString268()).ToString
                            .Url = nodeRow(StringTable.GetString276()).ToString
                            ' The Enabled column is optional here. When it is absent the node
                            ' keeps its default of True.
                            If NodesDataView.Table.Columns.Contains(StringTable.GetString277()) Then .Enabled = CBool(nodeRow(StringTable.GetString277()).ToString)
                            ' For a process link that has a name and a non-blank parameter count,
                            ' that count decides ProcessHasParams (greater than zero), and
                            ' TargetId is taken from a different column than the general one read
                            ' above.
                            If .Type = eNodeType.ProcessLink AndAlso Not Util.IsBlank(.ProcessName) AndAlso Not Util.IsBlank(nodeRow(StringTable.GetString278())) Then
                                .ProcessHasParams = CInt(nodeRow(StringTable.GetString278())) > 0
                                .TargetId = nodeRow(StringTable.GetString279()).ToString
                            End If
                            ' Report links follow the same pattern with their own count and target
                            ' columns. Either of these blocks can change TargetId only for its own
                            ' node type.
                            If .Type = eNodeType.ReportLink AndAlso Not Util.IsBlank(.ReportName) AndAlso Not Util.IsBlank(nodeRow(StringTable.GetString280())) Then
                                .ReportHasParams = CInt(nodeRow(StringTable.GetString280())) > 0
                                .TargetId = nodeRow(StringTable.GetString281()).ToString
                            End If
                        End With
                        Dim isAutoMergeObjects As Boolean = False
                        ' The auto-merge flag is read only for process links. CheckNodeSecurity
                        ' uses it to hide such links from non-administrators.
                        If node.Type = eNodeType.ProcessLink Then isAutoMergeObjects = CBool(nodeRow(StringTable.GetString282()))
                        ' A node that fails security, or that sits at ReadLevel 10 or deeper, is
                        ' dropped together with its whole subtree.
                        If Me.CheckNodeSecurity(node, aUserSecurityConfig, isAutoMergeObjects) AndAlso ReadLevel < mc_MaxLevel Then
                            ' An auto-generate node is never added itself. Its SQL placeholders
                            ' are filled from its own row, and the rows that SQL returns are
                            ' appended to the same collection at this level, taking the node's
                            ' place.
                            If node.Type = eNodeType.AutoGenerateObjects AndAlso Not HideAutoSQLNodes Then
                                node.SQLSentence = ParseSQL(node.SQLSentence, nodeRow, aUserSecurityConfig)
                                loadNavigationNodes(aNavigationNodes, node, aUserSecurityConfig, CallingDataManager, NodesDataView, ReadLevel + 1)
                            Else
                                aNavigationNodes.Add(node)
                                ' Children are loaded by the configuration overload, filtered on
                                ' this node's id. Passing nodeRow makes this row the placeholder
                                ' source for any auto-generate children, and ConfigurationNodes
                                ' False keeps the parent's own row out of its child list.
                                loadNavigationNodes(node.ChildNodes, node.NodeId, aUserSecurityConfig, CallingDataManager, nodeRow, NodesDataView, False, HideAutoSQLNodes, ReadLevel + 1)
                            End If
                        End If
                    Next nodeRow
                Catch ex As Exception
                    Throw New LocalizedException(ex, StringTable.GetString283(), {parentNodeId})
                End Try
            End Sub

            Private Sub loadNavigationNodes(ByVal aNavigationNodes As NavigationNodes,
                                            ByVal ParentNodeId As String,
                                             ByVal aUserSecurityConfig As OBRIVIA.Security.UserSecurityConfig,
                                              ByVal CallingDataManager As OBRIVIA.Data.DataManager,
                                              ByVal TypeOfSentenceRow As DataRowView,
                                              ByVal NodesDataView As DataView,
                                              ByVal ConfigurationNodes As Boolean,
                                              ByVal HideAutoSQLNodes As Boolean,
                                            Optional ReadLevel As Integer = 0)
                Dim node As OBRIVIA.User.Interface.UserNavigateNodes.NavigationNode
                Try
                    ' The filter joins two conditions, both compared with ParentNodeId, so the
                    ' parent's own row can come back alongside its children. The check on NodeId
                    ' below is how the two kinds of row are told apart.
                    NodesDataView.RowFilter = StringTable.GetString284() & OBRIVIA.Utilities.SQL.SQLUtilities.FormatField(GetType(String), ParentNodeId, 0, True, False, StringTable.GetString52()) & StringTable.GetString285() & OBRIVIA.Utilities.SQL.SQLUtilities.FormatField(GetType(String), ParentNodeId, 0, True, False, StringTable.GetString52())
                    Dim nodeTranslator As New Translator
                    For Each nodeRow As DataRowView In NodesDataView
                        node = New NavigationNode
                        node.Level = ReadLevel
                        With node
                            .NodeId = nodeRow(StringTable.GetString137()).ToString
                            ' Order is required here. A blank or non-numeric value makes CInt
                            ' throw, which is then wrapped by the Catch.
                            .Order = CInt(nodeRow(StringTable.GetString286()).ToString)
                            .ParentNodeId = nodeRow(StringTable.GetString257()).ToString
                            .Title = nodeTranslator.Translate(nodeRow(StringTable.GetString258()).ToString, OBRIVIA.Localization.eTranslation_Areas.UserInterface)
                            .IconClass = nodeRow(StringTable.GetString259()).ToString
                            .IconPath = nodeRow(StringTable.GetString260()).ToString
                            .Params = nodeRow(StringTable.GetString261()).ToString
                            .Type = CType(StringEnum.Parse(GetType(eNodeType), nodeRow(StringTable.GetString244()).ToString, True), eNodeType)
                            .TargetId = nodeRow(StringTable.GetString262()).ToString
                            .ProcessName = nodeRow(StringTable.GetString131()).ToString
                            .PageTypeId = nodeRow(StringTable.GetString263()).ToString
                            .PageName = nodeRow(StringTable.GetString157()).ToString
                            .ReportName = nodeRow(StringTable.GetString134()).ToString
                            .ReportWhere = nodeRow(StringTable.GetString264()).ToString
                            .HelpId = nodeRow(StringTable.GetString265()).ToString
                            .ObjectName = nodeRow(StringTable.GetString107()).ToString
                            .ObjectWhere = aUserSecurityConfig.ParseDefaultVars(nodeRow(StringTable.GetString266()).ToString)
                            .Defaults = aUserSecurityConfig.ParseDefaultVars(nodeRow(StringTable.GetString267()).ToString)
                            .SQLSentence = nodeRow(StringTable.GetString268()).ToString
                            .SQLConStringId = nodeRow(StringTable.GetString269()).ToString
                            .TableName = nodeRow(StringTable.GetString141()).ToString
                            .WebComponent = nodeRow(StringTable.GetString270()).ToString
                            .BadgeClass = nodeRow(StringTable.GetString271()).ToString
                            .BadgeSQL = nodeRow(StringTable.GetString272()).ToString
                            .BadgeConStringId = nodeRow(StringTable.GetString273()).ToString
                            .BadgeRefresh = CInt(nodeRow(StringTable.GetString274()))
                            .cssClass = nodeRow(StringTable.GetString275()).ToString
                            .SQLSentence = nodeRow(StringTable.GetString268()).ToString
                            .Url = nodeRow(StringTable.GetString276()).ToString
                            .Descrip = nodeRow(StringTable.GetString287()).ToString
                            ' The three columns in this group are optional, so the same overload
                            ' works with result sets that lack them.
                            If nodeRow.Row.Table.Columns.Contains(StringTable.GetString288()) Then .SQLEnabledDescrip = nodeRow(StringTable.GetString288()).ToString
                            If nodeRow.Row.Table.Columns.Contains(StringTable.GetString289()) Then .SQLEnabled = nodeRow(StringTable.GetString289()).ToString
                            If nodeRow.Row.Table.Columns.Contains(StringTable.GetString180()) Then .ConnStringId = nodeRow(StringTable.GetString180()).ToString
                            If nodeRow.Row.Table.Columns.Contains(StringTable.GetString277()) Then .Enabled = CBool(nodeRow(StringTable.GetString277()).ToString)
                            If .Type = eNodeType.ProcessLink AndAlso Not Util.IsBlank(.ProcessName) AndAlso Not Util.IsBlank(nodeRow(StringTable.GetString278())) Then  'Is a process
                                .ProcessHasParams = CInt(nodeRow(StringTable.GetString278())) > 0
                                .TargetId = nodeRow(StringTable.GetString279()).ToString
                            End If
                            If .Type = eNodeType.ReportLink AndAlso Not Util.IsBlank(.ReportName) AndAlso Not Util.IsBlank(nodeRow(StringTable.GetString280())) Then
                                .ReportHasParams = CInt(nodeRow(StringTable.GetString280())) > 0
                                .TargetId = nodeRow(StringTable.GetString281()).ToString
                            End If
                        End With
                        Dim isAutoMergeObjects As Boolean = False
                        If node.Type = eNodeType.ProcessLink Then isAutoMergeObjects = CBool(nodeRow(StringTable.GetString282()))
                        ' The security result is kept and used further down, because the SQL
                        ' enablement check has to run in between.
                        Dim IsAllowed As Boolean = Me.CheckNodeSecurity(node, aUserSecurityConfig, isAutoMergeObjects)
                        ' Runs the node's enablement query whenever both SQLEnabled and
                        ' ConnStringId are set, even for a node that has just been refused. The
                        ' result overwrites any value read from the Enabled column.
                        If Not Util.IsBlank(node.SQLEnabled) AndAlso Not Util.IsBlank(node.ConnStringId) Then node.Enabled = _checkNodeSqlEnable(node, aUserSecurityConfig)
                        If IsAllowed Then
                            ' A row whose id matches ParentNodeId, compared without regard to
                            ' case, is the parent itself. It is added only when the caller asked
                            ' for it through ConfigurationNodes. Recursive calls always pass
                            ' False, so only the top call of GetNodes can include it.
                            If node.NodeId.ToLower = ParentNodeId.ToLower Then
                                If ConfigurationNodes Then aNavigationNodes.Add(node)
                            Else
                                ' When HideAutoSQLNodes is True, an auto-generate node is treated
                                ' like any other node: it is added as is and its children are
                                ' loaded.
                                If node.Type = eNodeType.AutoGenerateObjects AndAlso Not HideAutoSQLNodes Then
                                    ' An auto-generate node with blank SQL is skipped entirely,
                                    ' with no node and no children.
                                    If Not Util.IsBlank(node.SQLSentence) Then
                                        ' Placeholders are filled from TypeOfSentenceRow, the row
                                        ' passed down by the caller, or from this node's own row,
                                        ' as the top-level overload does, when there is none.
                                        node.SQLSentence = ParseSQL(node.SQLSentence, If(TypeOfSentenceRow, nodeRow), aUserSecurityConfig)
                                        loadNavigationNodes(aNavigationNodes, node, aUserSecurityConfig, CallingDataManager, NodesDataView, ReadLevel + 1)
                                    End If
                                Else
                                    aNavigationNodes.Add(node)
                                    ' HideAutoSQLNodes is passed down unchanged, so one GetNodes
                                    ' call hides or expands auto-generate nodes at every depth.
                                    loadNavigationNodes(node.ChildNodes, node.NodeId, aUserSecurityConfig, CallingDataManager, nodeRow, NodesDataView, False, HideAutoSQLNodes, ReadLevel + 1)
                                End If
                            End If
                        End If
                    Next nodeRow
                Catch ex As Exception
                    Throw New LocalizedException(ex, StringTable.GetString290(), {ParentNodeId})
                End Try
            End Sub
            Private Sub loadNavigationNodes(ByVal aNavigationNodes As NavigationNodes,
                                            ByVal aNavigateNode As NavigationNode,
                                             ByVal aUserSecurityConfig As OBRIVIA.Security.UserSecurityConfig,
                                              ByVal CallingDataManager As OBRIVIA.Data.DataManager,
                                              ByVal NodesDataView As DataView,
                                              Optional ReadLevel As Integer = 0, Optional ByVal TypeOfSentencerow As DataView = Nothing)
                Dim node As NavigationNode
                Dim subNodesDataView As New DataView
                ' Starts as Nothing so the Finally block can tell whether the connection was ever
                ' opened.
                Dim uiDataManager As OBRIVIA.Data.DataManager = Nothing
                Try
                    uiDataManager = New OBRIVIA.Data.DataManager(aNavigateNode.SQLConStringId, False, Nothing)
                    Dim isTreeResult As Boolean = False
                    If TypeOfSentencerow Is Nothing Then
                        ' The query runs only on the first call for an auto node. Recursive calls
                        ' for tree-shaped results reuse the same DataView instead of querying
                        ' again.
                        subNodesDataView = New DataView(uiDataManager.DataTable(aNavigateNode.SQLSentence))
                        ' A result is treated as a tree only when it has both the id column and
                        ' the parent column. Without them each row becomes a flat node with a
                        ' synthetic id.
                        If Not subNodesDataView Is Nothing AndAlso subNodesDataView.Table.Columns.Contains(StringTable.GetString137()) AndAlso subNodesDataView.Table.Columns.Contains(StringTable.GetString257()) Then
                            isTreeResult = True
                            ' The first level of a tree result keeps the rows whose parent equals
                            ' the auto node's own ParentNodeId. The value is inserted into the
                            ' format template as given, without FormatField.
                            subNodesDataView.RowFilter = String.Format(StringTable.GetString291(), aNavigateNode.ParentNodeId)
                        End If
                    Else
                        isTreeResult = True
                        subNodesDataView = TypeOfSentencerow
                        ' The filter is cleared first and then set to the rows whose parent is the
                        ' node just created one level up.
                        subNodesDataView.RowFilter = StringTable.GetString52()
                        subNodesDataView.RowFilter = String.Format(StringTable.GetString291(), aNavigateNode.NodeId)
                    End If
                    Dim nodeTranslator As New Translator
                    For Each nodeRow As DataRowView In subNodesDataView
                        node = New NavigationNode
                        node.Level = ReadLevel
                        With node
                            If isTreeResult Then
                                ' Tree results keep their own ids, so a nested call can match
                                ' children to this node through the parent column.
                                .NodeId = nodeRow(StringTable.GetString137()).ToString
                                .ParentNodeId = nodeRow(StringTable.GetString257()).ToString
                            Else
                                ' With the counter at 7, for example, this node gets the prefix
                                ' followed by "7". The increment below then makes the next row's
                                ' id end in "8".
                                .NodeId = StringTable.GetString292() & _lastNodeNumber.ToString
                                ' Flat nodes report the auto node's parent as their own,
                                ' consistent with replacing the auto node at its position.
                                .ParentNodeId = aNavigateNode.ParentNodeId
                            End If
                            .Order = 0
                            ' Every column except the title and type is optional here. A missing
                            ' column leaves that field at its default.
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString286()) Then .Order = CInt(nodeRow(StringTable.GetString286()).ToString)
                            .Title = nodeTranslator.Translate(nodeRow(StringTable.GetString258()).ToString, OBRIVIA.Localization.eTranslation_Areas.UserInterface)
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString259()) Then .IconClass = nodeRow(StringTable.GetString259()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString260()) Then .IconPath = nodeRow(StringTable.GetString260()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString261()) Then .Params = nodeRow(StringTable.GetString261()).ToString
                            ' The type column is required. A result without it throws, and the
                            ' Catch turns the whole branch into an error node.
                            .Type = CType(StringEnum.Parse(GetType(eNodeType), nodeRow(StringTable.GetString244()).ToString, True), eNodeType)
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString262()) Then .TargetId = nodeRow(StringTable.GetString262()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString131()) Then .ProcessName = nodeRow(StringTable.GetString131()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString263()) Then .PageTypeId = nodeRow(StringTable.GetString263()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString157()) Then .PageName = nodeRow(StringTable.GetString157()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString134()) Then .ReportName = nodeRow(StringTable.GetString134()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString264()) Then .ReportWhere = nodeRow(StringTable.GetString264()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString265()) Then .HelpId = nodeRow(StringTable.GetString265()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString107()) Then .ObjectName = nodeRow(StringTable.GetString107()).ToString
                            ' Unlike the configuration loaders, ObjectWhere and Defaults are taken
                            ' exactly as the query returns them, without ParseDefaultVars.
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString266()) Then .ObjectWhere = nodeRow(StringTable.GetString266()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString267()) Then .Defaults = nodeRow(StringTable.GetString267()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString268()) Then .SQLSentence = nodeRow(StringTable.GetString268()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString269()) Then .SQLConStringId = nodeRow(StringTable.GetString269()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString141()) Then .TableName = nodeRow(StringTable.GetString141()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString270()) Then .WebComponent = nodeRow(StringTable.GetString270()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString271()) Then .BadgeClass = nodeRow(StringTable.GetString271()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString272()) Then .BadgeSQL = nodeRow(StringTable.GetString272()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString273()) Then .BadgeConStringId = nodeRow(StringTable.GetString273()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString274()) Then .BadgeRefresh = CInt(nodeRow(StringTable.GetString274()))
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString275()) Then .cssClass = nodeRow(StringTable.GetString275()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString268()) Then .SQLSentence = nodeRow(StringTable.GetString268()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString276()) Then .Url = nodeRow(StringTable.GetString276()).ToString
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString277()) Then .Enabled = CBool(nodeRow(StringTable.GetString277()).ToString)
                            If subNodesDataView.Table.Columns.Contains(StringTable.GetString287()) Then .Descrip = nodeRow(StringTable.GetString287()).ToString
                            If .Type = eNodeType.ProcessLink AndAlso Not Util.IsBlank(.ProcessName) Then  'Is a process
                                If subNodesDataView.Table.Columns.Contains(StringTable.GetString278()) Then .ProcessHasParams = CInt(nodeRow(StringTable.GetString278())) > 0
                                ' For process links this overload reads TargetId from yet another
                                ' column, and only when that column exists.
                                If subNodesDataView.Table.Columns.Contains(StringTable.GetString293()) Then .TargetId = nodeRow(StringTable.GetString293()).ToString
                            End If
                            ' The report-parameter count is used only when the column exists and
                            ' is non-blank. A missing column leaves ReportHasParams False.
                            If .Type = eNodeType.ReportLink AndAlso Not Util.IsBlank(.ReportName) AndAlso subNodesDataView.Table.Columns.Contains(StringTable.GetString280()) AndAlso Not Util.IsBlank(nodeRow(StringTable.GetString280())) Then
                                .ReportHasParams = CInt(nodeRow(StringTable.GetString280())) > 0
                                If subNodesDataView.Table.Columns.Contains(StringTable.GetString281()) Then .TargetId = nodeRow(StringTable.GetString281()).ToString
                            End If
                        End With
                        ' Incremented for every row, including rows later refused by security, so
                        ' synthetic ids never repeat even when some nodes are dropped.
                        _lastNodeNumber += 1
                        Dim isAutoMergeObjects As Boolean = False
                        If node.Type = eNodeType.ProcessLink AndAlso subNodesDataView.Table.Columns.Contains(StringTable.GetString282()) Then isAutoMergeObjects = CBool(nodeRow(StringTable.GetString282()))
                        ' Unlike the configuration overloads, the node is added before the depth
                        ' check. At level 10 it still appears, but its children are not loaded.
                        If Me.CheckNodeSecurity(node, aUserSecurityConfig, isAutoMergeObjects) Then
                            aNavigationNodes.Add(node)
                            If ReadLevel < mc_MaxLevel Then
                                If isTreeResult Then
                                    ' Tree results recurse into this same overload with the shared
                                    ' view, so each level filters the already-fetched rows by the
                                    ' new node's id.
                                    loadNavigationNodes(node.ChildNodes, node, aUserSecurityConfig, CallingDataManager, NodesDataView, ReadLevel + 1, subNodesDataView)
                                Else
                                    ' For a flat result, the auto node's configured children are
                                    ' loaded under every generated node. nodeRow becomes the
                                    ' placeholder source for their SQL, and the auto node's own
                                    ' row is excluded because ConfigurationNodes is False.
                                    loadNavigationNodes(node.ChildNodes, aNavigateNode.NodeId, aUserSecurityConfig, CallingDataManager, nodeRow, NodesDataView, False, False, ReadLevel + 1)
                                End If
                            End If
                        End If
                    Next nodeRow
                Catch ex As Exception
                    ' The error node goes into the current collection after any nodes already
                    ' added from the same result, so a partial branch stays visible together with
                    ' the error.
                    aNavigationNodes.Add(CreateErrorNode(ex, aNavigateNode.NodeId, ReadLevel))
                Finally
                    ' The connection is closed on both success and failure.
                    If uiDataManager IsNot Nothing Then uiDataManager.Close()
                    ' Only a view this call created is disposed. A view passed in by the caller is
                    ' still being enumerated one level up.
                    If TypeOfSentencerow Is Nothing Then subNodesDataView.Dispose()
                End Try
            End Sub
            ''' <summary>
            ''' Fills placeholders in an auto node's SQL from the columns of a row and then applies
            ''' the user's default variables. With open marker O and close marker C, each O +
            ''' columnName + C becomes that column's value as text. If the opening marker does not
            ''' appear at all, the sentence is returned unchanged and ParseDefaultVars is skipped.
            ''' </summary>
            Private Function ParseSQL(ByVal aSQLSentence As String, ByVal TypeOfSentenceRow As DataRowView, ByVal aUserSecurityConfig As OBRIVIA.Security.UserSecurityConfig) As String
                Try
                    If aSQLSentence.Contains(StringTable.GetString60()) Then
                        ' Every column of the row's table is tried. Placeholders that name no
                        ' column are left for ParseDefaultVars to handle.
                        For Each aDataColumn As DataColumn In TypeOfSentenceRow.DataView.Table.Columns
                            ' Values are pasted in as raw text, so a DBNull cell becomes an empty
                            ' string in the SQL.
                            aSQLSentence = Util.ReplaceStr(aSQLSentence, StringTable.GetString60() & aDataColumn.ColumnName & StringTable.GetString61(), TypeOfSentenceRow(aDataColumn.ColumnName).ToString)
                        Next
                        aSQLSentence = aUserSecurityConfig.ParseDefaultVars(aSQLSentence)
                    End If
                    Return aSQLSentence
                Catch ex As Exception
                    ' A failure is reported together with the sentence as far as it had been
                    ' substituted.
                    Throw New LocalizedException(ex, StringTable.GetString294(), {aSQLSentence})
                End Try
            End Function
            ''' <summary>
            ''' Returns whether the user may see the node. An entry in the node security map can
            ''' hide any node first. After that, only types with their own security list are
            ''' checked, and a missing entry in that list means the node is allowed.
            ''' </summary>
            Private Function CheckNodeSecurity(ByVal aNavigationNode As UserNavigateNodes.NavigationNode, ByVal aUserSecurityConfig As OBRIVIA.Security.UserSecurityConfig, ByVal isAutoMergeObjects As Boolean) As Boolean
                ' Read before the Try so the error message can name the user.
                Dim CurrentUser As String = aUserSecurityConfig.UserId
                Try
                    Dim IsVisible As Boolean = True
                    ' Nodes without an entry in the node security map start out visible.
                    If aUserSecurityConfig.GetNodeSecurity().Contains(aNavigationNode.NodeId) Then IsVisible = aUserSecurityConfig.GetNodeSecurity()(aNavigationNode.NodeId)._canAccess
                    If Not IsVisible Then Return False
                    Select Case aNavigationNode.Type
                        Case eNodeType.ObjectLink
                            If aUserSecurityConfig.ObjectSecurity.Contains(aNavigationNode.ObjectName) Then Return aUserSecurityConfig.ObjectSecurity(aNavigationNode.ObjectName)._Visible
                        Case eNodeType.PageLink
                            If aUserSecurityConfig.GetPageSecurity().Contains(aNavigationNode.PageName) Then Return aUserSecurityConfig.GetPageSecurity()(aNavigationNode.PageName)._canView
                        Case eNodeType.ProcessLink
                            ' Auto-merge process links are shown only to administrators, whatever
                            ' the process security says.
                            If isAutoMergeObjects AndAlso Not aUserSecurityConfig.IsAdministrator Then Return False
                            ' Process security is keyed on both the object name and the process
                            ' name.
                            If aUserSecurityConfig.GetProcessSecurity().Contains(aNavigationNode.ObjectName, aNavigationNode.ProcessName) Then Return aUserSecurityConfig.GetProcessSecurity().GetProcess(aNavigationNode.ObjectName, aNavigationNode.ProcessName)._isAllowed
                        Case eNodeType.ReportLink
                            If aUserSecurityConfig.GetReportSecurity().Contains(aNavigationNode.ReportName) Then Return aUserSecurityConfig.GetReportSecurity().GetReport(aNavigationNode.ReportName)._canPrint
                        Case eNodeType.MasterTable
                            If aUserSecurityConfig.MasterTablesSecurity.Contains(aNavigationNode.TableName) Then Return aUserSecurityConfig.MasterTablesSecurity(aNavigationNode.TableName)._canView
                        ' Help links and every other type have no check of their own, so they fall
                        ' through to True.
                        Case eNodeType.HelpLink
                        Case Else
                    End Select
                    Return True
                Catch ex As Exception
                    Throw New LocalizedException(ex, StringTable.GetString295(), {aNavigationNode.NodeId, CurrentUser, aNavigationNode.Type.ToString})
                End Try
            End Function
            ''' <summary>
            ''' Loads the children of parentNodeId on a fresh configuration connection and returns
            ''' them as a new collection; neither tree on this object is touched. IncludeParentNode
            ''' adds the parent's own row at the top level, and HideAutoSQLNodes keeps auto-generate
            ''' nodes instead of running their SQL.
            ''' </summary>
            Public Function GetNodes(ByVal parentNodeId As String, ByVal securityConfig As OBRIVIA.Security.UserSecurityConfig, ByVal IncludeParentNode As Boolean, ByVal HideAutoSQLNodes As Boolean) As NavigationNodes
                Dim configDataManager As New DataManager(StringTable.GetString1(), False, Nothing)
                Dim nodesDataView As New DataView
                Dim aNavigateNodes As New NavigationNodes
                Dim nodesTable As New DataTable
                Dim parameters As New BaseCollection
                Try
                    parameters.Add(StringTable.GetString137(), parentNodeId)
                    configDataManager.ExecuteStoredResult(StringTable.GetString252(), parameters, nodesTable)
                    nodesDataView = New DataView(nodesTable)
                    ' Passing Nothing as the row makes top-level auto nodes fill their
                    ' placeholders from their own row.
                    loadNavigationNodes(aNavigateNodes, parentNodeId, securityConfig, configDataManager, Nothing, nodesDataView, IncludeParentNode, HideAutoSQLNodes, 0)
                    Return aNavigateNodes
                Catch ex As Exception
                    Throw New LocalizedException(ex, StringTable.GetString296(), {parentNodeId})
                Finally
                    ' The view, the table and the connection are released even when loading
                    ' throws.
                    nodesDataView.Dispose()
                    nodesTable.Dispose()
                    configDataManager.Close()
                End Try
            End Function

            ''' <summary>
            ''' Deletes the node through a stored procedure and then reloads both trees. It returns
            ''' refreshNodes' result, which is True on success, because every failure throws.
            ''' </summary>
            Public Function deleteNode(aUserSecurityConfig As OBRIVIA.Security.UserSecurityConfig, ByVal nodeId As String) As Boolean
                Dim configDataManager As New DataManager(StringTable.GetString1(), False, Nothing)
                Dim parameters As New BaseCollection
                Try
                    parameters.Add(StringTable.GetString137(), nodeId)
                    If configDataManager.ExecuteStored(StringTable.GetString297(), parameters) Then
                        Return refreshNodes(aUserSecurityConfig)
                    Else
                        ' A stored procedure that reports failure is turned into an exception
                        ' carrying DataManager's LastException message. The Catch below wraps it,
                        ' so that message reaches the LocalizedException.
                        Throw New InvalidOperationException(configDataManager.LastException.Message)
                    End If
                Catch ex As Exception
                    Throw New LocalizedException(ex, StringTable.GetString298(), {nodeId, ex.Message})
                Finally
                    configDataManager.Close()
                End Try
            End Function

            ''' <summary>
            ''' Clears each tree just before reloading it, main tree first, over one shared
            ''' connection. If the second load throws, the main tree has already been rebuilt and
            ''' NavigationNodes is left partly filled.
            ''' </summary>
            Public Function refreshNodes(aUserSecurityConfig As OBRIVIA.Security.UserSecurityConfig) As Boolean
                Dim configDataManager As New DataManager(StringTable.GetString1(), False, Nothing)

                Try
                    Me.MainNavigationNodes.Clear()
                    LoadMainNavigateNodes(aUserSecurityConfig, configDataManager)

                    Me.NavigationNodes.Clear()
                    LoadNavigateNodes(aUserSecurityConfig, configDataManager)
                    Return True
                Catch ex As Exception
                    Throw New LocalizedException(ex, StringTable.GetString299(), {ex.Message})
                Finally
                    configDataManager.Close()
                End Try
            End Function

            ''' <summary>
            ''' Moves nodeId under parentNodeId at the given order through a stored procedure, then
            ''' reloads both trees as deleteNode does.
            ''' </summary>
            Public Function relocateNode(aUserSecurityConfig As OBRIVIA.Security.UserSecurityConfig, ByVal nodeId As String, ByVal parentNodeId As String, ByVal order As Integer) As Boolean
                Dim configDataManager As New DataManager(StringTable.GetString1(), False, Nothing)
                Dim parameters As New BaseCollection
                Try
                    parameters.Add(StringTable.GetString137(), nodeId)
                    parameters.Add(StringTable.GetString300(), parentNodeId)
                    parameters.Add(StringTable.GetString301(), order)
                    If configDataManager.ExecuteStored(StringTable.GetString302(), parameters) Then
                        Return refreshNodes(aUserSecurityConfig)
                    Else
                        Throw New InvalidOperationException(configDataManager.LastException.Message)
                    End If
                Catch ex As Exception
                    Throw New LocalizedException(ex, StringTable.GetString303(), {nodeId, ex.Message})
                Finally
                    configDataManager.Close()
                End Try
            End Function

            ''' <summary>
            ''' Returns a flat list of level-0 nodes for the areas under parentAreaId, with no
            ''' security check and no recursion. A Nothing parentAreaId fails in ToLower and
            ''' surfaces as the LocalizedException.
            ''' </summary>
            Public Function GetAreaNodes(ByVal parentAreaId As String) As NavigationNodes
                Dim configDataManager As New DataManager(StringTable.GetString1(), False, Nothing)
                Dim aNodes As New NavigationNodes
                Dim nodesTable As New DataTable
                Dim aNode As NavigationNode, nodeRow As DataRow
                Dim parameters As New BaseCollection
                Try
                    ' One fixed id, compared in lower case, is sent to the stored procedure as
                    ' DBNull instead of as text.
                    If parentAreaId.ToLower = StringTable.GetString304() Then
                        parameters.Add(StringTable.GetString305(), DBNull.Value)
                    Else
                        parameters.Add(StringTable.GetString305(), parentAreaId)
                    End If
                    configDataManager.ExecuteStoredResult(StringTable.GetString306(), parameters, nodesTable)
                    Dim nodeTranslator As New Translator
                    For Each nodeRow In nodesTable.Rows
                        aNode = New NavigationNode
                        aNode.Level = 0
                        With aNode
                            .NodeId = nodeRow(StringTable.GetString307()).ToString
                            .Order = 0
                            .ParentNodeId = nodeRow(StringTable.GetString308()).ToString
                            .Title = nodeTranslator.Translate(nodeRow(StringTable.GetString287()).ToString, OBRIVIA.Localization.eTranslation_Areas.UserInterface)
                            .IconClass = nodeRow(StringTable.GetString259()).ToString
                            .IconPath = nodeRow(StringTable.GetString260()).ToString
                            .Params = nodeRow(StringTable.GetString309()).ToString
                            ' The type comes from a fixed string rather than from the row, so
                            ' every area node gets the same type.
                            .Type = CType(StringEnum.Parse(GetType(eNodeType), StringTable.GetString310(), True), eNodeType)
                            .TargetId = StringTable.GetString311()
                            ' WebComponent is set only when the column is non-blank; otherwise it
                            ' stays Nothing.
                            If Not Util.IsBlank(nodeRow(StringTable.GetString312())) Then .WebComponent = nodeRow(StringTable.GetString312()).ToString
                        End With
                        aNodes.Add(aNode)
                    Next nodeRow
                    Return aNodes
                Catch ex As Exception
                    Throw New LocalizedException(ex, StringTable.GetString313(), {parentAreaId})
                Finally
                    nodesTable.Dispose()
                    configDataManager.Close()
                End Try
            End Function
            ''' <summary>
            ''' Decides a node's Enabled flag by running its SQLEnabled query on ConnStringId. Only
            ''' a non-blank result equal to one fixed value disables the node; Nothing, blank or any
            ''' other value enables it.
            ''' </summary>
            Public Shared Function _checkNodeSqlEnable(ByVal Node As OBRIVIA.User.Interface.UserNavigateNodes.NavigationNode,
                                      ByVal aUserSecurityConfig As OBRIVIA.Security.UserSecurityConfig) As Boolean
                Dim nodeDataManager As DataManager = Nothing
                Try

                    nodeDataManager = New DataManager(Node.ConnStringId, False, Nothing)
                    ' When the text contains the placeholder marker, the node's SQLEnabled is
                    ' overwritten with the parsed query. The node therefore keeps the resolved
                    ' text after the call.
                    If Node.SQLEnabled.Contains(StringTable.GetString60()) Then Node.SQLEnabled = aUserSecurityConfig.ParseDefaultVars(Node.SQLEnabled)

                    ' Takes the single value returned by the query.
                    Dim Resultvalue As Object = nodeDataManager.GetValue(Node.SQLEnabled)

                    If Not Util.IsBlank(Resultvalue) AndAlso Resultvalue.ToString = StringTable.GetString314() Then
                        Return False
                    Else
                        Return True
                    End If
                Catch ex As Exception
                    ' Any failure, including an unreachable connection, is wrapped with the node
                    ' id, and the wrapping exception also aborts the caller's load.
                    Throw New LocalizedException(ex, StringTable.GetString315(), {Node.NodeId})
                Finally
                    If nodeDataManager IsNot Nothing Then nodeDataManager.Close()
                End Try
            End Function
        End Class

        ''' <summary>
        ''' One menu entry. The loaders copy its fields from a configuration row or from a generated
        ''' row, and ChildNodes holds its subtree.
        ''' </summary>
        <Serializable()>
        Public Class NavigationNode
            Public NodeId As String
            Public Order As Integer
            Public ParentNodeId As String
            ''' <summary>
            ''' Each node gets its own empty child collection, ready to be filled by the loaders.
            ''' </summary>
            Public ChildNodes As NavigationNodes = New NavigationNodes
            Public Title As String
            Public IconMenuClass As String
            Public TextMenuClass As String
            Public IconClass As String
            Public IconPath As String
            Public Descrip As String
            Public Refresh As Boolean
            Public Type As eNodeType
            Public Params As String
            Public Url As String
            Public TargetId As String
            Public ProcessName As String
            Public ProcessHasParams As Boolean = False
            Public PageTypeId As String
            Public PageName As String
            Public ReportName As String
            Public ReportHasParams As Boolean = False
            Public ReportWhere As String
            Public HelpId As String
            Public ObjectName As String
            Public ObjectWhere As String
            Public Defaults As String
            Public ObjectDefaults As BaseCollection
            Public SQLSentence As String
            Public SQLConStringId As String
            Public TableName As String
            Public WebComponent As String
            Public BadgeClass As String
            Public BadgeSQL As String
            Public BadgeConStringId As String
            Public BadgeRefresh As Integer
            Public cssClass As String
            Public ShowInMenu As Boolean
            Public ShowInAnalysis As Boolean
            ''' <summary>
            ''' Depth at which the node was loaded, 0 at the top. It is set by every loader.
            ''' </summary>
            Friend Level As Integer = 0
#Region "New Attributes"
            Public ActionType As String
            Public BagOnly As Boolean
            Public BagObject As String
#End Region
            ''' <summary>
            ''' Starts as True and stays so unless an Enabled column or the SQL enablement check
            ''' sets it.
            ''' </summary>
            Public Enabled As Boolean = True
            Public SQLEnabledDescrip As String
            Public SQLEnabled As String
            Public ConnStringId As String
            Public ReportMode As OBRIVIA.Reporting.eReportModes

            ''' <summary>
            ''' The StringValue text of Type, the same text the loaders parse the type column from.
            ''' </summary>
            Public ReadOnly Property StrType() As String
                Get
                    Return StringEnum.GetStringValue(Me.Type)
                End Get
            End Property

            ''' <summary>
            ''' Fills this node from the first row that the notice stored procedure returns for
            ''' NoticeId. The notice id becomes the NodeId. Defaults, the badge fields, Descrip and
            ''' Order are not set here.
            ''' </summary>
            Public Sub BuildNodeFromNotice(ByVal NoticeId As String, aUserSecurityConfig As OBRIVIA.Security.UserSecurityConfig)
                Dim configDataManager As New DataManager(StringTable.GetString1(), False, Nothing)
                Dim nodesTable As New DataTable
                Dim parameters As New BaseCollection
                Try
                    parameters.Add(StringTable.GetString316(), NoticeId)
                    configDataManager.ExecuteStoredResult(StringTable.GetString317(), parameters, nodesTable)
                    ' An empty result throws inside the Try, so the Catch wraps it a second time,
                    ' with this exception as the inner one.
                    If nodesTable.Rows.Count = 0 Then Throw New LocalizedException(StringTable.GetString318(), {NoticeId})
                    Dim nodeRow As DataRow = nodesTable.Rows(0)
                    Dim nodeTranslator As New Translator
                    Me.NodeId = NoticeId
                    ' ParentNodeId and IconPath are given a fixed StringTable value rather than
                    ' values from the row.
                    Me.ParentNodeId = StringTable.GetString52()
                    Me.Title = nodeTranslator.Translate(nodeRow(StringTable.GetString258()).ToString, OBRIVIA.Localization.eTranslation_Areas.UserInterface)
                    Me.IconClass = nodeRow(StringTable.GetString259()).ToString
                    Me.IconPath = StringTable.GetString52()
                    Me.Params = nodeRow(StringTable.GetString261()).ToString
                    Me.Type = CType(StringEnum.Parse(GetType(eNodeType), nodeRow(StringTable.GetString244()).ToString, True), eNodeType)
                    Me.TargetId = nodeRow(StringTable.GetString262()).ToString
                    Me.ProcessName = nodeRow(StringTable.GetString131()).ToString
                    Me.PageTypeId = nodeRow(StringTable.GetString263()).ToString
                    Me.PageName = nodeRow(StringTable.GetString157()).ToString
                    Me.ReportName = nodeRow(StringTable.GetString134()).ToString
                    Me.ReportWhere = nodeRow(StringTable.GetString264()).ToString
                    Me.HelpId = nodeRow(StringTable.GetString265()).ToString
                    Me.ObjectName = nodeRow(StringTable.GetString107()).ToString
                    Me.ObjectWhere = aUserSecurityConfig.ParseDefaultVars(nodeRow(StringTable.GetString266()).ToString)
                    Me.SQLSentence = nodeRow(StringTable.GetString268()).ToString
                    Me.SQLConStringId = nodeRow(StringTable.GetString269()).ToString
                    Me.TableName = nodeRow(StringTable.GetString141()).ToString
                    Me.WebComponent = nodeRow(StringTable.GetString270()).ToString
                    Me.cssClass = nodeRow(StringTable.GetString275()).ToString
                    Me.Url = nodeRow(StringTable.GetString276()).ToString
                    If Me.Type = eNodeType.ProcessLink AndAlso Not Util.IsBlank(Me.ProcessName) AndAlso Not Util.IsBlank(nodeRow(StringTable.GetString278())) Then
                        Me.ProcessHasParams = CInt(nodeRow(StringTable.GetString278())) > 0
                        Me.TargetId = nodeRow(StringTable.GetString279()).ToString
                    End If
                    If Me.Type = eNodeType.ReportLink AndAlso Not Util.IsBlank(Me.ReportName) AndAlso Not Util.IsBlank(nodeRow(StringTable.GetString280())) Then
                        Me.ReportHasParams = CInt(nodeRow(StringTable.GetString280())) > 0
                        Me.TargetId = nodeRow(StringTable.GetString281()).ToString
                    End If

                Catch ex As Exception
                    Throw New LocalizedException(ex, StringTable.GetString319(), {NoticeId})
                Finally
                    nodesTable.Dispose()
                    configDataManager.Close()
                End Try
            End Sub
        End Class

        ''' <summary>
        ''' Collection of nodes keyed by NodeId. Adding a second node with a NodeId already present
        ''' is how duplicate ids show up as errors during a load.
        ''' </summary>
        <Serializable()>
        Public Class NavigationNodes
            Inherits ClassCollection(Of NavigationNode)

            Public Overloads Function Add(ByVal NavigationNode As UserNavigateNodes.NavigationNode) As Boolean
                Try
                    ' The key is the node's NodeId. A node whose NodeId is Nothing fails here on
                    ' ToString.
                    MyBase.Add(NavigationNode.NodeId.ToString, NavigationNode)
                    Return True
                Catch ex As Exception
                    ' Any failure, a rejected key or a missing id alike, becomes a
                    ' LocalizedException naming the id. The original exception is not passed on as
                    ' inner.
                    Throw New LocalizedException(StringTable.GetString320(), {NavigationNode.NodeId})
                End Try
            End Function

            ''' <summary>
            ''' Removes by the node's NodeId and reports any failure as False instead of throwing.
            ''' </summary>
            Public Overloads Function Remove(ByVal NavigationNode As UserNavigateNodes.NavigationNode) As Boolean
                Try
                    MyBase.Remove(NavigationNode.NodeId.ToString)
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Looks the id up among the collection's keys and returns False instead of throwing
            ''' when the lookup fails.
            ''' </summary>
            Public Function Contains(ByVal NodeId As String) As Boolean
                Try
                    Return Me.Keys.Contains(NodeId)
                Catch ex As Exception
                    Return False
                End Try
            End Function
        End Class

        ''' <summary>
        ''' The StringValue texts are what the type column is parsed from. Members have implicit
        ''' values 0 to 16, and nodes are Serializable. Inserting or reordering members changes what
        ''' the Type of an already serialized node reads back as.
        ''' </summary>
        Public Enum eNodeType
            <StringValue("action")> ActionNode
            <StringValue("group")> GroupNode
            <StringValue("text")> TextNode
            <StringValue("object")> ObjectLink
            <StringValue("process")> ProcessLink
            <StringValue("report")> ReportLink
            <StringValue("page")> PageLink
            <StringValue("external_page")> ExternalPage
            <StringValue("auto")> AutoGenerateObjects
            <StringValue("master_table")> MasterTable
            <StringValue("wc")> WebComponent
            <StringValue("help")> HelpLink
            <StringValue("separator")> Separator
            <StringValue("object_process")> Process
            <StringValue("static_process")> StaticProcess
            <StringValue("dynamic_process")> DynamicProcess
            <StringValue("parent")> Parent
        End Enum
        ''' <summary>
        ''' Script is an alias with the same value as js, so the two cannot be told apart once
        ''' assigned.
        ''' </summary>
        Public Enum ePluginType
            js
            css
            Script = js
        End Enum
        ''' <summary>
        ''' One plugin entry: its path, whether it is bundled, its type and its id.
        ''' </summary>
        <Serializable()>
        Public Class plugin
            Public Path As String
            Public Bundle As Boolean
            Public type As ePluginType
            Public Id As String
        End Class
    End Class
End Namespace
