Imports System.Data.Common
Imports System.Text
Imports OBRIVIA.Security
Imports OBRIVIA.Utilities
Imports OBRIVIA.Data
Imports OBRIVIA.Utilities.SQL
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Localization

''' <summary>
''' Reads and writes the rows of one database table named at construction, and checks the caller's
''' UserSecurityConfig rights before every read or write. The constructor asks the configuration
''' database which connection id serves the table, and each data call then opens its own DataManager
''' on that id and closes it in Finally. Column metadata is loaded lazily by LoadTable_Schema the
''' first time any schema property is read, and it is cached in _TableFields. The SQL builders use
''' that cache to format each value by its column type. Insert and Update return the affected row by
''' re-reading it through GetData(Where), so their results also pass the read-permission check.
''' </summary>
Public Class MasterTable


#Region "structures"

    ''' <summary>
    ''' Structure table fields
    ''' </summary>
    <Serializable()>
    Public Class MasterTableField
        Inherits Object
        ''' <summary>
        ''' Set to True by LoadTable_Schema for columns in the table's primary key; Insert uses it
        ''' to choose the columns that re-find a new row.
        ''' </summary>
        Public IsKeyField As Boolean
        Public ColumnName As String
        Public ColumnDescrip As String
        Public AutoIncrement As Boolean
        ''' <summary>
        ''' Holds the full type name taken from DataColumn.DataType, which the SQL builders turn
        ''' back into a Type with Type.GetType before formatting values.
        ''' </summary>
        Public DataType As String
        Public DefaultValue As Object
        Public MaxLength As Integer
        Public [ReadOnly] As Boolean
        ''' <summary>
        ''' Holds one dictionary per row returned by the column's list query, mapping each result
        ''' column name to that row's value; it stays empty when no list is defined.
        ''' </summary>
        Public ListValues As List(Of Dictionary(Of String, Object))

        Public Sub New(ByVal dc As DataColumn)
            IsKeyField = False
            AutoIncrement = False
            ' These defaults are set before reading the column, but if any read fails the
            ' exception is rethrown, so a half-filled field is never returned.
            MaxLength = -1
            [ReadOnly] = False
            ListValues = New List(Of Dictionary(Of String, Object))

            Try
                ColumnName = dc.ColumnName
                AutoIncrement = dc.AutoIncrement
                DataType = dc.DataType.ToString()
                DefaultValue = dc.DefaultValue
                MaxLength = dc.MaxLength
                [ReadOnly] = dc.ReadOnly
                ' The description starts as the column name; LoadTable_Schema overwrites it when
                ' the database holds an extended description for the column.
                ColumnDescrip = dc.ColumnName
            Catch ex As Exception
                Throw New LocalizedException(ex, eFwErrorMessages.UndefinedError, LocalizedException.SeverityTypes.Error, Nothing)
            End Try

        End Sub

    End Class

    ''' <summary>
    ''' Structure table schema
    ''' </summary>
    <Serializable()>
    Public Class MasterTableFields
        Inherits ClassCollection(Of MasterTableField)
    End Class

    ''' <summary>
    ''' Structure for list properties [sample , propertyname = value]
    ''' </summary>
    <Serializable()>
    Public Class MasterTableProperty
        ''' <summary>
        ''' Must match a column name in the schema, because the builders look up the column's type
        ''' and read-only flag by this name.
        ''' </summary>
        Public name As String
        Public value As Object
    End Class


    ''' <summary>
    ''' list of property
    ''' </summary>
    <Serializable()>
    Public Class MasterTableProperties
        Inherits ClassCollection(Of MasterTableProperty)
    End Class

    ''' <summary>
    ''' Structure to represent table settings
    ''' </summary>
    <Serializable()>
    Public Class MasterTableSettings
        Public TableFields As MasterTableFields
        Public canInsert As Boolean
        Public canUpdate As Boolean
        Public canDelete As Boolean
        Public canPrint As Boolean

        Public Sub New(ByVal TableName As String, ByVal aTableFields As MasterTableFields, ByVal userSec As UserSecurityConfig)
            ' All rights default to True and are narrowed only for tables listed in
            ' MasterTablesSecurity, so an unlisted table is fully editable once it can be viewed.
            canInsert = True
            canUpdate = True
            canDelete = True
            canPrint = True
            TableFields = aTableFields
            If userSec.MasterTablesSecurity.Contains(TableName) Then
                canInsert = userSec.CanInsertMasterTable(TableName)
                canUpdate = userSec.CanEditMasterTable(TableName)
                canDelete = userSec.CanDeleteMasterTable(TableName)
                canPrint = userSec.CanPrintMasterTable(TableName)
            End If
        End Sub
    End Class

