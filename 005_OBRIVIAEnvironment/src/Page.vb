' Loads module definitions and their toolbars from stored procedures into keyed collections.
' Modules.Load makes one stored call and maps each row of its first result table to a
' ModuleDefinition. For each definition it looks up a pager in a ModulePagers set loaded once, and
' builds Toolbar and GridBar through ModuleToolbar. It then attaches page filters from a second
' result table to modules already added. ModuleToolbar.Load reads the buttons of one toolbar,
' translates their text and keeps only buttons that pass _checkToolbarButtonSqlDisable; the
' collections key items by name or id and report Add and Remove failures as a Boolean.
Imports OBRIVIA.Utilities.General
Imports App.Text

<Serializable()>
Public Class Modules
    Inherits OBRIVIA.Utilities.General.ClassCollection(Of ModuleDefinition)
    ''' <summary>
    ''' Loading runs inside the constructor, so a Modules instance is already filled, or has thrown
    ''' a LocalizedException, once it is built.
    ''' </summary>
    Public Sub New(ByVal ConfConnstr As String, ByVal ConfDBType As OBRIVIA.Data.eDBType, ByVal securityConfig As OBRIVIA.Security.UserSecurityConfig, Optional ModuleName As String = "")
        Call Load(ConfConnstr, ConfDBType, ModuleName, securityConfig)
    End Sub
    Private Sub Load(ByVal ConfConnstr As String, ByVal ConfDBType As OBRIVIA.Data.eDBType, ByVal ModuleName As String, ByVal securityConfig As OBRIVIA.Security.UserSecurityConfig)
        Dim lQry As New OBRIVIA.Utilities.General.BaseCollection
        Dim lDs As New DataSet
        Dim oManager As New OBRIVIA.Data.DataManager(ConfConnstr, ConfDBType)
        Dim oModuleDefinition As ModuleDefinition
        Try
            ' A blank module name is sent as DBNull rather than as an empty string, so the stored
            ' procedure receives a null parameter.
            If Util.IsBlank(ModuleName) Then
                lQry.Add(TextResources.CachedText66(), DBNull.Value)
            Else
                lQry.Add(TextResources.CachedText66(), ModuleName)
            End If
            ' Pagers are loaded once per Load and then looked up by name for each row, instead of
            ' being queried per module.
            Dim oPagers As New ModulePagers(ConfConnstr, ConfDBType)
            ' If the stored call reports failure, the collection stays empty and no error is
            ' raised. The resource key used as the parameter name also names the module-name
            ' column read below.
            If oManager.ExecuteStoredResult(TextResources.CachedText67(), lQry, lDs, TextResources.CachedText68()) Then
                For Each lRow As DataRow In lDs.Tables(TextResources.CachedText69()).Rows
                    oModuleDefinition = New ModuleDefinition
                    With oModuleDefinition
                        .ModuleName = lRow(TextResources.CachedText66()).ToString
                        .TypeId = lRow("TypeId").ToString
                        .ClassId = lRow(TextResources.CachedText71()).ToString
                        .ObjectName = lRow(TextResources.CachedText72()).ToString
                        .ObjectFilter = lRow(TextResources.CachedText73()).ToString
                        .Descrip = lRow(TextResources.CachedText61()).ToString
                        .Title = lRow("Title").ToString
                        ' These columns are assigned as raw values, not through ToString, so they
                        ' must hold values convertible to the property types; conversion errors
                        ' reach the Catch below.
                        .CollapsibleButton = lRow("CollapsibleButton")
                        .FullScreenButton = lRow("FullScreenButton")
                        .RefreshButton = lRow("RefreshButton")
                        .SearchButton = lRow("SearchButton")
                        .ContainerTemplate = lRow("ContainerTemplate").ToString
                        .ContainerClass = lRow("ContainerClass").ToString
                        .SQLSentence = lRow("SQLSentence").ToString
                        .Header = lRow("Header").ToString
                        .HTMLText = lRow("HTMLText").ToString
                        .Footer = lRow("Footer").ToString
                        .Empty = lRow("Empty").ToString
                        .CssText = lRow("CssText").ToString
                        .ScriptText = lRow("ScriptText").ToString
                        .ChartTypeId = lRow("ChartTypeId").ToString
                        .ChartSettingName = lRow("ChartSettingName").ToString
                        .Series = lRow("Series").ToString
                        .Labels = lRow("Labels").ToString
                        .ChartValues = lRow("ChartValues").ToString
                        .Searcher = lRow("Searcher")
                        .Params = lRow("Params").ToString
                        .JsonOptions = lRow("JsonOptions").ToString
                        .Path = lRow("Path").ToString
                        ' Columns tested with Columns.Contains are optional, and a property keeps
                        ' its default when its column is absent. Columns read without the test
                        ' must be present in the result, since indexing a missing column throws.
                        If lRow.Table.Columns.Contains("ManualInit") Then
                            .ManualInit = lRow("ManualInit")
                        End If
                        If lRow.Table.Columns.Contains("SchedulerName") Then
                            .SchedulerName = lRow("SchedulerName").ToString
                        End If
                        If lRow.Table.Columns.Contains("ChartBackground") Then
                            .ChartBackground = lRow("ChartBackground").ToString
                        End If
                        If lRow.Table.Columns.Contains("ChartBorder") Then
                            .ChartBorder = lRow("ChartBorder").ToString
                        End If
                        .TransformFilePath = lRow("TransformFilePath").ToString
                        .IconClass = lRow("IconClass").ToString
                        ' A blank PageSize becomes 0, otherwise the stored value is kept, e.g. 25
                        ' stays 25. IIf evaluates both branches, and both are plain reads of the
                        ' same field.
                        .PageSize = IIf(Util.IsBlank(lRow("PageSize")), 0, lRow("PageSize"))
                        ' The pager is looked up only when a pager name is set, and that name is
                        ' passed straight to the oPagers indexer.
                        If Not Util.IsBlank(lRow(TextResources.CachedText59()).ToString) Then .Pager = oPagers(lRow(TextResources.CachedText59()).ToString)
                        ' Each non-blank Toolbar or GridBar name triggers a separate ModuleToolbar
                        ' load with its own connection. A row naming both therefore costs two more
                        ' stored calls, plus one query per button that has a ConnStringId.
                        If Not Util.IsBlank(lRow("Toolbar").ToString) Then .Toolbar = New ModuleToolbar(lRow("Toolbar").ToString, ConfConnstr, ConfDBType, securityConfig)
                        If Not Util.IsBlank(lRow("GridBar").ToString) Then .GridBar = New ModuleToolbar(lRow("GridBar").ToString, ConfConnstr, ConfDBType, securityConfig)
                        .TemplateId = lRow("TemplateId").ToString
                        .HeaderClass = lRow("HeaderClass").ToString
                        .ModuleClass = lRow("ModuleClass").ToString
                        .ConnStringID = lRow("ConnStringID").ToString
                        If lRow.Table.Columns.Contains("KanbanSettingsName") Then .KanbanSettingsName = lRow("KanbanSettingsName").ToString
                        If lRow.Table.Columns.Contains("TimelineSettingName") Then .TimelineSettingName = lRow("TimelineSettingName").ToString
                        If lRow.Table.Columns.Contains("Cache") Then .Cache = lRow("Cache")
                        If lRow.Table.Columns.Contains("PresetName") Then .PresetName = lRow("PresetName").ToString()
                        If lRow.Table.Columns.Contains("RemovePreset") Then .RemovePreset = lRow("RemovePreset")
                        If lRow.Table.Columns.Contains("MixedChartTypes") Then .MixedChartTypes = lRow("MixedChartTypes").ToString()
                        If lRow.Table.Columns.Contains("MixedChartLabels") Then .MixedChartLabels = lRow("MixedChartLabels").ToString()
                        If lRow.Table.Columns.Contains("ChartLineBorderDash") Then .ChartLineBorderDash = lRow("ChartLineBorderDash")
                        If lRow.Table.Columns.Contains("ChartLineFill") Then .ChartLineFill = lRow("ChartLineFill")

                        If lRow.Table.Columns.Contains("HTMLInit") Then .HTMLInit = lRow("HTMLInit").ToString()
                        ' ModuleViewers is only overwritten when the column exists and holds a
                        ' non-blank value; otherwise it keeps its default.
                        If lRow.Table.Columns.Contains("ModuleViewers") AndAlso Not Util.IsBlank(lRow("ModuleViewers")) Then .ModuleViewers = lRow("ModuleViewers")
                    End With
                    ' Me.Add keys by ModuleName and returns False instead of throwing, so a row
                    ' the base collection rejects is left out without any error.
                    Me.Add(oModuleDefinition)
                Next
                ' This table must be read after the first loop, because each filter row is matched
                ' by module name to a definition already in the collection. Rows with blank
                ' Objects are skipped.
                For Each lRow As DataRow In lDs.Tables(TextResources.CachedText119()).Rows
                    If Not Util.IsBlank(lRow("Objects").ToString) Then
                        ' PageFilters is keyed by ClassId, with the Objects text as the value.
                        Me.Item(lRow(TextResources.CachedText66()).ToString).PageFilters.Add(lRow("ClassId").ToString, lRow("Objects").ToString)
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any failure, including a missing column or a failed conversion, is rethrown as a
            ' LocalizedException wrapping the original exception.
            Throw New Exceptions.LocalizedException(ex, TextResources.CachedText122(), Exceptions.LocalizedException.SeverityTypes.Error, Nothing)
        Finally
            ' Cleanup runs on success and on failure alike. Only this method's own DataManager is
            ' closed here; the nested ModuleToolbar loads close their own.
            lDs.Dispose()
            oManager.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Keys the definition by ModuleName. Any exception from the base Add becomes False, so callers
    ''' must check the result to know whether the item was stored.
    ''' </summary>
    Public Function Add(ByVal aModule As ModuleDefinition) As Boolean
        Try
            MyBase.Add(aModule.ModuleName, aModule)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Removes by ModuleName; any exception from the base Remove becomes False.
    ''' </summary>
    Public Function Remove(ByVal aModule As ModuleDefinition) As Boolean
        Try
            MyBase.Remove(aModule.ModuleName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function Contains(ByVal ModuleName As String) As Boolean
        Try
            Return MyBase.Keys.Contains(ModuleName)
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class

''' <summary>
''' Keyed collection of the buttons kept for one toolbar, keyed by ButtonId.
''' </summary>
<Serializable()>
Public Class ModuleToolbar
    Inherits OBRIVIA.Utilities.General.ClassCollection(Of ToolBarButton)
    Public Sub New(ByVal ToolbarName As String, ByVal ConfConnstr As String, ByVal ConfDBType As OBRIVIA.Data.eDBType, ByVal securityConfig As OBRIVIA.Security.UserSecurityConfig)
        Call Load(ToolbarName, ConfConnstr, ConfDBType, securityConfig)
    End Sub
    ''' <summary>
    ''' Leaves the collection empty and reads nothing from the database.
    ''' </summary>
    Public Sub New()
    End Sub
    Private Sub Load(ByVal ToolbarName As String, ByVal ConfConnstr As String, ByVal ConfDBType As OBRIVIA.Data.eDBType, ByVal securityConfig As OBRIVIA.Security.UserSecurityConfig)
        ' A blank toolbar name skips loading entirely, so no connection is opened and the toolbar
        ' stays empty.
        If Not Util.IsBlank(ToolbarName) Then
            Dim oManager As New OBRIVIA.Data.DataManager(ConfConnstr, ConfDBType)
            Dim lDt As New DataTable
            Try
                Dim lQry As New OBRIVIA.Utilities.General.BaseCollection
                lQry.Add("Toolbar", ToolbarName)
                ' The Boolean result of this stored call is not checked; a table left unfilled
                ' simply yields no buttons.
                oManager.ExecuteStoredResult(TextResources.CachedText123(), lQry, lDt)
                Dim oToolBarButton As ToolBarButton
                ' One Translator serves every row. Text and ToolTip are translated in the Toolbars
                ' area, while the other columns are copied as stored.
                Dim oTranslator As New OBRIVIA.Localization.Translator
                For Each lRow As DataRow In lDt.Rows
                    oToolBarButton = New ToolBarButton
                    With oToolBarButton
                        .ButtonId = lRow("ButtonId").ToString
                        .ParentButtonId = lRow("ParentButtonId").ToString
                        .Order = lRow("Order")
                        .Text = oTranslator.Translate(lRow("Text").ToString, OBRIVIA.Localization.eTranslation_Areas.Toolbars)
                        .ToolTip = oTranslator.Translate(lRow("ToolTip").ToString, OBRIVIA.Localization.eTranslation_Areas.Toolbars)
                        .TypeId = lRow("TypeId").ToString
                        .HideText = lRow("HideText")
                        .CssClass = lRow("Class").ToString
                        .SQlSentence = lRow("SQLSentence").ToString
                        .ProcessName = lRow("ProcessName").ToString
                        .TargetId = lRow(TextResources.CachedText12()).ToString
                        .ReportName = lRow("ReportName").ToString
                        .HelpId = lRow("HelpId").ToString
                        .Disabled = lRow("Disabled")
                        .PositionId = lRow("PositionId").ToString
                        .IconClass = lRow("IconClass").ToString
                        .ImagePath = lRow("ImagePath").ToString
                        .ReportHasParams = lRow("ReportHasParams")
                        ' These three columns are optional; when absent, SQLEnabledDescrip,
                        ' SQLEnabled and ConnStringId keep their defaults.
                        If lRow.Table.Columns.Contains("SQLEnabledDescrip") Then .SQLEnabledDescrip = lRow("SQLEnabledDescrip").ToString()
                        If lRow.Table.Columns.Contains(TextResources.CachedText136()) Then .SQLEnabled = lRow(TextResources.CachedText136()).ToString()
                        If lRow.Table.Columns.Contains("ConnStringId") Then .ConnStringId = lRow("ConnStringId").ToString()
                    End With
                    ' The Disabled value read from the row is replaced by the SQL check result, so
                    ' only that check decides whether the button is kept. For example, a row with
                    ' Disabled = True and a blank ConnStringId ends with False and is added.
                    oToolBarButton.Disabled = _checkToolbarButtonSqlDisable(oToolBarButton, securityConfig)
                    If Not oToolBarButton.Disabled Then
                        Me.Add(oToolBarButton)
                    End If
                Next
            Catch ex As Exception
                ' Load errors are wrapped together with the toolbar name.
                Throw New Exceptions.LocalizedException(ex, TextResources.CachedText138(), ToolbarName)
            Finally
                lDt.Dispose()
                oManager.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Runs the button's SQLEnabled query on the connection named by ConnStringId, and returns True
    ''' (disable) only when that query gives 0. Being Shared, it can check a button without any
    ''' toolbar instance.
    ''' </summary>
    Public Shared Function _checkToolbarButtonSqlDisable(ByVal toolBarButton As ToolBarButton, ByVal aUserSecurityConfig As OBRIVIA.Security.UserSecurityConfig) As Boolean
        Dim oManager As OBRIVIA.Data.DataManager = Nothing
        Try
            ' No connection id means no check, and the button is treated as enabled.
            If Util.IsBlank(toolBarButton.ConnStringId) Then
                Return False
            End If
            oManager = New OBRIVIA.Data.DataManager(toolBarButton.ConnStringId)
            ' Query text containing "I{" is expanded through the user's ParseDefaultVars before it
            ' runs. The expanded text replaces SQLEnabled on the button itself.
            If toolBarButton.SQLEnabled.Contains("I{") Then
                toolBarButton.SQLEnabled = aUserSecurityConfig.ParseDefaultVars(toolBarButton.SQLEnabled)
            End If
            Dim oRes = oManager.GetValue(toolBarButton.SQLEnabled)
            ' Only a non-blank result whose text is exactly "0" disables the button. For example,
            ' 0 gives True, while 1, 2 or a blank result give False.
            If Not Util.IsBlank(oRes) AndAlso oRes.ToString = "0" Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' Any failure in the check is wrapped together with the ButtonId.
            Throw New Exceptions.LocalizedException(ex, TextResources.CachedText141(), toolBarButton.ButtonId)
        Finally
            ' oManager is still Nothing after the early return for a blank ConnStringId, so Close
            ' is called only on a manager that was created.
            If oManager IsNot Nothing Then oManager.Close()
        End Try
    End Function
    ''' <summary>
    ''' Keys the button by ButtonId; any exception from the base Add becomes False.
    ''' </summary>
    Public Function Add(ByVal aToolBarButton As ToolBarButton) As Boolean
        Try
            MyBase.Add(aToolBarButton.ButtonId, aToolBarButton)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Removes by ButtonId; any exception from the base Remove becomes False.
    ''' </summary>
    Public Function Remove(ByVal aToolBarButton As ToolBarButton) As Boolean
        Try
            MyBase.Remove(aToolBarButton.ButtonId)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function Contains(ByVal ButtonId As String) As Boolean
        Try
            Return MyBase.Keys.Contains(ButtonId)
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class

