' Loads page definitions through one stored-procedure call and builds a keyed collection of Page
' objects, each holding the PageModule entries the user may view and those modules' ModuleEvent
' entries. The constructors differ only in the filters they pass to LoadPages. LoadPages reads
' three result tables in a fixed order: pages first, then modules attached to pages already
' loaded, then events attached to modules already attached. UserSecurity.CanViewModule gates both
' modules and events, so a hidden module takes its events with it. LoadPageTabModules is a
' separate shared path that loads one tab's modules into a standalone PageModules collection,
' without events.
Imports System.Collections.Generic
Imports System.Web
Imports OBRIVIA
Imports OBRIVIA.Data
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Security
Imports OBRIVIA.Localization
Imports App.Text


''' <summary>
''' Pages are keyed by PageName through the Add overload below, and LoadPages, Me(name) and Contains
''' all rely on that key.
''' </summary>
<Serializable> _
Public Class Pages
    Inherits ClassCollection(Of Page)

    ''' <summary>
    ''' Loads pages of the given type that belong to ObjectName, and sends no page-name filter.
    ''' </summary>
    Public Sub New(ByVal ConfConnStr As String, ByVal ConfDBType As eDBType, ByVal UserSecurity As UserSecurityConfig, ByVal PageType As ePageType, ByVal ObjectName As String)
        LoadPages(ConfConnStr, ConfDBType, PageType, UserSecurity, ObjectName, Nothing)
    End Sub

    ''' <summary>
    ''' Loads one named page, with the page type fixed to View and no object filter.
    ''' </summary>
    Public Sub New(ByVal ConfConnStr As String, ByVal ConfDBType As eDBType, ByVal UserSecurity As UserSecurityConfig, ByVal PageName As String)
        LoadPages(ConfConnStr, ConfDBType, ePageType.View, UserSecurity, Nothing, PageName)
    End Sub

    ''' <summary>
    ''' Loads what the procedure returns for the View type, with neither a name filter nor an object
    ''' filter.
    ''' </summary>
    Public Sub New(ByVal ConfConnStr As String, ByVal ConfDBType As eDBType, ByVal UserSecurity As UserSecurityConfig)
        LoadPages(ConfConnStr, ConfDBType, ePageType.View, UserSecurity, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Builds the filter parameters, runs the procedure once and fills this collection from its
    ''' result tables; the Finally block releases oDataSet and oDm whatever happens.
    ''' </summary>
    Private Sub LoadPages(ByVal ConfConnStr As String, ByVal ConfDBType As eDBType, ByVal PageType As ePageType, ByVal UserSecurity As UserSecurityConfig, ByVal ObjectName As String, ByVal PageName As String)
        Dim oParams As New BaseCollection
        Dim oDataSet As New DataSet
        Dim oDm As New DataManager(ConfConnStr, ConfDBType, 0)
        Dim oPage As Page
        Dim oModule As PageModule
        Dim oTranslator As Translator

        Try
            ' A blank filter is sent as DBNull rather than as an empty string, so the procedure
            ' receives SQL NULL for that parameter.
            If Util.IsBlank(PageName) Then
                oParams.Add(TextResources.CachedText121(), DBNull.Value)
            Else
                oParams.Add(TextResources.CachedText121(), PageName)
            End If
            If Util.IsBlank(ObjectName) Then
                oParams.Add(TextResources.CachedText72(), DBNull.Value)
            Else
                oParams.Add(TextResources.CachedText72(), ObjectName)
            End If
            ' PageType goes through the same blank test as the strings; when it is not treated as
            ' blank, the enum value itself is passed.
            If Util.IsBlank(PageType) Then
                oParams.Add(TextResources.CachedText142(), DBNull.Value)
            Else
                oParams.Add(TextResources.CachedText142(), PageType)
            End If

            ' ExecuteStoredResult fills oDataSet and reports success; when it returns False
            ' nothing is loaded, and the collection stays empty without an error.
            If oDm.ExecuteStoredResult(TextResources.CachedText143(), oParams, oDataSet, TextResources.CachedText144()) Then
                ' First pass, one Page per row. Every page must be in the collection before the
                ' module pass, because modules are attached only to pages that Contains finds.
                For Each oRow As DataRow In oDataSet.Tables(TextResources.CachedText145()).Rows
                    oPage = New Page()
                    With oPage
                        .PageName = oRow(TextResources.CachedText121()).ToString()
                        .Type = StringEnum.Parse(GetType(ePageType), oRow(TextResources.CachedText70()).ToString(), True)
                        .ObjectName = oRow(TextResources.CachedText72()).ToString()
                        .InterfaceName = oRow(TextResources.CachedText146()).ToString()
                        .LayoutName = oRow(TextResources.CachedText147()).ToString()
                        .Name = oRow(TextResources.CachedText148()).ToString()
                        .IconCssClass = oRow(TextResources.CachedText149()).ToString()
                        .IconName = oRow(TextResources.CachedText150()).ToString()
                        ' Descrip and OriginalDescrip are read from the same column, so both start
                        ' with the same text.
                        .Descrip = oRow(TextResources.CachedText61()).ToString()
                        .OriginalDescrip = oRow(TextResources.CachedText61()).ToString()
                        .UrlRewrite = oRow(TextResources.CachedText151()).ToString()
                        ' CBool throws on DBNull, so this flag must be non-null in every page row;
                        ' the Catch below turns such a failure into a LocalizedException.
                        .ScriptActive = CBool(oRow(TextResources.CachedText152()))
                        ' Script is read only when ScriptActive is True; otherwise it keeps the
                        ' value a new Page starts with.
                        If .ScriptActive Then
                            .Script = oRow(TextResources.CachedText153()).ToString()
                        End If
                        .Style = oRow(TextResources.CachedText154()).ToString()
                        .Generic = CBool(oRow(TextResources.CachedText155()))
                        ' CInt also throws on DBNull, so every page row must carry a refresh
                        ' interval.
                        .RefreshInterval = CInt(oRow(TextResources.CachedText156()))
                        .BodyCssClass = oRow(TextResources.CachedText157()).ToString()
                        .LayoutTemplate = oRow(TextResources.CachedText158()).ToString()
                    End With
                    ' The Boolean result is ignored. A page whose Add fails is skipped silently,
                    ' and none of its modules or events then pass the Contains check.
                    Add(oPage)
                Next

                ' Second pass, one PageModule per row. A single Translator serves every row of
                ' this pass.
                oTranslator = New Translator()
                For Each oRow As DataRow In oDataSet.Tables(TextResources.CachedText69()).Rows
                    oModule = New PageModule()
                    With oModule
                        .PageName = oRow(TextResources.CachedText121()).ToString()
                        .ModuleName = oRow(TextResources.CachedText66()).ToString()
                        .LayoutPositionId = oRow(TextResources.CachedText159()).ToString()
                        .RelationWhere = oRow(TextResources.CachedText120()).ToString()
                        .SQLEnabled = oRow(TextResources.CachedText160()).ToString()
                        ' Optional columns are read only when the result table has them, so result
                        ' sets with or without these columns both load; when a column is absent,
                        ' the property keeps its default.
                        If oRow.Table.Columns.Contains(TextResources.CachedText56()) Then
                            .ConnStringID = oRow(TextResources.CachedText56()).ToString()
                        End If
                        If oRow.Table.Columns.Contains(TextResources.CachedText96()) Then
                            .ManualInit = CBool(oRow(TextResources.CachedText96()))
                        End If
                        .ContainerTemplate = oRow(TextResources.CachedText78()).ToString()
                        .ContainerClass = oRow(TextResources.CachedText79()).ToString()
                        .WebComponent = oRow(TextResources.CachedText161()).ToString()
                        ' Title holds the text translated for the module area, not the raw column
                        ' value.
                        .Title = oTranslator.Translate(oRow(TextResources.CachedText11()).ToString(), eTranslation_Areas.Modules)
                        .CanCollapse = CBool(oRow(TextResources.CachedText74()))
                        .CanEnlarge = CBool(oRow(TextResources.CachedText162()))
                        .CanRefresh = CBool(oRow(TextResources.CachedText76()))
                        .IconName = oRow(TextResources.CachedText150()).ToString()
                        .IconClass = oRow(TextResources.CachedText163()).ToString()
                        .IconImage = oRow(TextResources.CachedText164()).ToString()
                        .Params = oRow(TextResources.CachedText93()).ToString()
                        .Order = CInt(oRow(TextResources.CachedText15()))
                        .HeaderClass = oRow(TextResources.CachedText106()).ToString()
                        .ModuleClass = oRow(TextResources.CachedText107()).ToString()
                        .TabName = oRow(TextResources.CachedText165()).ToString()
                        ' TabOrder is set only when the value is not blank, because CInt would
                        ' throw on DBNull; a blank value leaves the default in place.
                        If Not Util.IsBlank(oRow(TextResources.CachedText166())) Then
                            .TabOrder = CInt(oRow(TextResources.CachedText166()))
                        End If
                        .JSAfterLoad = oRow(TextResources.CachedText167()).ToString()
                        .ShowWhenNew = CBool(oRow(TextResources.CachedText168()))
                        .ModuleObjectName = oRow(TextResources.CachedText72()).ToString()
                        If oRow.Table.Columns.Contains(TextResources.CachedText111()) Then
                            .PresetName = oRow(TextResources.CachedText111()).ToString()
                        End If
                        If oRow.Table.Columns.Contains(TextResources.CachedText169()) Then
                            ' PresetText is translated for the preset area, while PresetName and
                            ' PresetIcon are copied as stored.
                            .PresetText = oTranslator.Translate(oRow(TextResources.CachedText169()).ToString(), eTranslation_Areas.Presets)
                        End If
                        If oRow.Table.Columns.Contains(TextResources.CachedText170()) Then
                            .PresetIcon = oRow(TextResources.CachedText170()).ToString()
                        End If
                        If oRow.Table.Columns.Contains(TextResources.CachedText112()) Then
                            .RemovePreset = CBool(oRow(TextResources.CachedText112()))
                        End If
                        If oRow.Table.Columns.Contains(TextResources.CachedText117()) Then
                            ' HTMLInit is the only field in this pass that goes through
                            ' TranslateMarker instead of Translate.
                            .HTMLInit = oTranslator.TranslateMarker(oRow(TextResources.CachedText117()).ToString())
                        End If
                        ' ModuleViewers and Active need both the column and a non-blank value, so
                        ' a null leaves the default instead of making CBool fail.
                        If oRow.Table.Columns.Contains(TextResources.CachedText118()) AndAlso Not Util.IsBlank(oRow(TextResources.CachedText118())) Then
                            .ModuleViewers = CBool(oRow(TextResources.CachedText118()))
                        End If
                        If oRow.Table.Columns.Contains(TextResources.CachedText171()) AndAlso Not Util.IsBlank(oRow(TextResources.CachedText171())) Then
                            .Active = CBool(oRow(TextResources.CachedText171()))
                        End If
                        ' Each module gets its own fresh list, so the event pass can append
                        ' property filters to it for edit pages.
                        .PropsEventDependant = New ArrayList()
                        ' A module is attached only when its page was loaded and the user may view
                        ' it; any other module is discarded. Within a page, modules are keyed by
                        ' ModuleName, which is how the event pass finds them.
                        If Contains(.PageName) AndAlso UserSecurity.CanViewModule(.ModuleName) Then
                            Me(.PageName).Modules.Add(.ModuleName, oModule)
                        End If
                    End With
                Next

                ' Third pass, one ModuleEvent per row, each attached to a module added in the
                ' second pass.
                For Each oRow As DataRow In oDataSet.Tables(TextResources.CachedText172()).Rows
                    Dim oEvent As New ModuleEvent()
                    With oEvent
                        .PageName = oRow(TextResources.CachedText121()).ToString()
                        .ModuleName = oRow(TextResources.CachedText66()).ToString()
                        .ModuleEventId = oRow(TextResources.CachedText173()).ToString()
                        .EventClass = oRow(TextResources.CachedText174()).ToString()
                        .EventType = oRow(TextResources.CachedText175()).ToString()
                        .EventAction = oRow(TextResources.CachedText176()).ToString()
                        .ProcessName = oRow(TextResources.CachedText130()).ToString()
                        .ObjectFilter = oRow(TextResources.CachedText73()).ToString()
                        .PropertyFilter = oRow(TextResources.CachedText177()).ToString()
                        .ProcessFilter = oRow(TextResources.CachedText178()).ToString()
                        .ModuleFilter = oRow(TextResources.CachedText179()).ToString()
                        .PageFilter = oRow(TextResources.CachedText180()).ToString()
                        .MethodFilter = oRow(TextResources.CachedText181()).ToString()
                        ' This repeats the module pass's check, so only events whose module passed
                        ' that same test reach the lookup; the lookup relies on the module pass
                        ' having added that module to the page.
                        If Contains(.PageName) AndAlso UserSecurity.CanViewModule(.ModuleName) Then
                            Dim oPageModule As PageModule = Me(.PageName).Modules(.ModuleName)
                            oPageModule.Events.Add(.ModuleEventId, oEvent)
                            ' Only when edit pages are loaded, an event whose class and type match
                            ' two fixed resource values also adds its PropertyFilter to the
                            ' module's PropsEventDependant list, once per matching event.
                            If PageType = ePageType.Edit AndAlso .EventClass = TextResources.CachedText182() AndAlso .EventType = TextResources.CachedText183() Then
                                oPageModule.PropsEventDependant.Add(.PropertyFilter)
                            End If
                        End If
                    End With
                Next
            End If
        Catch ex As Exception
            ' Any failure during the load, such as a missing table, a missing column or a failed
            ' cast in any row, is rethrown as a High-severity LocalizedException built from the
            ' original exception.
            Throw New LocalizedException(ex, TextResources.CachedText184(), LocalizedException.SeverityTypes.High, Nothing)
        Finally
            ' Runs on both success and failure, disposing the data set and closing the DataManager
            ' created at the top of the method.
            oDataSet.Dispose()
            oDm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns a new PageModules collection keyed by ModuleName, holding only the modules the user
    ''' may view. Unlike the module pass in LoadPages, it reads no events, creates no
    ''' PropsEventDependant list, copies HTMLInit without TranslateMarker and reads ConnStringID
    ''' only when that value is non-blank. A failed procedure call returns an empty collection.
    ''' </summary>
    Public Shared Function LoadPageTabModules(ByVal ConfConnStr As String, ByVal ConfDBType As eDBType, ByVal TabName As String, ByVal UserSecurity As UserSecurityConfig) As PageModules
        Dim oParams As New BaseCollection
        Dim oDataSet As New DataSet
        Dim oDm As New DataManager(ConfConnStr, ConfDBType, 0)
        Dim oModules As New PageModules

        Try
            oParams.Add(TextResources.CachedText165(), TabName)
            If oDm.ExecuteStoredResult(TextResources.CachedText185(), oParams, oDataSet, TextResources.CachedText69()) Then
                Dim oModule As PageModule
                Dim oTranslator As New Translator()
                For Each oRow As DataRow In oDataSet.Tables(TextResources.CachedText69()).Rows
                    oModule = New PageModule()
                    With oModule
                        .PageName = oRow(TextResources.CachedText121()).ToString()
                        .ModuleName = oRow(TextResources.CachedText66()).ToString()
                        .LayoutPositionId = oRow(TextResources.CachedText159()).ToString()
                        .RelationWhere = oRow(TextResources.CachedText120()).ToString()
                        .SQLEnabled = oRow(TextResources.CachedText160()).ToString()
                        .ContainerTemplate = oRow(TextResources.CachedText78()).ToString()
                        .ContainerClass = oRow(TextResources.CachedText79()).ToString()
                        .WebComponent = oRow(TextResources.CachedText161()).ToString()
                        .Title = oTranslator.Translate(oRow(TextResources.CachedText11()).ToString(), eTranslation_Areas.Modules)
                        .CanCollapse = CBool(oRow(TextResources.CachedText74()))
                        .CanEnlarge = CBool(oRow(TextResources.CachedText162()))
                        .CanRefresh = CBool(oRow(TextResources.CachedText76()))
                        .IconName = oRow(TextResources.CachedText150()).ToString()
                        .IconClass = oRow(TextResources.CachedText163()).ToString()
                        .IconImage = oRow(TextResources.CachedText164()).ToString()
                        .Params = oRow(TextResources.CachedText93()).ToString()
                        .Order = CInt(oRow(TextResources.CachedText15()))
                        .HeaderClass = oRow(TextResources.CachedText106()).ToString()
                        .ModuleClass = oRow(TextResources.CachedText107()).ToString()
                        .TabName = oRow(TextResources.CachedText165()).ToString()
                        If Not Util.IsBlank(oRow(TextResources.CachedText166())) Then
                            .TabOrder = CInt(oRow(TextResources.CachedText166()))
                        End If
                        .JSAfterLoad = oRow(TextResources.CachedText167()).ToString()
                        .ShowWhenNew = CBool(oRow(TextResources.CachedText168()))
                        .ModuleObjectName = oRow(TextResources.CachedText72()).ToString()
                        If oRow.Table.Columns.Contains(TextResources.CachedText111()) Then
                            .PresetName = oRow(TextResources.CachedText111()).ToString()
                        End If
                        If oRow.Table.Columns.Contains(TextResources.CachedText117()) Then
                            .HTMLInit = oRow(TextResources.CachedText117()).ToString()
                        End If
                        If oRow.Table.Columns.Contains(TextResources.CachedText118()) AndAlso Not Util.IsBlank(oRow(TextResources.CachedText118())) Then
                            .ModuleViewers = CBool(oRow(TextResources.CachedText118()))
                        End If
                        If oRow.Table.Columns.Contains(TextResources.CachedText171()) AndAlso Not Util.IsBlank(oRow(TextResources.CachedText171())) Then
                            .Active = CBool(oRow(TextResources.CachedText171()))
                        End If
                        If oRow.Table.Columns.Contains(TextResources.CachedText56()) AndAlso Not Util.IsBlank(oRow(TextResources.CachedText56())) Then
                            .ConnStringID = oRow(TextResources.CachedText56()).ToString()
                        End If
                        ' Modules the user cannot view are dropped. Each module keeps its
                        ' PageName, since no Page collection is built here.
                        If UserSecurity.CanViewModule(.ModuleName) Then
                            oModules.Add(.ModuleName, oModule)
                        End If
                    End With
                Next
            End If
            ' The return happens inside Try, so the Finally block still disposes the data set and
            ' closes the connection before the caller receives the collection.
            Return oModules
        Catch ex As Exception
            ' A failure surfaces as a High-severity LocalizedException with a message key
            ' different from the one LoadPages uses.
            Throw New LocalizedException(ex, TextResources.CachedText186(), LocalizedException.SeverityTypes.High, Nothing)
        Finally
            oDataSet.Dispose()
            oDm.Close()
        End Try
    End Function

    ''' <summary>
    ''' Adds the page under its PageName. Any exception from the base Add, or from reading PageName
    ''' on a null Page, is swallowed and returned as False, so only the result tells the caller
    ''' whether the page was stored.
    ''' </summary>
    Public Overloads Function Add(ByVal Page As Page) As Boolean
        Try
            MyBase.Add(Page.PageName, Page)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes by PageName; as with Add, any exception is reported as False instead of propagating.
    ''' </summary>
    Public Overloads Function Remove(ByVal Page As Page) As Boolean
        Try
            MyBase.Remove(Page.PageName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Key test that LoadPages uses before attaching modules and events; any exception while
    ''' checking yields False instead of an error.
    ''' </summary>
    Public Function Contains(ByVal PageName As String) As Boolean
        Try
            Return Me.Keys.Contains(PageName)
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