#End Region

#Region "properties & fields"
    ''' <summary>
    ''' TableName
    ''' </summary>
    ''' <remarks></remarks>
    Private _TableName As String

    ''' <summary>
    ''' table schema
    ''' </summary>
    ''' <remarks></remarks>
    Private _TableFields As New MasterTableFields

    ''' <summary>
    ''' Resolved once in the constructor by GetConnStringId; every DataManager in the DML and schema
    ''' methods opens on this id.
    ''' </summary>
    Private _strConnStringId As String

    ''' <summary>
    ''' Set to True only after a schema load succeeds, so a failed load is tried again on the next
    ''' access to a schema property.
    ''' </summary>
    Private _blnSchemaLoaded As Boolean

    Private _userSecurity As UserSecurityConfig

    ''' <summary>
    ''' Filled during the schema load from a primary-key column flagged AutoIncrement; if several
    ''' such columns exist, the last one read wins.
    ''' </summary>
    Private _hasAutoincrement As Boolean = False

    Private _autoincrementFieldname As String

    ''' <summary>
    ''' Gets table Definition (to linq calls)
    ''' </summary>
    ''' <value></value>
    ''' <returns>table Definition</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property GetSettings() As MasterTableSettings
        Get
            If Not _blnSchemaLoaded Then LoadTable_Schema()
            ' Builds a new settings object on each call, but it shares the cached _TableFields
            ' instance rather than a copy.
            Return New MasterTableSettings(_TableName, _TableFields, _userSecurity)
        End Get
    End Property

    ''' <summary>
    ''' get table schema
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property GetSchema() As MasterTableFields
        Get
            If Not _blnSchemaLoaded Then LoadTable_Schema()
            Return _TableFields
        End Get
    End Property

    ''' <summary>
    ''' table schema, loaded on first use
    ''' </summary>
    Private ReadOnly Property TableSchema() As MasterTableFields
        Get
            If Not _blnSchemaLoaded Then LoadTable_Schema()
            Return _TableFields
        End Get
    End Property

    ''' <summary>
    ''' true if the table has an autoincrement key field
    ''' </summary>
    Private ReadOnly Property HasAutoincrement() As Boolean
        Get
            If Not _blnSchemaLoaded Then LoadTable_Schema()
            Return _hasAutoincrement
        End Get
    End Property

    ''' <summary>
    ''' name of the autoincrement key field
    ''' </summary>
    Private ReadOnly Property AutoincrementFieldname() As String
        Get
            If Not _blnSchemaLoaded Then LoadTable_Schema()
            Return _autoincrementFieldname
        End Get
    End Property

#End Region

#Region "Methods"

#Region "DDL Methods"

#End Region