''' <summary>
''' Serializable data for one toolbar button. ModuleToolbar.Load fills every field from a row except
''' ObjectName, ObjectWhere, BagOnly and BagObject, which it leaves at their defaults.
''' </summary>
<Serializable()>
Public Class ToolBarButton
    Public ButtonId As String
    Public ParentButtonId As String
    Public Order As Integer
    Public Text As String
    Public ToolTip As String
    Public TypeId As String
    Public HideText As Boolean
    Public CssClass As String 'columna Class
    Public SQlSentence As String
    Public ProcessName As String
    Public TargetId As String
    Public ReportName As String
    Public HelpId As String
    ''' <summary>
    ''' Overwritten by _checkToolbarButtonSqlDisable during loading, so buttons kept by
    ''' ModuleToolbar.Load carry False here.
    ''' </summary>
    Public Disabled As Boolean
    Public PositionId As String
    Public IconClass As String
    Public ImagePath As String
    Public ObjectName As String  'object type: "ModuleReportDefinition","FormDefinition"
    Public ObjectWhere As String 'PK filter for the object
    Public ReportHasParams As Boolean 'indica si el report lleva parametros a configurar por el usuario
    Public BagOnly As Boolean
    Public BagObject As String
    Public SQLEnabledDescrip As String
    ''' <summary>
    ''' Query whose scalar result decides disabling; it may be rewritten in place by
    ''' ParseDefaultVars when it contains "I{".
    ''' </summary>
    Public SQLEnabled As String
    ''' <summary>
    ''' Names the connection for the SQLEnabled check; when it is blank, the check is skipped.
    ''' </summary>
    Public ConnStringId As String
End Class

''' <summary>
''' Pairs a toolbar id with its loaded ModuleToolbar; the id is the key used by
''' TemplateToolbarCollection.
''' </summary>
Public Class TemplateToolbar
    Public ToolbarId As String
    Public Toolbar As ModuleToolbar
End Class

<Serializable()>
Public Class TemplateToolbarCollection
    Inherits OBRIVIA.Utilities.General.ClassCollection(Of TemplateToolbar)
    Public Function Add(ByVal aTemplateToolbar As TemplateToolbar) As Boolean
        Try
            ' An id already present is skipped and still reported as True, so the first toolbar
            ' stored under an id is kept and later ones are ignored.
            If Not Me.Contains(aTemplateToolbar.ToolbarId) Then MyBase.Add(aTemplateToolbar.ToolbarId, aTemplateToolbar)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Removes by ToolbarId; any exception from the base Remove becomes False.
    ''' </summary>
    Public Function Remove(ByVal aTemplateToolbar As TemplateToolbar) As Boolean
        Try
            MyBase.Remove(aTemplateToolbar.ToolbarId)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function Contains(ByVal ToolbarId As String) As Boolean
        Try
            Return MyBase.Keys.Contains(ToolbarId)
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
