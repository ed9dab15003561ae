Imports System.Web
Imports System.Web.UI
Imports OBRIVIA.Data
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Localization
Imports OBRIVIA.Exceptions

''' <summary>
''' Holds one process's settings as public fields. They are either set by hand after the
''' parameterless constructor or read from the settings database by the String constructor, which
''' also builds the parameter list and its dependency links.
''' </summary>
<Serializable>
Public Class ProcessConfig
    Public ProcessName As String
    Public ProcessDescrip As String
    Public TypeId As eProcessType
    Public ConfirmText As String
    Public LoadingMessage As String
    Public JSforParams As String
    Public File As String
    Public ClassName As String
    Public MethodName As String
    Public StoredName As String
    Public Code As String
    Public TimeOut As Integer
    Public ConnStringId As String
    Public ExternalUrl As String
    Public Defaults As String
    Public PageTypeId As String
    Public PageObjectName As String
    Public PageObjectWhere As String
    Public PageName As String
    Public HelpId As String
    Public ReportName As String
    Public ReportWhere As String
    ''' <summary>
    ''' Created together with the instance, so LoadFromDB can add parameters and link them without a
    ''' null check. Entries are later found by parameter name through Params.Item.
    ''' </summary>
    Public Params As New ProcessParamCollection
    Public TargetId As String
    Public ProcessFlowText As String
    Public Auditable As Integer
    Public Refresh As Boolean
    Public AdminOnly As Boolean
    ''' <summary>
    ''' Set only by LoadFromDB: it is True when at least one loaded parameter is not hidden, and
    ''' otherwise stays False.
    ''' </summary>
    Public HasParams As Boolean
    Public ConfirmOkText As Boolean
    Public CloseDialogOnOk As Boolean
    ''' <summary>
    ''' Derived from TypeId rather than read from a column of its own.
    ''' </summary>
    Public IsWorkflow As Boolean
    Public GipeParams As Boolean
    Public RunButtonText As String
    Public RunButtonIconName As String
    Public ReturnTableNames As String
    Public WebApiCanView As Boolean

    ''' <summary>
    ''' Propiedad que se utilizara para cargar los datos que luego
    ''' asignaran valores predeterminados.
    ''' </summary>
    Public LoadProcessName As String

    Public BeforeExec As String
    Public AfterExec As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Loads all settings for the given process code. Errors inside LoadFromDB's Try block reach
    ''' the caller as a LocalizedException, so construction fails with them.
    ''' </summary>
    Public Sub New(ByVal ProcessName As String)
        LoadFromDB(ProcessName)
    End Sub

    ''' <summary>
    ''' First reads the process name with a formatted query. Then it runs the stored procedure with
    ''' the code and the list of result table names, and reads three tables: the main row, the
    ''' parameter rows and the dependency rows. The main row fills the scalar fields, each parameter
    ''' row becomes a ProcessParam, and each dependency row links two parameters in both directions.
    ''' If the call returns False or no row matches, only ProcessName is set and every other field
    ''' keeps its default.
    ''' </summary>
    Private Sub LoadFromDB(ByVal aProcess As String)
        Dim lManager As New DataManager(Environment.ProcessConnStringId, False, Nothing)
        ' Doubling single quotes escapes the code inside the formatted SQL literal, and a null
        ' code becomes empty so that Replace cannot throw. This line runs before the Try, so its
        ' errors are not wrapped and the Finally cleanup does not run for them. The value is
        ' overwritten with the row's code when the main row exists.
        Me.ProcessName = lManager.GetValue(String.Format(SQLs.GetProcessName, If(aProcess, String.Empty).Replace("'", "''")))
        Dim paramsBag As BaseCollection = New BaseCollection()
        Dim ProcessDs As DataSet = New DataSet()
        Dim Trans As New Translator
        Try
            ' The stored procedure receives the process code under the Consts.codigo key.
            paramsBag.Add(Consts.codigo, aProcess)
            If lManager.ExecuteStoredResult(SQLs.GetProcessStoredPK, paramsBag, ProcessDs, "cpr,cpr_params,cpr_depends_prop,cpr_menu_item,mit") Then
                ' When no row matches, no error is raised and the object stays mostly empty.
                If ProcessDs.Tables(Consts._cpr).Rows.Count > 0 Then

                    Dim ProcessDr As DataRow = ProcessDs.Tables(Consts._cpr).Rows(0)
                    Dim lTabla As DataTable = ProcessDs.Tables(Consts._cpr)
                    With ProcessDr
                        Me.ProcessName = .Item(Consts.codigo).ToString
                        Me.ProcessDescrip = .Item(Consts.cpr_descrip).ToString
                        ' The raw column value is converted implicitly rather than through
                        ' ToString, so a DBNull here throws and is rethrown as a
                        ' LocalizedException. The same applies to TimeOut, Auditable,
                        ' CloseDialogOnOk and the CBool fields.
                        Me.TypeId = .Item(Consts.cpr_tp_id)
                        Me.JSforParams = .Item(Consts.cpr_java_script).ToString
                        ' The confirm text, and the loading message below, are stored already
                        ' translated through the SettingsDb area; the other texts, such as
                        ' ProcessDescrip, stay as read.
                        Me.ConfirmText = Trans.Translate(.Item(Consts.cpr_confirm_text).ToString, eTranslation_Areas.SettingsDb)
                        Me.File = .Item(Consts.cpr_file).ToString
                        Me.ClassName = .Item(Consts.cpr_class_name).ToString
                        Me.MethodName = .Item(Consts.cpr_method_name).ToString
                        Me.StoredName = .Item(Consts.cpr_stored_name).ToString
                        Me.TimeOut = .Item(Consts.cpr_timeout)
                        Me.ConnStringId = .Item(Consts.cnn_id).ToString
                        Me.ExternalUrl = .Item(Consts.cpr_external_url).ToString
                        Me.Code = .Item(Consts.cpr_code).ToString
                        Me.PageTypeId = .Item(Consts.cpr_page_tp_id).ToString
                        Me.PageObjectName = .Item(Consts.obj_id).ToString
                        Me.PageObjectWhere = .Item(Consts.cpr_object_where).ToString
                        Me.PageName = .Item(Consts.cpr_page).ToString
                        Me.HelpId = .Item(Consts.hlp_id).ToString
                        Me.TargetId = .Item(Consts.itm_id).ToString
                        Me.Defaults = .Item(Consts.cpr_defaults).ToString
                        Me.ProcessFlowText = .Item(Consts.cpr_workflow_txt).ToString
                        Me.Auditable = .Item(Consts.audit)
                        Me.AdminOnly = CBool(.Item(Consts.cpr_admin_only))
                        Me.ConfirmOkText = CBool(.Item(Consts.cpr_confirm_ok))
                        Me.CloseDialogOnOk = .Item(Consts.cpr_close_on_ok)
                        Me.IsWorkflow = (Me.TypeId = eProcessType.Workflow)
                        Me.Refresh = CBool(.Item(Consts.cpr_refresh))
                        ' Each optional column is checked before it is read, so the load also
                        ' works against result tables that lack it. A missing column leaves the
                        ' field at its default of Nothing or False.
                        If lTabla.Columns.Contains(Consts.cpr_run_button_text) Then
                            Me.RunButtonText = .Item(Consts.cpr_run_button_text).ToString
                        End If
                        If lTabla.Columns.Contains(Consts.cpr_run_button_icon_name) Then
                            Me.RunButtonIconName = .Item(Consts.cpr_run_button_icon_name).ToString
                        End If
                        If lTabla.Columns.Contains(Consts.cpr_return_table_names) Then
                            Me.ReturnTableNames = .Item(Consts.cpr_return_table_names).ToString
                        End If

                        If lTabla.Columns.Contains(Consts.hcp_api_can_view) Then
                            Me.WebApiCanView = CBool(.Item(Consts.hcp_api_can_view))
                        End If

                        If lTabla.Columns.Contains(Consts.cpr_load_name) Then
                            Me.LoadProcessName = .Item(Consts.cpr_load_name).ToString
                        End If
                        If lTabla.Columns.Contains(Consts.cpr_gipe_params) Then
                            Me.GipeParams = CBool(.Item(Consts.cpr_gipe_params))
                        End If
                        If lTabla.Columns.Contains(Consts.cpr_loading_msg) Then
                            Me.LoadingMessage = Trans.Translate(.Item(Consts.cpr_loading_msg).ToString, eTranslation_Areas.SettingsDb)
                        End If
                        If lTabla.Columns.Contains(Consts.cpr_before_exec) Then
                            Me.BeforeExec = .Item(Consts.cpr_before_exec).ToString
                        End If
                        If lTabla.Columns.Contains(Consts.cpr_after_exec) Then
                            Me.AfterExec = .Item(Consts.cpr_after_exec).ToString
                        End If
                    End With
                    ' Each parameter row becomes one ProcessParam; its label is translated through
                    ' the ProcessParams area, not SettingsDb.
                    For Each ParamsDr As DataRow In ProcessDs.Tables(Consts._cpr_params).Rows
                        Dim lParam As New ProcessParam
                        With lParam
                            .ProcessName = ParamsDr.Item(Consts.codigo).ToString()
                            .Name = ParamsDr.Item(Consts.par_id).ToString
                            ' Hide is taken by implicit conversion, so a null value throws and
                            ' aborts the whole load.
                            .Hide = ParamsDr.Item(Consts.cpar_hide)
                            .ControlType = ParamsDr.Item(Consts.cpar_tp_id).ToString
                            .SQLSentence = ParamsDr.Item(Consts.cpar_sql_sentence).ToString()

                            .Label = Trans.Translate(ParamsDr.Item(Consts.cpar_label).ToString, eTranslation_Areas.ProcessParams)
                            .IsRequired = CBool(ParamsDr.Item(Consts.cpar_required))
                            .DefaultValue = ParamsDr.Item(Consts.cpar_default).ToString
                            ._OnChangeJsFunction = ParamsDr.Item(Consts.cpar_onchange).ToString
                            ._DecimalPlaces = ParamsDr.Item(Consts.cpar_decimals).ToString
                            ' The mask is the only required-looking setting guarded by a column
                            ' check inside this block; the others must exist in the parameter
                            ' table.
                            If ParamsDr.Table.Columns.Contains(Consts.cpar_mask) Then
                                ._Mask = ParamsDr.Item(Consts.cpar_mask).ToString
                            End If
                            ._FormatString = ParamsDr.Item(Consts.cpar_format).ToString()
                            .Width = ParamsDr.Item(Consts.cpar_width).ToString()
                            .Height = ParamsDr.Item(Consts.cpar_height).ToString()
                            ._RegExp = ParamsDr.Item(Consts.cpar_regexp).ToString()
                            .HelpId = ParamsDr.Item(Consts.hlp_id).ToString()
                            .ConnStringId = ParamsDr.Item(Consts.cnn_id).ToString()
                            ._SQLEditSentence = ParamsDr.Item(Consts.cpar_sql_combo).ToString
                            ' A blank filter is skipped, so _SQLFilter keeps whatever value the
                            ' new param already had.
                            If Not IsBlank(ParamsDr.Item(Consts.cpar_sql_combo_flt)) Then
                                ._SQLFilter = ParamsDr.Item(Consts.cpar_sql_combo_flt).ToString
                            End If
                            ._WebComponent = ParamsDr.Item(Consts.cpar_web_component).ToString
                            ._OfflineWebComponent = ParamsDr.Item(Consts.cpar_offline_web_component).ToString
                            ._IconClass = ParamsDr.Item(Consts.cpar_icon_class).ToString
                            .CssClass = ParamsDr.Item(Consts.cpar_css_class).ToString
                            .Placeholder = ParamsDr.Item(Consts.cpar_placeholder).ToString
                            .Style = ParamsDr.Item(Consts.cpar_style).ToString
                            ._Template = ParamsDr.Item(Consts.cpar_template).ToString
                            .ObjectName = ParamsDr.Item(Consts.cpar_object_name).ToString
                            ' The data type is derived from ControlType through GetPropertyType,
                            ' so ControlType must already be assigned, as it is above.
                            ._DataType = GetPropertyType(.ControlType)
                            .ParamTypeId = ParamsDr.Item(Consts.par_tp_id).ToString
                            .ProcessParamTypeId = ParamsDr.Item(Consts.cpa_tp_id).ToString

                            ' IOTypeId is set only for a non-blank value; otherwise it stays
                            ' Nothing.
                            If Not IsBlank(ParamsDr.Item(Consts.cpa_io_tp_id)) Then
                                .IOTypeId = ParamsDr.Item(Consts.cpa_io_tp_id).ToString
                            End If

                        End With
                        ' Added to Params before the optional limits below are set on lParam.
                        Me.Params.Add(lParam)
                        ' Each optional limit needs both the column to exist and a non-blank
                        ' value; otherwise the param keeps its current value. Note that the max
                        ' length and min value are assigned raw, while the max value and separator
                        ' are assigned as text.
                        If ParamsDr.Table.Columns.Contains(Consts.cpar_max_length) AndAlso Not IsBlank(ParamsDr.Item(Consts.cpar_max_length)) Then
                            lParam._MaxNumOfChars = ParamsDr.Item(Consts.cpar_max_length)
                        End If

                        If ParamsDr.Table.Columns.Contains(Consts.cpar_min_value) AndAlso Not IsBlank(ParamsDr.Item(Consts.cpar_min_value)) Then
                            lParam._MinValue = ParamsDr.Item(Consts.cpar_min_value)
                        End If

                        If ParamsDr.Table.Columns.Contains(Consts.cpar_max_value) AndAlso Not IsBlank(ParamsDr.Item(Consts.cpar_max_value)) Then
                            lParam._MaxValue = ParamsDr.Item(Consts.cpar_max_value).ToString
                        End If

                        If ParamsDr.Table.Columns.Contains(Consts.cpar_separator) AndAlso Not IsBlank(ParamsDr.Item(Consts.cpar_separator)) Then
                            lParam._Separator = ParamsDr.Item(Consts.cpar_separator).ToString
                        End If

                        ' The dropdown rows value is tested for blankness as text, but the raw
                        ' column value is what gets assigned.
                        If ParamsDr.Table.Columns.Contains(Consts.cpar_dropdown_rows) AndAlso Not IsBlank(ParamsDr.Item(Consts.cpar_dropdown_rows).ToString) Then
                            lParam.DropDownRows = ParamsDr.Item(Consts.cpar_dropdown_rows)
                        End If

                    Next
                    ' Each dependency row links two parameters. For example, a row with par_id A
                    ' and dep_par_id B adds an entry with PropertyName A and DependantPropertyName
                    ' B to A's DependingProperties, and a mirrored entry with PropertyName B and
                    ' DependantPropertyName A to B's DependingFrom. Both names are expected to be
                    ' parameters loaded above.
                    For Each ProcessDependantPropertiesDr As DataRow In ProcessDs.Tables(Consts._cpr_depends_prop).Rows

                        Dim lObjectDependantProperty As New ObjectDependantProperty

                        lObjectDependantProperty.ConnStringId = ProcessDependantPropertiesDr.Item(Consts.cnn_id).ToString()
                        lObjectDependantProperty.ObjectName = ProcessDependantPropertiesDr.Item(Consts.codigo).ToString()
                        ' Kept in a local so that the swapped copy below can use it as its
                        ' DependantPropertyName.
                        Dim lProcessDependantPropertyName As String = ProcessDependantPropertiesDr.Item(Consts.par_id).ToString()

                        lObjectDependantProperty.SQLValue = ProcessDependantPropertiesDr.Item(Consts.cde_sql_value).ToString()
                        lObjectDependantProperty.SQLComboSentence = ProcessDependantPropertiesDr.Item(Consts.cde_sql_combo).ToString
                        lObjectDependantProperty.SQLComboFilter = ProcessDependantPropertiesDr.Item(Consts.cde_sql_combo_flt).ToString
                        lObjectDependantProperty.SQLEnabled = ProcessDependantPropertiesDr.Item(Consts.cde_sql_enabled).ToString
                        lObjectDependantProperty.EnabledValues = ProcessDependantPropertiesDr.Item(Consts.cde_enabled).ToString
                        lObjectDependantProperty.DisabledValues = ProcessDependantPropertiesDr.Item(Consts.cde_disabled).ToString
                        lObjectDependantProperty.SQLVisible = ProcessDependantPropertiesDr.Item(Consts.cde_sql_visible).ToString
                        lObjectDependantProperty.VisibleValues = ProcessDependantPropertiesDr.Item(Consts.cde_visible).ToString
                        lObjectDependantProperty.HiddenValues = ProcessDependantPropertiesDr.Item(Consts.cde_hidden).ToString
                        lObjectDependantProperty.SQLClass = ProcessDependantPropertiesDr.Item(Consts.cde_sql_class).ToString
                        lObjectDependantProperty.SQLRequired = ProcessDependantPropertiesDr.Item(Consts.cde_sql_required).ToString
                        lObjectDependantProperty.RequiredValues = ProcessDependantPropertiesDr.Item(Consts.cde_required).ToString
                        lObjectDependantProperty.NotRequiredValues = ProcessDependantPropertiesDr.Item(Consts.cde_not_required).ToString
                        lObjectDependantProperty.PropertyName = lProcessDependantPropertyName
                        lObjectDependantProperty.DependantPropertyName = ProcessDependantPropertiesDr.Item(Consts.dep_par_id).ToString

                        ' Uses the row's par_id as the key into Params.
                        Me.Params.Item(lObjectDependantProperty.PropertyName).DependingProperties.Add(lObjectDependantProperty)

                        Dim lNewObjectProperty As New ObjectDependantProperty
                        ' A new instance receives the copied settings, so renaming it below leaves
                        ' the entry already added to A unchanged.
                        lNewObjectProperty.CloneFrom(lObjectDependantProperty)

                        lNewObjectProperty.PropertyName = ProcessDependantPropertiesDr.Item(Consts.dep_par_id).ToString
                        lNewObjectProperty.DependantPropertyName = lProcessDependantPropertyName
                        Me.Params.Item(lNewObjectProperty.PropertyName).DependingFrom.Add(lNewObjectProperty)
                    Next

                    ' Stops at the first visible param. For example, hidden, hidden, visible sets
                    ' HasParams at the third; if all are hidden, it stays False.
                    If Me.Params.Count > 0 Then
                        For Each lParam As ProcessParam In Me.Params.Values
                            If Not lParam.Hide Then
                                Me.HasParams = True
                                Exit For
                            End If
                        Next

                    End If


                End If
            End If
        Catch ex As Exception
            ' Any failure inside the load, including a bad cast of a column, is wrapped with the
            ' process code for a localized message; the original exception is passed along with
            ' it.
            Throw New LocalizedException(ex, Consts.err_load_process, New String() {aProcess})
        Finally
            ' Runs even when the exception is rethrown, so the DataSet is disposed and the
            ' connection manager closed on both the success and the failure path.
            ProcessDs.Dispose()
            lManager.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Maps a control type, compared in lower case, to the .NET type of the param's value; any
    ''' control type not listed stays String. For example, a value matching Consts.itc_money gives
    ''' Decimal, and itc_date and itc_fecha both give Date. A case matches only if its Consts value
    ''' is itself lower case, and a null controlType throws on ToLower.
    ''' </summary>
    Private Function GetPropertyType(ByVal controlType As String) As Type
        Dim lType As Type = GetType(String)
        Select Case (controlType.ToLower)
            Case Consts.cb_check
                lType = GetType(Boolean)
            Case Consts.itc_date
                lType = GetType(Date)
            Case Consts.itc_fecha
                lType = GetType(Date)
            Case Consts.itc_money
                lType = GetType(Decimal)
            Case Consts.itc_yesno
                lType = GetType(Boolean)
            Case Consts.itc_number
                lType = GetType(Integer)
            Case Consts.itc_tf
                lType = GetType(Boolean)
        End Select
        Return lType
    End Function
End Class