#Region "DML Methods"


    ''' <summary>
    ''' constructor
    ''' </summary>
    ''' <param name="TableName"></param>
    ''' <param name="UserSecurity"></param>
    ''' <remarks></remarks>
    Public Sub New(TableName As String, UserSecurity As UserSecurityConfig)
        ' The security object must be assigned before GetConnStringId runs, because the lookup
        ' reads its configuration connection string.
        Me._userSecurity = UserSecurity
        Me._TableName = TableName
        Me._strConnStringId = GetConnStringId()
    End Sub

    ''' <summary>
    ''' return connection string id for table.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetConnStringId() As String
        ' Looks the table up in the configuration database, not in the table's own database; a
        ' missing entry makes ToString fail, and that failure is rethrown as a localized error, so
        ' the constructor fails too.
        Dim dmConfig As New DataManager(_userSecurity.ConnectionStrings.ConfConnString, _userSecurity.ConnectionStrings.ConfConnDbType, 0)
        Try
            Return dmConfig.GetValue(String.Format(My.Resources.Queries.GetConnectionroBeUsedToManageTable, _TableName)).ToString
        Catch ex As Exception
            Throw New LocalizedException(ex, eFwErrorMessages.GetConnStringForMastertableFailed, _TableName)
        Finally
            dmConfig.Close()
        End Try
    End Function

    ''' <summary>
    ''' Gets all data 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetData() As List(Of BaseCollection)

        ' AndAlso binds tighter than OrElse, so the call is refused when view rights are missing,
        ' or when the user is not a designer and the table name contains the no-security prefix.
        ' For example, a non-designer with view rights on such a table is refused, while a
        ' designer is allowed.
        If Not _userSecurity.CanViewMasterTable(_TableName) OrElse Not _userSecurity.IsDesigner AndAlso _TableName.Contains(My.Resources.NO_SECURITY_TABLE_PREFIX) Then
            Throw New LocalizedException(eFwErrorMessages.UnauthorizedMastertableReadOper, _TableName)
        End If

        Dim dt As DataTable
        Dim dm As New DataManager(_strConnStringId, False, Nothing)
        Try
            dt = dm.DataTable(My.Resources.Queries.MASTERTABLE_SELECT_RECORDS & _TableName)
            ' Removes the automanaged column so the rows match GetSchema, which also leaves that
            ' column out.
            If dt.Columns.Contains(My.Resources.AUTOMANAGED_FIELD_ID) Then
                dt.Columns.Remove(My.Resources.AUTOMANAGED_FIELD_ID)
            End If

            Return SQLUtilities.DataTableToList(dt, Nothing)

        Catch ex As Exception
            Throw New LocalizedException(ex, eFwErrorMessages.MasterTableSelect, _TableName)
        Finally
            dm.Close()
        End Try

    End Function

    ''' <summary>
    ''' Gets some records in a page
    ''' </summary>
    ''' <param name="StartPage"></param>
    ''' <param name="PageSize"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetData(ByVal StartPage As Integer, ByVal PageSize As Integer) As List(Of BaseCollection)

        ' Uses the same access rule as the unpaged GetData; StartPage and PageSize are handed to
        ' DataManager unchanged.
        If Not _userSecurity.CanViewMasterTable(_TableName) OrElse Not _userSecurity.IsDesigner AndAlso _TableName.Contains(My.Resources.NO_SECURITY_TABLE_PREFIX) Then
            Throw New LocalizedException(eFwErrorMessages.UnauthorizedMastertableReadOper, _TableName)
        End If

        Dim dm As New DataManager(_strConnStringId, False, Nothing)
        Try
            Dim dt As DataTable = dm.DataTable(My.Resources.Queries.MASTERTABLE_SELECT_RECORDS & _TableName, StartPage, PageSize, Nothing)
            If dt.Columns.Contains(My.Resources.AUTOMANAGED_FIELD_ID) Then
                dt.Columns.Remove(My.Resources.AUTOMANAGED_FIELD_ID)
            End If

            Return SQLUtilities.DataTableToList(dt, Nothing)

        Catch ex As Exception
            Throw New LocalizedException(ex, eFwErrorMessages.MasterTableSelect, _TableName)
        Finally
            dm.Close()
        End Try

    End Function

    ''' <summary>
    ''' Gets all data that conditions
    ''' </summary>
    ''' <param name="Where">conditions</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetData(ByVal Where As String) As List(Of BaseCollection)

        ' Insert and Update call this overload to return the changed row, so those callers also
        ' need view rights.
        If Not _userSecurity.CanViewMasterTable(_TableName) OrElse Not _userSecurity.IsDesigner AndAlso _TableName.Contains(My.Resources.NO_SECURITY_TABLE_PREFIX) Then
            Throw New LocalizedException(eFwErrorMessages.UnauthorizedMastertableReadOper, _TableName)
        End If

        Dim dt As DataTable
        Dim dm As New DataManager(_strConnStringId, False, Nothing)
        Try
            ' SQLUtilities.AddWhere attaches the Where text as given to the base select, so
            ' callers pass a ready-made condition such as the one GetPKWhere builds.
            dt = dm.DataTable(SQLUtilities.AddWhere(My.Resources.Queries.MASTERTABLE_SELECT_RECORDS & _TableName, Where, True))
            If dt.Columns.Contains(My.Resources.AUTOMANAGED_FIELD_ID) Then
                dt.Columns.Remove(My.Resources.AUTOMANAGED_FIELD_ID)
            End If
            Return SQLUtilities.DataTableToList(dt, Nothing)

        Catch ex As Exception
            Throw New LocalizedException(ex, eFwErrorMessages.MastertableSelectFailed, _TableName, Where)
        Finally
            dm.Close()
        End Try

    End Function

    ''' <summary>
    ''' Inserts one row in master table
    ''' </summary>
    ''' <param name="values">Pairs property value</param>
    ''' <param name="returnRow">Listo con la fila insertada</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Insert(ByVal values As MasterTableProperties, ByRef returnRow As BaseCollection) As Boolean

        Dim strSql As String
        Dim strValues As String


        ' Uses the same prefix rule as GetData, but tested against the insert right.
        If Not _userSecurity.CanInsertMasterTable(_TableName) OrElse Not _userSecurity.IsDesigner AndAlso _TableName.Contains(My.Resources.NO_SECURITY_TABLE_PREFIX) Then
            Throw New LocalizedException(eFwErrorMessages.CantInsertMastertable, _TableName)
        End If

        Dim dm As New DataManager(_strConnStringId, False, Nothing)

        Try
            ' Leaves out properties whose value is Nothing; see GetColumnSetToInsert.
            strValues = GetColumnSetToInsert(values)
            strSql = String.Format(My.Resources.Queries.MASTERTABLE_INSERT_RECORD, _TableName, strValues)

            ' Reading HasAutoincrement triggers the schema load if needed, so _TableFields is
            ' filled before the key lookup in the Else branch.
            If HasAutoincrement Then

                Dim result As Object
                ' Sends the insert and the last-autoincrement query as one batch, and reads the
                ' generated id from the first column of the first returned row.
                Using dr As DbDataReader = dm.DataReader(strSql & My.Resources.TSQL_LAST_AUTOINCREMENT)
                    ' A Nothing reader means the DataManager caught the error itself, so its
                    ' LastException message is put into the thrown error.
                    If dr Is Nothing Then
                        Throw New LocalizedException(eFwErrorMessages.FailedInsertingMastertable, _TableName, dm.LastException.Message, strSql)
                    End If
                    If dr.Read Then
                        result = dr.Item(0)
                        dr.Close()
                    Else
                        Throw New LocalizedException(eFwErrorMessages.NoLastAutoincrementFound, _TableName, dm.LastException.Message, strSql)
                    End If
                End Using

                ' Re-reads the new row by its generated id; the formatted condition is passed to
                ' GetData(Where), and only the first row returned is kept.
                returnRow = Me.GetData(String.Format(My.Resources.Queries.MASTERTABLE_SELECT_RECORDS_WHERE, AutoincrementFieldname, result))(0)
            Else
                ' ExecuteSql returns the number of affected rows, so zero or less counts as a
                ' failed insert.
                If dm.ExecuteSql(strSql) <= 0 Then
                    Throw New LocalizedException(eFwErrorMessages.FailedInsertingMastertable, _TableName, dm.LastException.Message, strSql)
                Else
                    Dim arPK As New MasterTableProperties
                    Dim aField As MasterTableProperty
                    'calcula las claves a buscar
                    For Each aprop In values.Values
                        ' Without an autoincrement column, the new row can only be found again by
                        ' its key values, so those must be present in values.
                        If _TableFields.Item(aprop.name).IsKeyField Then
                            aField = New MasterTableProperty
                            aField.name = aprop.name
                            aField.value = aprop.value
                            arPK.Add(aprop.name, aprop)
                        End If
                    Next
                    'obtiene los datos instertados
                    returnRow = Me.GetData(GetPKWhere(arPK))(0)
                End If
            End If

            ' The Boolean result is always True; every failure reaches the caller as a
            ' LocalizedException instead.
            Return True
        Catch ex As Exception
            Throw New LocalizedException(ex, eFwErrorMessages.MasterTableInsert, _TableName)
        Finally
            dm.Close()
        End Try
    End Function

    ''' <summary>
    ''' Updates a table row
    ''' </summary>
    ''' <param name="keys">primary key values</param>
    ''' <param name="values">values of properties to change</param>
    ''' <param name="returnRow">BaseCollection with the new values</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Update(ByVal keys As MasterTableProperties, ByVal values As MasterTableProperties, ByRef returnRow As BaseCollection) As Boolean

        Dim strSql As String
        Dim strValues As String
        Dim strWhere As String

        ' Uses the same prefix rule as GetData, but tested against the edit right.
        If Not _userSecurity.CanEditMasterTable(_TableName) OrElse Not _userSecurity.IsDesigner AndAlso _TableName.Contains(My.Resources.NO_SECURITY_TABLE_PREFIX) Then
            Throw New LocalizedException(eFwErrorMessages.CantUpdateMastertable, _TableName)
        End If

        Dim dm As New DataManager(_strConnStringId, False, Nothing)

        Try
            ' Read-only columns are dropped from the SET list, so their values in values are
            ' ignored.
            strValues = GetUpdateValues(values)
            ' The WHERE clause uses the old key values passed in keys, since those identify the
            ' row before the change.
            strWhere = GetPKWhere(keys)
            strSql = String.Format(My.Resources.Queries.MASTERTABLE_UPDATE_RECORD, _TableName, strValues, strWhere)
            ' Zero affected rows is treated as a failure, including when keys match no row.
            If dm.ExecuteSql(strSql) <= 0 Then
                Throw New LocalizedException(eFwErrorMessages.FailedUpdatingMastertable, _TableName, dm.LastException.Message, strSql)
            End If
            Dim arPK As New MasterTableProperties
            Dim aField As MasterTableProperty

            'calcula las claves a buscar
            'considerando los campos que han cambiado.
            For Each aprop In keys.Values
                Dim atfield As MasterTableField = TableSchema.Item(aprop.name)
                aField = New MasterTableProperty()
                aField.name = aprop.name
                ' Rebuilds the key so the row can still be found if the update changed a key
                ' column. For example, with old key Code='A' and values containing Code='B', the
                ' re-read looks for Code='B'. Read-only keys keep their old value because
                ' GetUpdateValues never writes them.
                If Not atfield.ReadOnly Then
                    If values.ContainsKey(aprop.name) Then
                        aField.value = values(aprop.name).value
                    Else
                        aField.value = aprop.value
                    End If
                Else
                    aField.value = aprop.value
                End If
                arPK.Add(aprop.name, aField)
            Next

            'obtiene los datos actualizados
            returnRow = Me.GetData(GetPKWhere(arPK))(0)

            Return True
        Catch ex As Exception
            Throw New LocalizedException(ex, eFwErrorMessages.MasterTableUpdate, _TableName)
        Finally
            dm.Close()
        End Try

    End Function

    ''' <summary>
    ''' Delete a table row
    ''' </summary>
    ''' <param name="keys">values of the primary key</param>
    ''' <returns>True if success</returns>
    ''' <remarks></remarks>
    Public Function Delete(ByVal keys As MasterTableProperties) As Boolean
        Dim strSql As String
        Dim strWhere As String

        ' Uses the same prefix rule as GetData, but tested against the delete right.
        If Not _userSecurity.CanDeleteMasterTable(_TableName) OrElse Not _userSecurity.IsDesigner AndAlso _TableName.Contains(My.Resources.NO_SECURITY_TABLE_PREFIX) Then
            Throw New LocalizedException(eFwErrorMessages.CantDeleteMasterTable, _TableName)
        End If

        Dim dm As New DataManager(_strConnStringId, False, Nothing)
        Try
            strWhere = GetPKWhere(keys)
            strSql = String.Format(My.Resources.Queries.MASTERTABLE_DELETE_RECORD, _TableName, strWhere)
            ' Throws only when no row was affected and the DataManager recorded an error, so
            ' deleting a key that matches nothing still returns True.
            If (dm.ExecuteSql(strSql) <= 0) AndAlso Not Util.IsBlank(dm.LastException) Then
                Throw New LocalizedException(eFwErrorMessages.FailedDeletingMastertable, _TableName, dm.LastException.Message, strSql)
            End If

            Return True
        Catch ex As Exception
            Throw New LocalizedException(ex, eFwErrorMessages.MasterTableDelete, _TableName)
        Finally
            dm.Close()
        End Try

    End Function

