Namespace My.Resources

    ''' <summary>
    ''' Names and SQL that ObjectSettings uses: the connection of the configuration database, the
    ''' result tables of the Object_Load* procedures (database/012_objects.sql) with the row
    ''' filters over them, and the SQL of the object's select and field lists.
    ''' </summary>
    Friend NotInheritable Class constants

        Private Sub New()
        End Sub

        ' Connection string name (Web.config) of the configuration database.
        Public Const OBRIVIA_OBJECTS As String = "ApplicationServices"

        ' Culture of the templates when no user identity gives one.
        Public Const defaultCultureId As String = "en-US"

        ' {0} the quoted field list, {1} the table.
        Public Const selectSQL As String = "SELECT {0} FROM {1}"

        ' Followed by a table name and staticValues.sqlClosecommand: the columns of that table
        ' (FieldName), which the filters below select from.
        Public Const primaryKeyKeySQLFilter As String = "SELECT c.COLUMN_NAME AS FieldName FROM information_schema.COLUMNS c WHERE c.TABLE_SCHEMA = DATABASE() AND c.TABLE_NAME = '"
        ' Followed by a field name and staticValues.sqlClosecommand.
        Public Const fieldNameKeySQLFilter As String = "FieldName = '"
        ' The audit columns of a table, and the text each adds to its field list.
        Public Const createdBy_Filter As String = "FieldName = 'CreatedBy'"
        Public Const createdDate_Filter As String = "FieldName = 'CreatedDate'"
        Public Const updatedBy_Filter As String = "FieldName = 'UpdatedBy'"
        Public Const updatedDate_Filter As String = "FieldName = 'UpdatedDate'"
        Public Const createdSQL As String = ", `CreatedBy`"
        Public Const createDateSQL As String = ", `CreatedDate`"
        Public Const updatedBySQL As String = ", `UpdatedBy`"
        Public Const updatedDateSQL As String = ", `UpdatedDate`"

        ' Result tables of Object_LoadSearchSettings, in the order it returns them.
        Public Const searchTables As String = "searches,searchProperties,searchDependencies"
        Public Const searches As String = "searches"
        Public Const searchProperties As String = "searchProperties"
        Public Const searchDependencies As String = "searchDependencies"
        ' {0} search id: the properties of a search.
        Public Const searchIdFilter As String = "SearchId = '{0}'"
        ' {0} search id, {1} property, {2} its object: the dependencies from and to the property.
        Public Const searchDependencyFilter As String = "SearchId = '{0}' AND ((PropertyName = '{1}' AND ObjectName = '{2}') OR (DependantPropertyName = '{1}' AND DependantObjectName = '{2}'))"

        ' Result tables of Object_LoadDataViews.
        Public Const viewsTables As String = "views,props"
        Public Const views As String = "views"
        Public Const props As String = "props"
        ' {0} object, {1} view: the properties of a view.
        Public Const objectNameViewNameFilter As String = "ObjectName = '{0}' AND ViewName = '{1}'"

        ' Result tables of Object_LoadTemplates.
        Public Const templatesTables As String = "templates,templateGroups"
        Public Const templates As String = "templates"
        Public Const templateGroups As String = "templateGroups"

        ' Result table of Object_LoadProcesses (database/012_processes.sql).
        Public Const processesTables As String = "processes"
        Public Const processes As String = "processes"

    End Class

End Namespace
