' Declares the contract a database provider connector fulfils, so callers can work through the
' ADO.NET base types (DbConnection, DbCommand, DbDataAdapter, DbParameter) without naming a
' concrete provider. It also declares enums for the engine kinds and for the kind of statement
' being run. Several members take the calling DataManager as an argument.
Imports System.Data.Common

Namespace OBRIVIA.Data
Public Interface IDataManagerConnector

    ''' <summary>
    ''' Quote characters wrap identifiers. The parameter name prefix and the bind prefix are kept
    ''' apart because a provider may use one form when naming a DbParameter and another inside the
    ''' SQL text.
    ''' </summary>
    ReadOnly Property OpenQuote As String
    ReadOnly Property CloseQuote As String
    ReadOnly Property ParameterNamePrefix As String
    ReadOnly Property ParameterBindPrefix As String

#Region "Basic Transact-SQL"
    Function GetDbConnection(ByVal connectionString As String) As DbConnection
    Function GetDbCommand() As DbCommand
    Function GetDbCommand(ByVal sentence As String, ByVal connection As DbConnection) As DbCommand
    Function GetDbDataAdapter(ByVal sentence As String, ByVal connection As DbConnection) As DbDataAdapter
    Function GetDbParameter() As DbParameter
    Function GetDbParameter(ByVal paramName As String, ByVal paramType As System.Data.DbType, ByVal size As Integer) As DbParameter
    Function GetStandardDbType(ByVal customParamType As Integer) As System.Data.DbType
#End Region

    Function GetTableDefaults(dm As DataManager, TableName As String) As DataTable
    Function GetObjectSchema(dm As DataManager, objectName As String) As DataTable

    Function InsertRowAndReturnIdentity(ByVal dm As DataManager, ByVal tableName As String, ByVal sql As String) As Integer

    Function ConvertFunctionString(datatype As String, datafield As String) As String

    ''' <summary>
    ''' Each statement classifier returns its verdict and can hand back a message through the ByRef
    ''' lerror string, so callers should look at both.
    ''' </summary>
    Function IsSelect(sentence As String, ByRef lerror As String) As Boolean
    Function IsMultiSelect(sentence As String, ByRef lerror As String) As Boolean

    Function IsInsert(sentence As String, ByRef lerror As String) As Boolean
    Function IsUpdate(sentence As String, ByRef lerror As String) As Boolean
    Function IsDelete(sentence As String, ByRef lerror As String) As Boolean

    ''' <summary>
    ''' dt is ByRef so a result table can be handed back to the caller.
    ''' </summary>
    Function TestSql(ByVal dm As DataManager, ByVal SqlSentence As String, Optional ByRef dt As DataTable = Nothing, Optional params As List(Of DbParameter) = Nothing) As Boolean

    Sub DeriveParameters(cmd As DbCommand)
    Function GetStoredResult(cmd As DbCommand) As Boolean
    ''' <summary>
    ''' The two row numbers bound the rows the returned SQL text selects; the method returns text
    ''' and does not run a query.
    ''' </summary>
    Function GetPaginatedSql(ByVal SQLSentence As String, ByVal FromRowNumber As Integer, ByVal ToRowNumber As Integer) As String
    Function DropTable(ByVal dm As DataManager, tableName As String) As Boolean


End Interface
Public Enum eDBType
    SQL         'MS SQL SERVER
    OLEDB       'SqlOleDb.DataBaseManager
    MYSQL       'SqlMySql.DataBaseManager
    ORACLE      'SqlOracle.DataBaseManager
End Enum
''' <summary>
''' OTHER is -1, so READ through DELETE keep the values 0 to 3.
''' </summary>
Public Enum eDBAction
    OTHER = -1
    READ = 0
    INSERT = 1
    UPDATE = 2
    DELETE = 3
End Enum
End Namespace
