''' <summary>
''' Names that ProcessConfig loads a process by (procedure parameter, result tables and columns of
''' database/012_processes.sql), the control types that give a process parameter its data type,
''' the separator of an object token and the message of a failed load. The column names are those
''' of the process tables, so each constant holds its own name.
''' </summary>
Friend NotInheritable Class Consts

    Private Sub New()
    End Sub

    ' Parameter of SQLs.GetProcessStoredPK (the process name) and the process column of every
    ' result table.
    Public Const codigo As String = "codigo"

    ' Result tables of SQLs.GetProcessStoredPK that ProcessConfig reads.
    Public Const _cpr As String = "cpr"
    Public Const _cpr_params As String = "cpr_params"
    Public Const _cpr_depends_prop As String = "cpr_depends_prop"

    ' cpr: the process.
    Public Const cpr_descrip As String = "cpr_descrip"
    Public Const cpr_tp_id As String = "cpr_tp_id"
    Public Const cpr_java_script As String = "cpr_java_script"
    Public Const cpr_confirm_text As String = "cpr_confirm_text"
    Public Const cpr_file As String = "cpr_file"
    Public Const cpr_class_name As String = "cpr_class_name"
    Public Const cpr_method_name As String = "cpr_method_name"
    Public Const cpr_stored_name As String = "cpr_stored_name"
    Public Const cpr_timeout As String = "cpr_timeout"
    Public Const cnn_id As String = "cnn_id"
    Public Const cpr_external_url As String = "cpr_external_url"
    Public Const cpr_code As String = "cpr_code"
    Public Const cpr_page_tp_id As String = "cpr_page_tp_id"
    Public Const obj_id As String = "obj_id"
    Public Const cpr_object_where As String = "cpr_object_where"
    Public Const cpr_page As String = "cpr_page"
    Public Const hlp_id As String = "hlp_id"
    Public Const itm_id As String = "itm_id"
    Public Const cpr_defaults As String = "cpr_defaults"
    Public Const cpr_workflow_txt As String = "cpr_workflow_txt"
    Public Const audit As String = "audit"
    Public Const cpr_admin_only As String = "cpr_admin_only"
    Public Const cpr_confirm_ok As String = "cpr_confirm_ok"
    Public Const cpr_close_on_ok As String = "cpr_close_on_ok"
    Public Const cpr_refresh As String = "cpr_refresh"
    Public Const cpr_run_button_text As String = "cpr_run_button_text"
    Public Const cpr_run_button_icon_name As String = "cpr_run_button_icon_name"
    Public Const cpr_return_table_names As String = "cpr_return_table_names"
    Public Const hcp_api_can_view As String = "hcp_api_can_view"
    Public Const cpr_load_name As String = "cpr_load_name"
    Public Const cpr_gipe_params As String = "cpr_gipe_params"
    Public Const cpr_loading_msg As String = "cpr_loading_msg"
    Public Const cpr_before_exec As String = "cpr_before_exec"
    Public Const cpr_after_exec As String = "cpr_after_exec"

    ' cpr_params: the parameters of the process (also cnn_id and hlp_id).
    Public Const par_id As String = "par_id"
    Public Const cpar_hide As String = "cpar_hide"
    Public Const cpar_tp_id As String = "cpar_tp_id"
    Public Const cpar_sql_sentence As String = "cpar_sql_sentence"
    Public Const cpar_label As String = "cpar_label"
    Public Const cpar_required As String = "cpar_required"
    Public Const cpar_default As String = "cpar_default"
    Public Const cpar_onchange As String = "cpar_onchange"
    Public Const cpar_decimals As String = "cpar_decimals"
    Public Const cpar_mask As String = "cpar_mask"
    Public Const cpar_format As String = "cpar_format"
    Public Const cpar_width As String = "cpar_width"
    Public Const cpar_height As String = "cpar_height"
    Public Const cpar_regexp As String = "cpar_regexp"
    Public Const cpar_sql_combo As String = "cpar_sql_combo"
    Public Const cpar_sql_combo_flt As String = "cpar_sql_combo_flt"
    Public Const cpar_web_component As String = "cpar_web_component"
    Public Const cpar_offline_web_component As String = "cpar_offline_web_component"
    Public Const cpar_icon_class As String = "cpar_icon_class"
    Public Const cpar_css_class As String = "cpar_css_class"
    Public Const cpar_placeholder As String = "cpar_placeholder"
    Public Const cpar_style As String = "cpar_style"
    Public Const cpar_template As String = "cpar_template"
    Public Const cpar_object_name As String = "cpar_object_name"
    Public Const par_tp_id As String = "par_tp_id"
    Public Const cpa_tp_id As String = "cpa_tp_id"
    Public Const cpa_io_tp_id As String = "cpa_io_tp_id"
    Public Const cpar_max_length As String = "cpar_max_length"
    Public Const cpar_min_value As String = "cpar_min_value"
    Public Const cpar_max_value As String = "cpar_max_value"
    Public Const cpar_separator As String = "cpar_separator"
    Public Const cpar_dropdown_rows As String = "cpar_dropdown_rows"

    ' cpr_depends_prop: dependencies between two parameters (also codigo, par_id and cnn_id).
    Public Const dep_par_id As String = "dep_par_id"
    Public Const cde_sql_value As String = "cde_sql_value"
    Public Const cde_sql_combo As String = "cde_sql_combo"
    Public Const cde_sql_combo_flt As String = "cde_sql_combo_flt"
    Public Const cde_sql_enabled As String = "cde_sql_enabled"
    Public Const cde_enabled As String = "cde_enabled"
    Public Const cde_disabled As String = "cde_disabled"
    Public Const cde_sql_visible As String = "cde_sql_visible"
    Public Const cde_visible As String = "cde_visible"
    Public Const cde_hidden As String = "cde_hidden"
    Public Const cde_sql_class As String = "cde_sql_class"
    Public Const cde_sql_required As String = "cde_sql_required"
    Public Const cde_required As String = "cde_required"
    Public Const cde_not_required As String = "cde_not_required"

    ' Control types (cpar_tp_id, compared in lower case) whose value is not a string: a check
    ' box, dates, money, a number and yes/no or true/false choices.
    Public Const cb_check As String = "cb_check"
    Public Const itc_date As String = "itc_date"
    Public Const itc_fecha As String = "itc_fecha"
    Public Const itc_money As String = "itc_money"
    Public Const itc_number As String = "itc_number"
    Public Const itc_yesno As String = "itc_yesno"
    Public Const itc_tf As String = "itc_tf"

    ' Separator of the object type and the where clause in an object token.
    Public Const dollar As String = "$"
    Public Const empty As String = ""

    ' {0}: the process name.
    Public Const err_load_process As String = "Could not load the settings of the process {0}."

End Class
