Namespace My.Resources

    ''' <summary>
    ''' SQL of MasterTable (My.Resources.Queries.NAME). The master tables and their lists of values
    ''' are registered in the configuration database (database/005_environment.sql: MasterTables,
    ''' MasterTableListValues).
    ''' </summary>
    Friend NotInheritable Class Queries

        Private Sub New()
        End Sub

        ' Followed by the table name.
        Public Const MASTERTABLE_SELECT_RECORDS As String = "SELECT * FROM "
        ' A condition for GetData(Where): {0} column, {1} value.
        Public Const MASTERTABLE_SELECT_RECORDS_WHERE As String = "{0} = {1}"
        ' {0} table, {1} "(columns) SELECT values" (FieldsToInsertSelect).
        Public Const MASTERTABLE_INSERT_RECORD As String = "INSERT INTO {0} {1}"
        ' {0} table, {1} assignments, {2} key condition.
        Public Const MASTERTABLE_UPDATE_RECORD As String = "UPDATE {0} SET {1} WHERE {2}"
        ' {0} table, {1} key condition.
        Public Const MASTERTABLE_DELETE_RECORD As String = "DELETE FROM {0} WHERE {1}"

        ' Used by MasterTable as the connection string name (Web.config) of the list-of-values
        ' definitions, which are in the configuration database.
        Public Const MASTERTABLE_SELECT_LIST_POSIBLEVALUES As String = "ApplicationServices"
        ' {0} table, {1} column: the connection and the command of the column's list of values.
        Public Const MASTERTABLE_SELECT_LIST_POSIBLEDESCRIP As String = "SELECT l.ConnStringId AS VALUE_DATASET, l.CommandText AS COMMAND_TEXT FROM MasterTableListValues l WHERE l.TableName = '{0}' AND l.ColumnName = '{1}'"

        ' {0} table: the connection string name (Web.config) of a registered master table.
        Public Const GetConnectionroBeUsedToManageTable As String = "SELECT m.ConnStringId FROM MasterTables m WHERE m.TableName = '{0}'"

        ' Name of the extended property that holds a column's description.
        Public Const ColumnDescription As String = "MS_Description"

    End Class

End Namespace
