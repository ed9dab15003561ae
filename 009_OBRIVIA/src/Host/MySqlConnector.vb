' Supplies the MySQL side of the data layer: a DataManager calls these IDataManagerConnector
' members to get MySql.Data commands, adapters, connections and parameters, and SQL text fragments
' whose wording lives in Resources.StringTable. Methods that run SQL call back into the
' DataManager they receive (GetValue, DataTable, ExecuteSql, OpenConnection), so the connector
' keeps no per-instance state. Many members wrap a failure in an InvalidOperationException whose
' message is a table string followed by the inner message, with the original kept as
' InnerException. The shared constructor applies the charset setup once, before any member of the
' class is used.
Imports System.Data
Imports System.Data.Common
Imports OBRIVIA.Data
Imports MySql.Data.MySqlClient

Namespace Host
    Friend Class MySqlConnector
        Implements IDataManagerConnector

        ''' <summary>
        ''' A shared constructor runs once per application domain, before the first instance or
        ''' shared member is touched, so the charset setup is in place before any connection made
        ''' here.
        ''' </summary>
        Shared Sub New()
            OBRIVIA.Utilities.SQL.DbProvider.UseMariaDbCharsets()
        End Sub

        Public ReadOnly Property ParameterNamePrefix() As String Implements IDataManagerConnector.ParameterNamePrefix
            Get
                Return Resources.StringTable.GetString198()
            End Get
        End Property

        Public ReadOnly Property ParameterBindPrefix() As String Implements IDataManagerConnector.ParameterBindPrefix
            Get
                Return Resources.StringTable.GetString5()
            End Get
        End Property

        Public ReadOnly Property OpenQuote() As String Implements IDataManagerConnector.OpenQuote
            Get
                Return Resources.StringTable.GetString199()
            End Get
        End Property

        ''' <summary>
        ''' This returns the same string as OpenQuote.
        ''' </summary>
        Public ReadOnly Property CloseQuote() As String Implements IDataManagerConnector.CloseQuote
            Get
                Return Resources.StringTable.GetString199()
            End Get
        End Property

        Public Sub DeriveParameters(pCommand As DbCommand) Implements IDataManagerConnector.DeriveParameters
            ' The CType cast throws InvalidCastException for any command that is not a
            ' MySqlCommand. The provider fills the command's Parameters collection by reading the
            ' definition of the stored procedure the command names from the server.
            MySqlCommandBuilder.DeriveParameters(CType(pCommand, MySqlCommand))
        End Sub

        Public Function GetDbCommand() As DbCommand Implements IDataManagerConnector.GetDbCommand
            Return New MySqlCommand
        End Function

        ''' <summary>
        ''' Builds on the parameterless overload, so any change to the command type made there also
        ''' applies here; the connection is attached as given and is not opened.
        ''' </summary>
        Public Function GetDbCommand(pSql As String, pConnection As DbConnection) As DbCommand Implements IDataManagerConnector.GetDbCommand
            Dim command As DbCommand
            Try
                command = GetDbCommand()
                command.CommandText = pSql
                command.Connection = pConnection
                Return command
            Catch ex As Exception
                Throw New InvalidOperationException(Resources.StringTable.GetString200() & ex.Message, ex)
            End Try
        End Function

        Public Function GetDbDataAdapter(pSelectCommand As String, pConnection As DbConnection) As DbDataAdapter Implements IDataManagerConnector.GetDbDataAdapter
            Try
                ' The cast to MySqlConnection fails for a connection from another provider, and
                ' that failure reaches the caller as the wrapped InvalidOperationException.
                Return New MySqlDataAdapter(pSelectCommand, CType(pConnection, MySqlConnection))
            Catch ex As Exception
                Throw New InvalidOperationException(Resources.StringTable.GetString201() & ex.Message, ex)
            End Try
        End Function

        Public Function GetDbConnection(pConnectionString As String) As DbConnection Implements IDataManagerConnector.GetDbConnection
            Try
                ' The connection is returned unopened; a connection string the provider rejects
                ' throws during construction and is wrapped.
                Return New MySqlConnection(pConnectionString)
            Catch ex As Exception
                Throw New InvalidOperationException(Resources.StringTable.GetString202() & ex.Message, ex)
            End Try
        End Function

        ''' <summary>
        ''' Translates a provider-specific type code into a standard DbType by letting a throwaway
        ''' MySqlParameter do the mapping: setting MySqlDbType updates its DbType to match. The
        ''' integer is cast without a range check.
        ''' </summary>
        Public Function GetStandardDbType(pDbType As Integer) As DbType Implements IDataManagerConnector.GetStandardDbType
            Dim Tipo As New MySqlParameter
            Tipo.MySqlDbType = CType(pDbType, MySqlDbType)
            Return Tipo.DbType
        End Function

        ''' <summary>
        ''' The identity comes from a query built from pSql plus GetString203, run with no
        ''' parameters. A result that CInt cannot convert, or one beyond Integer range, ends in the
        ''' wrapped exception. pTableName does not take part in the query.
        ''' </summary>
        Public Function InsertRowAndReturnIdentity(pDataManager As DataManager, pTableName As String, pSql As String) As Integer Implements IDataManagerConnector.InsertRowAndReturnIdentity
            Try
                Return CInt(pDataManager.GetValue(pSql & Resources.StringTable.GetString203()))
            Catch ex As Exception
                Throw New InvalidOperationException(Resources.StringTable.GetString204() & ex.Message, ex)
            End Try
        End Function

        Public Function GetTableDefaults(pDataManager As DataManager, pTableName As String) As DataTable Implements IDataManagerConnector.GetTableDefaults
            ' The table name is placed between two string-table fragments as given, and the
            ' DataManager runs the result and returns the rows.
            Return pDataManager.DataTable(Resources.StringTable.GetString205() & pTableName & Resources.StringTable.GetString206())
        End Function

        Public Function GetObjectSchema(pDataManager As DataManager, pTableName As String) As DataTable Implements IDataManagerConnector.GetObjectSchema
            ' Combines three sources: column metadata from a reader, a primary key query and an
            ' index query. It adds two Boolean flag columns to the metadata table when the
            ' provider did not already supply them.
            Dim vReturnTable As DataTable
            Try
                Dim schemaTable As DataTable = Nothing
                ' SchemaOnly together with KeyInfo returns column metadata without fetching rows.
                ' The reader is closed before the key and index queries run on the same connection.
                Using reader As DbDataReader = GetDbCommand(String.Format(Resources.StringTable.GetString207(), pTableName), pDataManager.OpenConnection(True)) _
                               .ExecuteReader(System.Data.CommandBehavior.SchemaOnly Or System.Data.CommandBehavior.KeyInfo)
                    schemaTable = reader.GetSchemaTable()
                    reader.Close()
                End Using
                ' Both lookups share the same prefix and differ only in their suffix; wrapping
                ' each result in a DataView lets the loops below iterate its rows.
                Dim primarykeys As New DataView(pDataManager.DataTable(Resources.StringTable.GetString208() & pTableName & Resources.StringTable.GetString209()))
                Dim indexes As New DataView(pDataManager.DataTable(Resources.StringTable.GetString208() & pTableName & Resources.StringTable.GetString210()))
                ' The flag column is only added and computed when the reader's schema table lacks
                ' it; if the provider already fills it, its values are kept and the key rows are
                ' ignored.
                If schemaTable.Columns.Contains(Resources.StringTable.GetString181()) = False Then
                    schemaTable.Columns.Add(Resources.StringTable.GetString181(), GetType(System.Boolean))
                    ' Every schema row starts False and turns True at the first key row whose name
                    ' column equals the row's column-name column after both are lower-cased, so
                    ' "ID" and "id" match. The cost is schema rows times key rows.
                    For Each dr As DataRow In schemaTable.Rows
                        dr(Resources.StringTable.GetString181()) = False
                        For Each pk As DataRowView In primarykeys
                            If pk(Resources.StringTable.GetString182()).ToString.ToLower.Equals(dr(Resources.StringTable.GetString183()).ToString.ToLower) Then
                                dr(Resources.StringTable.GetString181()) = True
                                Exit For
                            End If
                        Next
                    Next
                End If
                ' Same pattern as the key flag, matched against the index rows and using the same
                ' pair of name columns.
                If schemaTable.Columns.Contains(Resources.StringTable.GetString184()) = False Then
                    schemaTable.Columns.Add(Resources.StringTable.GetString184(), GetType(System.Boolean))
                    For Each dr As DataRow In schemaTable.Rows
                        dr(Resources.StringTable.GetString184()) = False
                        For Each ix As DataRowView In indexes
                            If ix(Resources.StringTable.GetString182()).ToString.ToLower.Equals(dr(Resources.StringTable.GetString183()).ToString.ToLower) Then
                                dr(Resources.StringTable.GetString184()) = True
                                Exit For
                            End If
                        Next
                    Next
                End If
                vReturnTable = schemaTable
            Catch ex As Exception
                Throw New InvalidOperationException(Resources.StringTable.GetString211() & ex.Message, ex)
            End Try
            Return vReturnTable
        End Function

        Public Function ConvertFunctionString(pFunction As String, pValue As String) As String Implements IDataManagerConnector.ConvertFunctionString
            ' The value is placed before the function name. For pFunction "F" and pValue "v" the
            ' result is fragment 186, then "v", then fragment 4, then "F", then fragment 11.
            Return Resources.StringTable.GetString186() & pValue & Resources.StringTable.GetString4() & pFunction & Resources.StringTable.GetString11()
        End Function

        Public Function IsSelect(pSql As String, ByRef pError As String) As Boolean Implements IDataManagerConnector.IsSelect
            Return True
        End Function

        Public Function IsMultiSelect(pSql As String, ByRef pError As String) As Boolean Implements IDataManagerConnector.IsMultiSelect
            Return True
        End Function

        Public Function IsInsert(pSql As String, ByRef pError As String) As Boolean Implements IDataManagerConnector.IsInsert
            Return True
        End Function

        Public Function IsUpdate(pSql As String, ByRef pError As String) As Boolean Implements IDataManagerConnector.IsUpdate
            Return True
        End Function

        Public Function IsDelete(pSql As String, ByRef pError As String) As Boolean Implements IDataManagerConnector.IsDelete
            Return True
        End Function

        ''' <summary>
        ''' The statement is wrapped between two fragments, run with the optional parameters, and
        ''' every row is loaded into a new DataTable handed back through pTable. The result is only
        ''' ever True; any failure throws the wrapped exception instead.
        ''' </summary>
        Public Function TestSql(pDataManager As DataManager, pSql As String, Optional ByRef pTable As DataTable = Nothing, Optional pParams As List(Of DbParameter) = Nothing) As Boolean Implements IDataManagerConnector.TestSql
            Dim vReturnValue As Boolean

            Try
                Dim command As DbCommand = GetDbCommand(Resources.StringTable.GetString187() & pSql & Resources.StringTable.GetString212(), pDataManager.OpenConnection(True))
                If pParams IsNot Nothing Then
                    command.Parameters.AddRange(pParams.ToArray)
                End If
                Using reader As DbDataReader = command.ExecuteReader()
                    pTable = New DataTable
                    pTable.Load(reader)
                    reader.Close()
                End Using
                vReturnValue = True
            Catch ex As Exception
                Throw New InvalidOperationException(Resources.StringTable.GetString213() & ex.Message, ex)
            End Try

            Return vReturnValue

        End Function

        Public Function GetStoredResult(pCommand As DbCommand) As Boolean Implements IDataManagerConnector.GetStoredResult
            ' Reads only the first parameter. Item(0) throws when the command has no parameters,
            ' and a Nothing value fails on ToString. DBNull.Value turns into an empty string
            ' before the comparison.
            Return pCommand.Parameters.Item(0).Value.ToString <> Resources.StringTable.GetString214()
        End Function

        ''' <summary>
        ''' Appends fragment 190 only when the lower-cased SQL lacks fragment 71, so only a
        ''' lower-case search term can match. The two numbers are appended as passed, size first.
        ''' For example, size 20 and index 40 give the SQL, then fragment 215, then "20", then
        ''' fragment 191, then "40".
        ''' </summary>
        Public Function GetPaginatedSql(pSql As String, pPageIndex As Integer, pPageSize As Integer) As String Implements IDataManagerConnector.GetPaginatedSql
            Dim vSql As String = pSql
            If vSql.ToLower.Contains(Resources.StringTable.GetString71()) = False Then
                vSql &= Resources.StringTable.GetString190()
            End If
            vSql &= Resources.StringTable.GetString215() & pPageSize & Resources.StringTable.GetString191() & pPageIndex
            Return vSql
        End Function

        Public Function DropTable(pDataManager As DataManager, pTableName As String) As Boolean Implements IDataManagerConnector.DropTable
            Dim vReturnValue As Boolean

            Try
                ' The template is a format string with a placeholder filled by the DataManager's
                ' quoted form of the table name; success returns True and failure throws rather
                ' than returning False.
                Dim vSql As String = Resources.StringTable.GetString216()
                vSql = String.Format(vSql, pDataManager.QuoteName(pTableName))
                pDataManager.ExecuteSql(vSql)
                vReturnValue = True
            Catch ex As Exception
                Throw New InvalidOperationException(Resources.StringTable.GetString217() & ex.Message, ex)
            End Try

            Return vReturnValue
        End Function

        ''' <summary>
        ''' Declared Private yet implementing the interface, so callers reach these factories only
        ''' through an IDataManagerConnector reference.
        ''' </summary>
        Private Function GetDbParameter() As DbParameter Implements IDataManagerConnector.GetDbParameter
            Return New MySqlParameter()
        End Function

        Private Function GetDbParameter(pName As String, pType As DbType, pSize As Integer) As DbParameter Implements IDataManagerConnector.GetDbParameter
            Dim parameter As DbParameter
            Try
                parameter = GetDbParameter()
                parameter.ParameterName = pName
                ' Setting DbType on a MySqlParameter also sets its provider-specific MySqlDbType.
                parameter.DbType = pType
                parameter.Size = pSize
                Return parameter
            Catch ex As Exception
                Throw New InvalidOperationException(Resources.StringTable.GetString218() & ex.Message, ex)
            End Try
        End Function

    End Class

End Namespace