#End Region
#Region "table properties Methods"

    ''' <summary>
    ''' loads fields database
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadTable_Schema()
        ' FillSchema is set before the query so the returned DataTable has the PrimaryKey and
        ' AutoIncrement information read below.
        Dim dataDev As New DataManager(_strConnStringId, False, Nothing)

        dataDev.FillSchema = True

        Try
            Dim dt As DataTable = dataDev.DataTable(My.Resources.Queries.MASTERTABLE_SELECT_RECORDS & _TableName & My.Resources.LIMIT_0)
            ' Extended column descriptions are read from the same connection; a Nothing result
            ' keeps each description equal to its column name.
            Dim dtExtendedProps As DataTable = dataDev.DataTableColumnsExtendedProperties(_TableName, My.Resources.Queries.ColumnDescription)
            For Each dc As DataColumn In dt.Columns
                Dim atfield As New MasterTableField(dc)

                ' The key check runs before the automanaged column is skipped, so that column can
                ' still set the autoincrement flags even though it is left out of _TableFields.
                If dt.PrimaryKey.Contains(dc) Then
                    'get primary keys fields

                    atfield.IsKeyField = True
                    'has the table autovalue?
                    If dc.AutoIncrement = True Then
                        _hasAutoincrement = True
                        _autoincrementFieldname = dc.ColumnName
                    End If
                End If

                If dc.ColumnName <> My.Resources.AUTOMANAGED_FIELD_ID Then
                    ' Runs one list query per column, so loading the schema reaches the database
                    ' once per listed column as well as for the table itself.
                    LoadListValues(atfield)
                    _TableFields.Add(dc.ColumnName, atfield)
                End If
            Next

            If Not dtExtendedProps Is Nothing Then
                For Each dr As DataRow In dtExtendedProps.Rows
                    ' Each description row is matched to its field by column name, replacing the
                    ' default set in the MasterTableField constructor.
                    _TableFields.Item(dr.Item(My.Resources.COLUMN_NAME).ToString()).ColumnDescrip = dr.Item(My.Resources.DESCRIP).ToString()
                Next
            End If

            _blnSchemaLoaded = True
        Catch ex As Exception
            Throw New LocalizedException(ex, eFwErrorMessages.UnableToGetSchema, _TableName)
        Finally
            dataDev.Close()
        End Try
    End Sub

    ''' <summary>
    ''' convert a keyvalue pair object  to key representation by clausule where
    ''' </summary>
    ''' <param name="keys"></param>
    ''' <returns>string "field(n)=value(n) [and field(n+1)=value(n+1)...] "</returns>
    ''' <remarks>string by keys values</remarks>
    Private Function GetPKWhere(ByVal keys As MasterTableProperties) As String
        ' The key properties are joined with the AND_CONDITION resource, placed before each key
        ' after the first, into a condition that GetData(Where) and the UPDATE and DELETE
        ' statements accept.
        Dim whereText As New StringBuilder
        Dim aField As MasterTableField

        ' This DataManager is opened only to get the connection's identifier quote characters, so
        ' column names are quoted in the target database's style.
        Dim dm As New DataManager(_strConnStringId, False, Nothing)
        For Each keyvalue In keys.Values

            If whereText.ToString() <> My.Resources.EmptyText Then
                whereText.Append(My.Resources.AND_CONDITION)
            End If
            aField = TableSchema(keyvalue.name)
            ' The column is quoted and then formatted with EQUAL_PARAMETER, where {0} is the name
            ' and {1} the value; FormatField renders the value according to the column's stored
            ' type.
            whereText.Append(String.Format(dm.OpenQuote & My.Resources.MasterTable_COLUMN_NAME & dm.CloseQuote & My.Resources.EQUAL_PARAMETER, keyvalue.name, SQLUtilities.FormatField(Type.GetType(aField.DataType), keyvalue.value, 0, True, True, My.Resources.EmptyText)))
        Next
        dm.Close()
        Return whereText.ToString()
    End Function

    ''' <summary>
    ''' convert a keyvalue pair object  for set clause to update method
    ''' </summary>
    ''' <param name="keys"></param>
    ''' <returns>string "field(n)=value(n) [,field(n+1)=value(n+1)...] "</returns>
    ''' <remarks>string by keys values</remarks>
    Private Function GetUpdateValues(ByVal keys As MasterTableProperties) As String

        Dim setText As New StringBuilder
        Dim aField As MasterTableField

        Dim dm As New DataManager(_strConnStringId, False, Nothing)
        ' Builds the SET list for Update; read-only columns are skipped, and a comma goes before
        ' each written column except the first.
        For Each keyvalue In keys.Values
            aField = TableSchema(keyvalue.name)
            If Not aField.ReadOnly Then
                If Not Util.IsBlank(setText.ToString) Then
                    setText.Append(My.Resources.COMMA_PARAMETER)
                End If
                setText.Append(String.Format(dm.OpenQuote & My.Resources.MasterTable_COLUMN_NAME & dm.CloseQuote & My.Resources.EQUAL_PARAMETER, keyvalue.name, SQLUtilities.FormatField(Type.GetType(aField.DataType), keyvalue.value, 0, True, True, My.Resources.EmptyText)))
            End If
        Next
        dm.Close()
        Return setText.ToString()
    End Function

    ''' <summary>
    ''' returns the columns to be inserted
    ''' </summary>
    ''' <param name="keys"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetColumnSetToInsert(ByVal keys As MasterTableProperties) As String
        Dim colsField As New StringBuilder
        Dim insField As New StringBuilder
        Dim aField As MasterTableField
        Dim dm As New DataManager(_strConnStringId, False, Nothing)

        ' Properties whose value is Nothing are left out of both lists, so those columns do not
        ' appear in the insert at all.
        For Each keyvalue In keys.Values
            If keyvalue.value IsNot Nothing Then
                aField = TableSchema(keyvalue.name)
                If Len(colsField.ToString()) > 0 Then
                    colsField.Append(My.Resources.COMMA_PARAMETER)
                End If
                If Len(insField.ToString()) > 0 Then
                    insField.Append(My.Resources.COMMA_PARAMETER)
                End If
                ' The two builders grow in step, so the nth column name always matches the nth
                ' value expression.
                colsField.Append(String.Format(dm.OpenQuote & My.Resources.MasterTable_COLUMN_NAME & dm.CloseQuote, keyvalue.name))
                insField.Append(String.Format(My.Resources.SelectFieldToInsert, keyvalue.name, SQLUtilities.FormatField(Type.GetType(aField.DataType), keyvalue.value, 0, True, True, My.Resources.EmptyText)))
            End If
        Next
        dm.Close()
        ' FieldsToInsertSelect combines the column list and the value list into the text that
        ' Insert places into MASTERTABLE_INSERT_RECORD.
        Return String.Format(My.Resources.FieldsToInsertSelect, colsField.ToString(), insField.ToString())
    End Function


    ''' <summary>
    '''  loads structure list type values
    ''' </summary>
    ''' <param name="Field"></param>
    ''' <remarks></remarks>
    Private Sub LoadListValues(ByVal Field As MasterTableField)
        ' This first DataManager only reads the list definition for this table and column; the
        ' values themselves come from a second connection.
        Dim dm As New DataManager(My.Resources.Queries.MASTERTABLE_SELECT_LIST_POSIBLEVALUES, False, Nothing)

        Try
            ' Only the first definition row is used; when there is none, ListValues stays empty.
            Dim result As DataTable = dm.DataTable(String.Format(My.Resources.Queries.MASTERTABLE_SELECT_LIST_POSIBLEDESCRIP, _TableName, Field.ColumnName))

            If result IsNot Nothing AndAlso result.Rows.Count > 0 Then
                Dim dmList As DataManager = dm
                ' VALUE_DATASET names the connection for the list query. dm is reassigned, and the
                ' first manager is closed here, so the Finally block closes the second one.
                dm = New DataManager(result.Rows(0)(My.Resources.VALUE_DATASET).ToString, False, Nothing)
                dmList.Close()
                ' ParseDefaultVars fills user-specific default variables into the stored command
                ' before it runs.
                result = dm.DataTable(_userSecurity.ParseDefaultVars(result.Rows(0)(My.Resources.COMMAND_TEXT).ToString))

                For Each dr As DataRow In result.Rows
                    Dim dicValues As New Dictionary(Of String, Object)
                    For Each dc As DataColumn In result.Columns
                        ' Each row becomes a column-name-to-value dictionary, keeping every column
                        ' the list query returns, not just a value and a description.
                        dicValues.Add(dc.ColumnName, dr(dc))
                    Next
                    Field.ListValues.Add(dicValues)
                Next
            End If
        Catch ex As Exception
            Throw New LocalizedException(ex, eFwErrorMessages.MasterTableListValues, _TableName, Field.ColumnName)
        Finally
            dm.Close()
        End Try


    End Sub

#End Region

#End Region

End Class
