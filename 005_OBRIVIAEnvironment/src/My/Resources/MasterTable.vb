Namespace My.Resources

    ''' <summary>
    ''' Names and SQL fragments that MasterTable reads as My.Resources.NAME. The SQL runs on MariaDB
    ''' through the data layer; the column quotes around MasterTable_COLUMN_NAME come from the
    ''' DataManager (OpenQuote/CloseQuote).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MasterTableResources

        ' Tables whose name contains this text are open to designers only.
        Public Const NO_SECURITY_TABLE_PREFIX As String = "SYS_"

        ' Column kept by the database itself (the row stamp of the configuration tables, e.g.
        ' SK_Skin.VT_Timestamp): left out of the data and of the editable columns.
        Public Const AUTOMANAGED_FIELD_ID As String = "VT_Timestamp"

        ' Appended to the INSERT: the key the insert gave to the table's AUTO_INCREMENT column.
        Public Const TSQL_LAST_AUTOINCREMENT As String = "; SELECT LAST_INSERT_ID()"

        ' Appended to "SELECT * FROM table": the columns and keys without any row.
        Public Const LIMIT_0 As String = " LIMIT 0"

        ' Columns of the column descriptions (DataManager.DataTableColumnsExtendedProperties).
        Public Const COLUMN_NAME As String = "COLUMN_NAME"
        Public Const DESCRIP As String = "DESCRIP"

        ' Columns of the list-of-values row (Queries.MASTERTABLE_SELECT_LIST_POSIBLEDESCRIP): the
        ' connection string name to run the command on, and the command (I{name}I variables allowed).
        Public Const VALUE_DATASET As String = "VALUE_DATASET"
        Public Const COMMAND_TEXT As String = "COMMAND_TEXT"

        Public Const EmptyText As String = ""

        ' Pieces of the WHERE, SET and INSERT lists: {0} column name, {1} formatted value.
        Public Const AND_CONDITION As String = " AND "
        Public Const COMMA_PARAMETER As String = ", "
        Public Const EQUAL_PARAMETER As String = " = {1}"
        Public Const MasterTable_COLUMN_NAME As String = "{0}"
        Public Const SelectFieldToInsert As String = "{1} AS `{0}`"
        ' {0} quoted column list, {1} value list: INSERT INTO table (columns) SELECT values.
        Public Const FieldsToInsertSelect As String = "({0}) SELECT {1}"

    End Module

End Namespace
