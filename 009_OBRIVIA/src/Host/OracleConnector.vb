' Adapts the generic data-manager contract to Oracle through ODP.NET classes. It creates
' connections, commands, adapters and parameters, and it builds Oracle SQL for identity lookup,
' schema discovery, paging, test runs and conditional drops. Every command it creates has its LOB
' and LONG initial fetch sizes set to -1, and the overloads that take text build on the
' parameterless factories so those settings carry over. Methods that take a DataManager send their
' SQL back through it, and most failures are rethrown as InvalidOperationException with a prefixed
' message and the original exception as the inner exception.
Imports OBRIVIA.Data
Imports System.Data.Common
Imports Oracle.ManagedDataAccess.Client
Namespace Host
Friend Class OracleConnector
    Implements IDataManagerConnector
    Public ReadOnly Property ParameterNamePrefix As String Implements IDataManagerConnector.ParameterNamePrefix
        Get
            Return Resources.StringTable.GetString5()
        End Get
    End Property
    Public ReadOnly Property ParameterBindPrefix As String Implements IDataManagerConnector.ParameterBindPrefix
        Get
            Return Resources.StringTable.GetString164()
        End Get
    End Property
    ''' <summary>
    ''' OpenQuote and CloseQuote return the same resource string, so identifiers are wrapped in one
    ''' symmetric delimiter, as GetObjectSchema does.
    ''' </summary>
    Public ReadOnly Property OpenQuote As String Implements IDataManagerConnector.OpenQuote
        Get
            Return Resources.StringTable.GetString165()
        End Get
    End Property
    Public ReadOnly Property CloseQuote As String Implements IDataManagerConnector.CloseQuote
        Get
            Return Resources.StringTable.GetString165()
        End Get
    End Property
    ''' <summary>
    ''' OracleCommandBuilder fills Command.Parameters from server metadata, so Command must already
    ''' carry its connection and CommandText.
    ''' </summary>
    Public Sub DeriveParameters(Command As DbCommand) Implements IDataManagerConnector.DeriveParameters
        OracleCommandBuilder.DeriveParameters(Command)
    End Sub
    Public Function GetDbCommand() As DbCommand Implements IDataManagerConnector.GetDbCommand
        Try
            Dim cmd As New OracleCommand
            ' The value -1 tells ODP.NET to return whole LOB and LONG values with the first fetch
            ' instead of only a prefix, so readers get complete values.
            cmd.InitialLOBFetchSize = -1
            cmd.InitialLONGFetchSize = -1
            Return cmd
        Catch ex As Exception
            Throw New InvalidOperationException(Resources.StringTable.GetString166() + ex.Message, ex)
        End Try

    End Function
    Public Function GetDbCommand(Command As String, Connection As DbConnection) As DbCommand Implements IDataManagerConnector.GetDbCommand
        Try
            ' Going through the parameterless overload applies the fetch sizes. An exception from
            ' it is already wrapped, and it gets wrapped again here, so its message carries the
            ' prefix twice.
            Dim cmd As DbCommand = GetDbCommand()
            cmd.CommandText = Command
            cmd.Connection = Connection
            Return cmd
        Catch ex As Exception
            Throw New InvalidOperationException(Resources.StringTable.GetString166() + ex.Message, ex)
        End Try
    End Function
    Public Function GetDbDataAdapter(Command As String, Connection As DbConnection) As DbDataAdapter Implements IDataManagerConnector.GetDbDataAdapter
        Try
            Dim Adapter As New OracleDataAdapter(Command, Connection)
            ' The string-and-connection constructor sets SelectCommand, and this block gives that
            ' command the same -1 fetch sizes as GetDbCommand.
            If Adapter.SelectCommand IsNot Nothing Then
                Adapter.SelectCommand.InitialLONGFetchSize = -1
                Adapter.SelectCommand.InitialLOBFetchSize = -1
            End If
            Return Adapter
        Catch ex As Exception
            Throw New InvalidOperationException(Resources.StringTable.GetString166() + ex.Message, ex)
        End Try
    End Function
    Public Function GetDbConnection(ConnectionString As String) As DbConnection Implements IDataManagerConnector.GetDbConnection
        Try
            ' The connection is returned unopened, so an unreachable server only fails later, when
            ' the caller opens it.
            Return New OracleConnection(ConnectionString)
        Catch ex As Exception
            Throw New InvalidOperationException(Resources.StringTable.GetString167() + ex.Message, ex)
        End Try
    End Function
    Public Function GetStandardDbType(DbType As Integer) As System.Data.DbType Implements IDataManagerConnector.GetStandardDbType
        ' A throwaway OracleParameter serves as a lookup: assigning the provider type number to
        ' OracleDbType makes ODP.NET set the matching generic DbType, which is then read back.
        Return New OracleParameter() With {.OracleDbType = DbType}.DbType
    End Function
    Public Function InsertRowAndReturnIdentity(DataManager As DataManager, TableName As String, Insert As String) As Integer Implements IDataManagerConnector.InsertRowAndReturnIdentity
        Try
            DataManager.ExecuteSqlWithError(Insert)
            ' After the insert, two more queries find the identity. The first is built around
            ' TableName, and its text result has one substring replaced by the same string
            ' ParameterNamePrefix returns.
            Dim sql As String = Resources.StringTable.GetString168() & TableName & Resources.StringTable.GetString169()
            Dim labelid As String = CStr(DataManager.GetValue(sql)).Replace(Resources.StringTable.GetString170(), Resources.StringTable.GetString5())
            ' The result of that first query is spliced into a second query. Its Object result
            ' converts to Integer implicitly: Nothing becomes 0, while DBNull or a non-numeric
            ' value throws and ends in the wrapped exception below.
            Return DataManager.GetValue(Resources.StringTable.GetString171() & labelid & Resources.StringTable.GetString172())

        Catch ex As Exception
            Throw New InvalidOperationException(Resources.StringTable.GetString173() & ex.Message, ex)
        End Try
    End Function
    Public Function GetTableDefaults(DataManager As DataManager, TableName As String) As DataTable Implements IDataManagerConnector.GetTableDefaults
        ' TableName goes into the SQL as given, without QuoteName, so the caller must pass it in
        ' the form the query expects.
        Return DataManager.DataTable(Resources.StringTable.GetString174() & TableName & Resources.StringTable.GetString175())
    End Function

    Public Function GetObjectSchema(DataManager As DataManager, ObjectName As String) As DataTable Implements IDataManagerConnector.GetObjectSchema
        Try
            Dim resultado As DataTable = Nothing
            Dim identifier As String = OpenQuote & ObjectName & CloseQuote
            Dim SQL As String = ""
            ' The current time, formatted with a resource pattern, is the second format argument
            ' next to ObjectName, so the generated SQL differs on every call.
            Dim ls_where As String = DateTime.Now.ToString(Resources.StringTable.GetString176())
            SQL = String.Format(Resources.StringTable.GetString177(), ObjectName, ls_where)
            ' SchemaOnly returns column metadata without fetching rows, and KeyInfo adds key
            ' details. GetSchemaTable then yields one row per column of the object.
            Using lr_result = GetDbCommand(SQL, DataManager.OpenConnection(True)).ExecuteReader(CommandBehavior.SchemaOnly Or CommandBehavior.KeyInfo)
                resultado = lr_result.GetSchemaTable
                lr_result.Close()
            End Using

            ' Two more queries list the object's primary-key and unique-key columns. Each result
            ' is wrapped in a DataView only so its rows can be enumerated.
            Dim lo_PKs As DataView = New DataView(DataManager.DataTable(Resources.StringTable.GetString178() & ObjectName & Resources.StringTable.GetString179()))
            Dim lo_UKs As DataView = New DataView(DataManager.DataTable(Resources.StringTable.GetString178() & ObjectName & Resources.StringTable.GetString180()))
            ' The flag column is added and filled only when the provider's schema table lacks it,
            ' so any values the provider already supplied stay untouched.
            If Not resultado.Columns.Contains(Resources.StringTable.GetString181()) Then
                resultado.Columns.Add(Resources.StringTable.GetString181(), GetType(Boolean))
                For Each c As DataRow In resultado.Rows
                    c.Item(Resources.StringTable.GetString181()) = False
                    For Each d As DataRowView In lo_PKs
                        ' Names are compared in lowercase, so case differences don't prevent a
                        ' match, and Exit For stops at the first matching key row. Every schema
                        ' row scans the key list, so the cost grows with the number of columns
                        ' times the number of keys.
                        If d.Item(Resources.StringTable.GetString182()).ToString.ToLower.Equals(c.Item(Resources.StringTable.GetString183()).ToString.ToLower) Then
                            c.Item(Resources.StringTable.GetString181()) = True
                            Exit For
                        End If
                    Next
                Next
            End If
            ' This repeats the marking above against the unique-key list, reading the same
            ' key-name column and comparing it with the same schema column.
            If Not resultado.Columns.Contains(Resources.StringTable.GetString184()) Then
                resultado.Columns.Add(Resources.StringTable.GetString184(), GetType(Boolean))
                For Each c As DataRow In resultado.Rows
                    c.Item(Resources.StringTable.GetString184()) = False
                    For Each d As DataRowView In lo_UKs
                        If d.Item(Resources.StringTable.GetString182()).ToString.ToLower.Equals(c.Item(Resources.StringTable.GetString183()).ToString.ToLower) Then
                            c.Item(Resources.StringTable.GetString184()) = True
                            Exit For
                        End If
                    Next
                Next
            End If
            Return resultado
        Catch ex As Exception
            Throw New InvalidOperationException(Resources.StringTable.GetString185() & ex.Message, ex)
        End Try
    End Function

    Public Function ConvertFunctionString(DataType As String, DataField As String) As String Implements IDataManagerConnector.ConvertFunctionString
        ' For DataField X and DataType Y, the result is the three resource fragments interleaved
        ' with X and then Y.
        Return Resources.StringTable.GetString186() & DataField & Resources.StringTable.GetString4() & DataType & Resources.StringTable.GetString11()
    End Function
    ''' <summary>
    ''' Returns True for any SQL without inspecting it and never sets ErrorDescription;
    ''' IsMultiSelect, IsInsert, IsUpdate and IsDelete below behave the same way.
    ''' </summary>
    Public Function IsSelect(SQL As String, ByRef ErrorDescription As String) As Boolean Implements IDataManagerConnector.IsSelect
        Return True
    End Function
    Public Function IsMultiSelect(SQL As String, ByRef ErrorDescription As String) As Boolean Implements IDataManagerConnector.IsMultiSelect
        Return True
    End Function
    Public Function IsInsert(SQL As String, ByRef ErrorDescription As String) As Boolean Implements IDataManagerConnector.IsInsert
        Return True
    End Function
    Public Function IsUpdate(SQL As String, ByRef ErrorDescription As String) As Boolean Implements IDataManagerConnector.IsUpdate
        Return True
    End Function
    Public Function IsDelete(SQL As String, ByRef ErrorDescription As String) As Boolean Implements IDataManagerConnector.IsDelete
        Return True
    End Function
    Public Function TestSql(DataManager As DataManager, SQL As String, Optional ByRef ds As DataTable = Nothing, Optional Params As List(Of DbParameter) = Nothing) As Boolean Implements IDataManagerConnector.TestSql
        Try
            ' The caller's SQL is embedded between two resource fragments. Any parameters are
            ' attached as they are, so their names must match the placeholders in SQL.
            Dim cmd As DbCommand = GetDbCommand(Resources.StringTable.GetString187() & SQL & Resources.StringTable.GetString188(), DataManager.OpenConnection(True))
            If Params IsNot Nothing Then
                cmd.Parameters.AddRange(Params.ToArray)
            End If
            Using lr_reader = cmd.ExecuteReader
                ' ds is ByRef and is replaced by a new table holding every returned row,
                ' discarding whatever the caller passed in.
                ds = New DataTable
                ds.Load(lr_reader)
                lr_reader.Close()
            End Using
            ' Success returns True and any failure throws, so this method never returns False.
            Return True
        Catch ex As Exception
            Throw New InvalidOperationException(Resources.StringTable.GetString189() & ex.Message, ex)
        End Try
    End Function

    Public Function GetStoredResult(cmd As DbCommand) As Boolean Implements IDataManagerConnector.GetStoredResult
        ' Returns True for any command without touching it.
        Return True
    End Function
    Public Function GetPaginatedSql(Sql As String, PageNumber As Integer, PageSize As Integer) As String Implements IDataManagerConnector.GetPaginatedSql
        '-- forzar el rango de las filas
        Dim ls_result As String = Sql
        ' This is a substring test on the lowercased SQL, so a match anywhere, even inside a
        ' subquery, skips the appended default.
        If Not (ls_result.ToLower.Contains(Resources.StringTable.GetString71())) Then 'Order by  OBLIGATORIO PARA UTILIZAR ROW_NUMBER
            ls_result += Resources.StringTable.GetString190()
        End If
        ' PageNumber and PageSize are inserted as plain numbers between resource fragments; for
        ' example, page 3 of size 20 puts "3" and "20" at those positions. Neither value is
        ' range-checked, so zero or negative values pass through.
        ls_result += Resources.StringTable.GetString191() & CStr(PageNumber) & Resources.StringTable.GetString192() & CStr(PageSize) & Resources.StringTable.GetString193()
        Return ls_result
    End Function
    Public Function DropTable(DataManager As DataManager, TableName As String) As Boolean Implements IDataManagerConnector.DropTable
        Try
            Dim sql As String

            sql = Resources.StringTable.GetString194()
            ' The existence query receives TableName unquoted, while the statement below uses
            ' DataManager.QuoteName, so the two queries may see the name differently.
            sql = String.Format(sql, TableName)
            Dim ls_res As Object = DataManager.GetValue(sql)
            ' The second statement runs only when the lookup returns a non-null, non-empty value.
            ' Otherwise nothing runs, and True is still returned.
            If ls_res IsNot Nothing AndAlso Not ls_res.Equals(DBNull.Value) AndAlso ls_res.ToString.Length > 0 Then
                sql = String.Format(Resources.StringTable.GetString195(), DataManager.QuoteName(TableName))
                DataManager.ExecuteSql(sql)
            End If

            Return True
        Catch ex As Exception
            Throw New InvalidOperationException(Resources.StringTable.GetString196() & ex.Message, ex)
        End Try
    End Function

    Public Function GetDbParameter() As DbParameter Implements IDataManagerConnector.GetDbParameter
        Return New OracleParameter
    End Function

    Public Function GetDbParameter(ParameterName As String, DbType As DbType, Size As Integer) As DbParameter Implements IDataManagerConnector.GetDbParameter
        Try
            ' Building on the parameterless overload makes the result an OracleParameter, and
            ' setting DbType lets ODP.NET choose the matching OracleDbType.
            Dim param As DbParameter = GetDbParameter()
            param.ParameterName = ParameterName
            param.DbType = DbType
            param.Size = Size
            Return param
        Catch ex As Exception
            Throw New InvalidOperationException(Resources.StringTable.GetString197() & ex.Message, ex)
        End Try
    End Function

End Class
End Namespace
