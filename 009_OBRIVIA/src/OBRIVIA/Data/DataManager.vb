' Wraps one connection string and engine type, and turns SQL text and stored-procedure names into
' commands, readers, adapters, DataSets and DataTables. Engine-specific work goes to the
' IDataManagerConnector that InitializeConnector picks. OpenConnection governs connection
' lifetime: during a transaction or with KeepOpen one shared connection is reused, otherwise every
' call replaces it with a new one that the calling method disposes when done. Many methods record
' failures in _lastError, shaped by _processError, and some also rethrow; engine info messages
' arrive through ErrorMessage. Option Compare Text makes plain = string comparisons here ignore
' case.
Option Compare Text

Imports System.Text
Imports System.Configuration
Imports MySql.Data.MySqlClient
Imports Oracle.ManagedDataAccess.Client
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.Cryptography
Imports OBRIVIA.Utilities.SQL
Imports Resources

Namespace OBRIVIA.Data

    ''' <summary>Clase que gestiona la conexi&#243;n con las bases de datos, del tipo que sean.</summary>
    Public Class DataManager
        Inherits MarshalByRefObject

#Region " Variables Privadas "

        ''' <summary>Tipo de base de datos.</summary>
        Private _DBType As eDBType
        ''' <summary>Cadena de conexi&#243;n</summary>
        Private _cnString As String
        ''' <summary>Adaptador creado en la llamada m&#225;s reciente.</summary>
        Private _adoDataAdapter As Common.DataAdapter
        ''' <summary>
        ''' When True, _createDataset calls FillSchema on the loaded table after Fill, adding key
        ''' and column constraint information from the source; a failure there is stored in
        ''' _lastError but the DataSet is still returned.
        ''' </summary>
        Private _blFillSchema As Boolean
        ''' <summary>
        ''' Set only after BeginTransaction succeeds, and cleared by CommitTrans or RollbackTrans.
        ''' While True, OpenConnection returns the shared connection, every command builder here
        ''' attaches _adoTrans, and the Finally blocks skip disposing the connection.
        ''' </summary>
        Private _blInTrans As Boolean
        ''' <summary>Transacci&#243;n</summary>
        Private _adoTrans As Common.DbTransaction
        ''' <summary>Conexion a base de datos</summary>
        Private _adoconObj As Common.DbConnection
        ''' <summary>
        ''' Zero leaves each command at its provider default timeout; any other value is copied as
        ''' CommandTimeout onto every command and adapter command this class builds.
        ''' </summary>
        Private _Timeout As Integer
        ''' <summary>
        ''' When True the shared connection outlives each call: Finally blocks do not dispose it,
        ''' readers are opened without CloseConnection, and OpenConnection hands back the same
        ''' object instead of a new one.
        ''' </summary>
        Private _keepOpen As Boolean
        ''' <summary>
        ''' Statements that OnConnectionStateChange runs on every connection this class creates,
        ''' each time it reaches the Open state; Nothing means no statements are run.
        ''' </summary>
        Private _sqlsentenceList As ArrayList

#End Region
        ''' <summary>Error</summary>
        Friend _lastError As Exception
        ''' <summary>
        ''' Set by OnSqlInfoMessage, OnMySqlInfoMessage and OnOracleInfoMessage from engine
        ''' messages, a later message overwriting an earlier one. The stored-procedure runners clear
        ''' it after building their command and turn a non-blank value into _lastError after
        ''' running; _executeDataReader and _processError fold it into the exceptions they raise.
        ''' </summary>
        Public ErrorMessage As String

        ''' <summary>
        ''' Engine helper created by InitializeConnector from _DBType. Quoting, command and
        ''' parameter creation, paging SQL and procedure result checks all go through it, so it must
        ''' be set before any of those calls.
        ''' </summary>
        Public _connector As IDataManagerConnector

#Region " Constructores de clase "

        ''' <summary>
        ''' Leaves every field at its default, including _connector as Nothing, so calls that reach
        ''' the connector fail until a caller assigns the public _connector field; setting Type
        ''' afterwards does not create one.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>Constructor alternativo, que crearia un objeto DataManager en base a las propiedades del web config.</summary>
        ''' <param name="ConnectionName">Nombre de la cadena de conexi&#243;n.</param>
        ''' <example>Dim newDataManag as new DataManager("Clientes")</example>
        Public Sub New(ByVal ConnectionName As String, Optional ByVal aKeepOpen As Boolean = False,
                       Optional ByVal SqlSentenceInstructions As ArrayList = Nothing)
            MyBase.New()
            ' The indexer returns Nothing for a name missing from the configuration, so an unknown
            ' ConnectionName ends in a NullReferenceException here and no instance is created.
            _cnString = ConfigurationManager.ConnectionStrings(ConnectionName).ConnectionString
            ' GetDBType maps the provider name to an engine; a blank provider name gives SQL.
            _DBType = GetDBType(ConfigurationManager.ConnectionStrings(ConnectionName).ProviderName)
            _keepOpen = aKeepOpen
            _sqlsentenceList = SqlSentenceInstructions
            ' Must follow the assignment of _DBType, because the connector is chosen from it; an
            ' OLEDB provider makes this throw ArgumentException.
            InitializeConnector()
        End Sub

        ''' <summary>Constructor alternativo, que crearia un objeto DataManager en base a un objeto UserConnection.</summary>
        ''' <param name="UserConnection">UserConnection de donde obtener los datos de configuraci&#243;n</param>
        ''' <example>Dim newDataManag as new DataManager(me.UserConnection)</example>
        Public Sub New(ByVal UserConnection As UserConnection)
            MyBase.New()
            ' Takes the engine and the per-connection SQL statements from the UserConnection, and
            ' leaves KeepOpen False and Timeout zero.
            _cnString = UserConnection.ConnString
            _DBType = UserConnection.DBType
            _sqlsentenceList = UserConnection.SQLContext
            InitializeConnector()
        End Sub

        ''' <summary>Constructor mas completo del DataManager.</summary>
        ''' <param name="aConnectString">Cadena de Conexi&#243;n.</param>
        ''' <param name="aDBType">eDBType con el tipo de Base de Datos a la que se va a conectar.</param>
        ''' <param name="aKeepOpen">Indica si se desea mantener la conexi&#243;n abierta.</param>
        Public Sub New(ByVal aConnectString As String, ByVal aDBType As eDBType, ByVal aKeepOpen As Boolean, SqlSentenceInstructions As ArrayList)
            MyBase.New()
            _cnString = aConnectString
            _DBType = aDBType
            _keepOpen = aKeepOpen
            _sqlsentenceList = SqlSentenceInstructions
            InitializeConnector()
        End Sub

        ''' <summary>Constructor que acepta cadena de conexion y el tipo de motor de Base de Datos.</summary>
        ''' <example>Dim newDataManag as new DataManager(strConeccion, eDBType.SQL)</example>
        Public Sub New(ByVal aConnectString As String, ByVal aDBType As eDBType)
            ' With this overload KeepOpen stays False, Timeout zero and SQLInstructions Nothing.
            MyBase.New()
            _cnString = aConnectString
            _DBType = aDBType
            InitializeConnector()
        End Sub

        ''' <summary>
        ''' Same as the two-argument overload, but also sets the command timeout; zero keeps the
        ''' provider default.
        ''' </summary>
        Public Sub New(ByVal aConnectString As String, ByVal aDBType As eDBType, ByVal aTimeout As Integer)
            MyBase.New()
            _cnString = aConnectString
            _DBType = aDBType
            _Timeout = aTimeout
            InitializeConnector()
        End Sub

#End Region

#Region " Propiedades "

        ''' <summary>Cadena de conexi&#243;n</summary>
        ''' <returns>String con la cadena de conexi&#243;n</returns>
        Public Property ConnectString() As String
            Get
                Return _cnString
            End Get
            Set(ByVal Value As String)
                ' Only connections created afterwards use the new value, since CreateConnection
                ' reads _cnString when it builds a connection; a shared connection already held
                ' under KeepOpen or a transaction keeps the old one.
                _cnString = Value
            End Set
        End Property

        ''' <summary>Tipo de base de datos.</summary>
        Public Property Type() As eDBType
            Get
                Return _DBType
            End Get
            Set(ByVal Value As eDBType)
                ' Changes _DBType only. _connector remains the helper chosen at construction,
                ' while CreateConnection, CreateTable and XmlReader branch on the new value.
                _DBType = Value
            End Set
        End Property

        ''' <summary>Mantiene la conexi&#243;n abierta para poder realizar varias instrucciones</summary>
        ''' <returns>Boolean</returns>
        Public Property KeepOpen() As Boolean
            Get
                Return _keepOpen
            End Get
            Set(ByVal Value As Boolean)
                ' Switching to False does not close the shared connection at once; the next
                ' OpenConnection call outside a transaction closes and disposes it and creates a
                ' new one.
                _keepOpen = Value
            End Set
        End Property

        ''' <summary>Indica si se deben traducir las referencias a conexiones enlazadas en las consultas.</summary>
        ''' <returns>Boolean</returns>
        Public Property ParseLinkedServers() As Boolean = True

        ''' <summary>Tiempo de Espera para consultas y comandos sql enviados a la base de datos.</summary>
        Public Property Timeout() As Integer
            Get
                Return _Timeout
            End Get
            Set(ByVal Value As Integer)
                _Timeout = Value
            End Set
        End Property

        ''' <summary>El Adaptador creado en la llamada mas reciente al m&#233;todo DataAdapter.</summary>
        Public ReadOnly Property CurrentDataAdapter() As Common.DataAdapter
            Get
                ' Set only by DataAdapter, which _createDataset and _getRowNumberPaginatedSql also
                ' call. After a DataSet or DataTable call it refers to the adapter that
                ' _createDataset has already disposed.
                Return _adoDataAdapter
            End Get
        End Property

        ''' <summary>Ultimo Error Producido o Nothing</summary>
        Public ReadOnly Property LastException() As Exception
            Get
                Return _lastError
            End Get
        End Property

        ''' <summary>Indica si se van a cargar los esquemas</summary>
        ''' <returns>Boolean</returns>
        Public Property FillSchema() As Boolean
            Get
                Return _blFillSchema
            End Get
            Set(ByVal Value As Boolean)
                _blFillSchema = Value
            End Set
        End Property

        ''' <summary>Instrucciones SQL que se ejecutan cada vez que se abre una conexi&#243;n.</summary>
        Public Property SQLInstructions() As ArrayList
            Get
                Return _sqlsentenceList
            End Get
            Set(ByVal value As ArrayList)
                _sqlsentenceList = value
            End Set
        End Property

        ''' <summary>
        ''' True from a successful BeginTrans until the next CommitTrans or RollbackTrans. The
        ''' public methods read it to decide whether to open and dispose connections themselves.
        ''' </summary>
        Public ReadOnly Property InTrans() As Boolean
            Get
                Return _blInTrans
            End Get
        End Property

        ''' <summary>Transacci&#243;n actual en curso o Nothing.</summary>
        Public ReadOnly Property Trans() As Common.DbTransaction
            Get
                Return _adoTrans
            End Get
        End Property

#End Region

#Region "Campos"

        ''' <summary>
        ''' Builds the table definition from StringTable fragments, the quoted table name and each
        ''' field's Description, adds a key clause for fields marked Key, and runs it through
        ''' ExecuteSql. True means ExecuteSql left LastException empty; any other failure lands in
        ''' _lastError and gives False.
        ''' </summary>
        Public Function CreateTable(tableName As String, ByVal fields As FieldSettingsCollection) As Boolean
            Dim result As Boolean
            Try
                ' A Nothing or empty collection is refused before any SQL is built; the Catch
                ' below turns this into False with the error in _lastError.
                If fields Is Nothing OrElse fields.Count = 0 Then Throw New ArgumentException(StringTable.GetString1())

                Dim sqCrear As New StringBuilder, sqPk As New StringBuilder
                sqCrear.Append(StringTable.GetString2() & QuoteName(tableName) & StringTable.GetString3())

                For i As Integer = 0 To fields.Count - 1
                    ' Columns appear in the order in which fields.Values enumerates them.
                    Dim field As FieldSettings = fields.Values.ElementAt(i)
                    Dim nombre As String = field.Description()
                    ' Each key field adds its quoted name followed by the GetString4 separator.
                    ' sqPk therefore ends with a trailing separator, which the Substring further
                    ' down removes by dropping the last character.
                    If field.Key Then sqPk.Append(QuoteName(field.FieldName) & StringTable.GetString4())

                    ' A separator follows every column except the last, and also follows the last
                    ' when a key clause comes after it. Example: three fields with none marked Key
                    ' get separators after the first two only; with one Key field, all three get
                    ' one.
                    If (i < fields.Count - 1 OrElse sqPk.Length > 0) Then nombre &= StringTable.GetString4()
                    sqCrear.Append(nombre)
                Next

                If sqPk.Length > 0 Then
                    ' The constraint text differs by engine: Oracle takes GetString5 as pkCon,
                    ' every other engine GetString6. The constraint name itself is GetString8
                    ' joined to the unquoted tableName, between the connector's quote characters.
                    Dim pkCon As String = StringTable.GetString5()
                    If _DBType <> eDBType.ORACLE Then pkCon = StringTable.GetString6()
                    sqCrear.Append(StringTable.GetString7() & OpenQuote & StringTable.GetString8() & tableName & CloseQuote &
                                   StringTable.GetString9() & pkCon & StringTable.GetString10() & sqPk.ToString.Substring(0, sqPk.Length - 1) &
                                   StringTable.GetString11())
                End If

                sqCrear.Append(StringTable.GetString11())

                ExecuteSql(sqCrear.ToString)
                ' ExecuteSql catches its own errors, resets _lastError at its start and returns 0
                ' on failure, so success is read from LastException rather than from the row
                ' count.
                result = (LastException Is Nothing)
            Catch ex As Exception
                _lastError = New Exception(StringTable.GetString12() & ex.Message, ex)
                result = False
            End Try
            Return result
        End Function

        Public Function DropTable(ByVal tableName As String) As Boolean
            Dim result As Boolean
            Try
                ' Cleared first so the outcome can be told apart. A connector failure that throws
                ' is wrapped with the GetString13 prefix, while a plain False from the connector
                ' leaves LastException empty.
                _lastError = Nothing
                result = _connector.DropTable(Me, tableName)
            Catch ex As Exception
                _lastError = New Exception(StringTable.GetString13() & ex.Message, ex)
                result = False
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Returns the identity value that the connector reports for the inserted row, or -1 on
        ''' failure with the cause in LastException.
        ''' </summary>
        Public Function InsertRowAndReturnIdentity(tableName As String, sql As String) As Integer
            Dim result As Integer
            Try
                _lastError = Nothing
                result = _connector.InsertRowAndReturnIdentity(Me, tableName, sql)
                ' The connector may report failure by setting the Friend _lastError rather than by
                ' throwing. Rethrowing it here sends both cases through the same Catch, which
                ' wraps the error and returns -1.
                If _lastError IsNot Nothing Then Throw _lastError
            Catch ex As Exception
                _lastError = New Exception(ex.Message, ex)
                result = -1
            End Try
            Return result
        End Function

        Public Function AddColumnToTable(ByVal [field] As FieldSettings) As Boolean
            Dim result As Boolean
            Try
                ' The statement starts from GetString5, then the GetString14 and GetString15
                ' fragments around the quoted table name, then the field's Description. As in
                ' CreateTable, success is read from LastException after ExecuteSql.
                Dim cadena As String = StringTable.GetString5()
                cadena &= StringTable.GetString14() & QuoteName([field].TableName) & StringTable.GetString15() & [field].Description()

                ExecuteSql(cadena)
                result = (LastException Is Nothing)
            Catch ex As Exception
                _lastError = New Exception(StringTable.GetString12() & ex.Message, ex)
                result = False
            End Try
            Return result
        End Function

#End Region

#Region " Funciones Est&#225;ticas y especiales "

        ''' <summary>Devuelve el tipo de base de datos a partir del nombre del proveedor.</summary>
        Public Shared Function GetDBType(ByVal ProviderName As String) As eDBType
            ' The provider name is lower-cased and tested for three StringTable fragments in turn,
            ' and the first hit wins, so a name containing both the GetString16 and GetString17
            ' fragments maps to SQL. Anything unmatched becomes OLEDB, which InitializeConnector
            ' then rejects.
            If Util.IsBlank(ProviderName) OrElse ProviderName.ToLower().Contains(StringTable.GetString16()) Then Return eDBType.SQL
            If ProviderName.ToLower().Contains(StringTable.GetString17()) Then Return eDBType.MYSQL
            If ProviderName.ToLower().Contains(StringTable.GetString18()) Then Return eDBType.ORACLE
            Return eDBType.OLEDB
        End Function

        ''' <summary>
        ''' The quote characters come from the connector, so these properties need _connector to be
        ''' set.
        ''' </summary>
        Public ReadOnly Property OpenQuote As String
            Get
                Return _connector.OpenQuote
            End Get
        End Property

        Public ReadOnly Property CloseQuote As String
            Get
                Return _connector.CloseQuote
            End Get
        End Property

        Public Function QuoteName(fieldName As String) As String
            Return OpenQuote & fieldName & CloseQuote
        End Function

        ''' <summary>
        ''' Quotes the table and the field separately and joins them with GetString19.
        ''' </summary>
        Public Function QuoteName(tableName As String, fieldName As String) As String
            Return OpenQuote & tableName & CloseQuote & StringTable.GetString19() & OpenQuote & fieldName & CloseQuote
        End Function

        ''' <summary>
        ''' Qualifies a table name, optionally with a schema and with a reference to another
        ''' configured connection.
        ''' </summary>
        Public Function QuoteName(tableName As String, schema As String, ConnectionStringId As String) As String
            Dim connstrmain As Object = Nothing
            ' Looks up the configuration name whose connection string equals the current
            ' ConnectString, ignoring case. If several match, the last one wins; if none match, no
            ' connection prefix is added below.
            For Each laConn As ConnectionStringSettings In ConfigurationManager.ConnectionStrings
                If laConn.ConnectionString.ToLower() = ConnectString.ToLower() Then connstrmain = laConn.Name
            Next

            Dim sql As String = StringTable.GetString5()
            ' A connection prefix is added only when the current connection was found in
            ' configuration and ConnectionStringId names a different one; under Option Compare
            ' Text that comparison ignores case. The prefix begins with GetString20, the same
            ' fragment that _translateLinkedServer and _parseParams test for, so they can rewrite
            ' it later.
            If Not Util.IsBlank(connstrmain) AndAlso Not Util.IsBlank(ConnectionStringId) AndAlso (Not connstrmain.ToString() = ConnectionStringId) Then sql = StringTable.GetString20() & ConnectionStringId & StringTable.GetString21()
            ' A blank schema is left out, giving only the quoted table name after any prefix.
            If Not Util.IsBlank(schema) Then sql &= OpenQuote & schema & CloseQuote & StringTable.GetString19()
            Return sql & OpenQuote & tableName & CloseQuote
        End Function

        Public Function QuoteName(tableName As String, fieldName As String, schema As String, ConnectionStringId As String) As String
            Dim connstrmain As Object = Nothing
            For Each laConn As ConnectionStringSettings In ConfigurationManager.ConnectionStrings
                If laConn.ConnectionString.ToLower() = ConnectString.ToLower() Then connstrmain = laConn.Name
            Next

            Dim sql As String = StringTable.GetString5()
            If Not Util.IsBlank(connstrmain) AndAlso Not Util.IsBlank(ConnectionStringId) AndAlso (Not connstrmain.ToString() = ConnectionStringId) Then sql = StringTable.GetString20() & ConnectionStringId & StringTable.GetString21()
            If Not Util.IsBlank(schema) Then
                ' A schema equal to GetString22, ignoring case, is dropped unless a connection
                ' prefix was added; with a prefix it is kept, so the qualified name stays
                ' complete.
                If Not schema.ToLower() = StringTable.GetString22() OrElse Not Util.IsBlank(sql) Then sql &= OpenQuote & schema & CloseQuote & StringTable.GetString19()
            End If

            Return sql & OpenQuote & tableName & CloseQuote & StringTable.GetString19() & OpenQuote & fieldName & CloseQuote
        End Function

        Public Function ConvertFunctionString(datatype As String, datafield As String) As String
            Return _connector.ConvertFunctionString(datatype, datafield)
        End Function

#End Region

#Region " Procedimientos P&#250;blicos "

        ''' <summary>
        ''' Closes the shared connection if one exists, without disposing it or changing the
        ''' transaction state; an error is kept in _lastError rather than thrown.
        ''' </summary>
        Public Sub Close()
            Try
                If Not _adoconObj Is Nothing Then _adoconObj.Close()
            Catch ex As Exception
                _lastError = ex
            End Try
        End Sub

        Public Function GetTableDefaults(TableName As String) As DataTable
            Return _connector.GetTableDefaults(Me, TableName)
        End Function

        Public Function GetStandardDbType(customParamType As Integer) As DbType
            Return _connector.GetStandardDbType(customParamType)
        End Function

        ''' <summary>
        ''' Returns Nothing when the connector throws, with the exception in LastException exactly
        ''' as caught, not passed through _processError.
        ''' </summary>
        Public Function GetObjectSchema(objectName As String) As DataTable
            Try
                Return _connector.GetObjectSchema(Me, objectName)
            Catch ex As Exception
                _lastError = ex
            End Try
            Return Nothing
        End Function

        ''' <summary>Comprueba que es posible la conexion.</summary>
        ''' <returns>Boolean</returns>
        Public Function canConnect() As Boolean
            ' Returns True once a connection opens. No statement of its own is run, but the open
            ' triggers OnConnectionStateChange, so a failing SQLInstructions entry makes this
            ' return False.
            Dim adoCmdObj As Common.DbCommand = _connector.GetDbCommand()
            Try
                ' Outside a transaction and KeepOpen, this gives a new, closed connection and
                ' disposes the previous shared one. Inside them, it gives the shared one, which
                ' may be open already and stays open.
                adoCmdObj.Connection = OpenConnection(False)
                If adoCmdObj.Connection.State = ConnectionState.Closed Then adoCmdObj.Connection.Open()
                Return True
            Catch ex As Exception
                _lastError = ex
                Return False
            Finally
                ' Only a per-call connection is closed here; the shared one used by a transaction
                ' or KeepOpen is left open for later calls.
                If adoCmdObj.Connection IsNot Nothing AndAlso Not InTrans AndAlso Not KeepOpen Then adoCmdObj.Connection.Close()
                adoCmdObj.Dispose()
            End Try
        End Function

        Public Function ChangePassword(ByVal newPassword As String) As Boolean
            Try
                ' Uses the SqlClient static call whatever _DBType is, and passes _cnString as
                ' stored, without the decryption that CreateConnection applies.
                SqlClient.SqlConnection.ChangePassword(_cnString, newPassword)
                Return True
            Catch ex As Exception
                _lastError = ex
            End Try
            Return False
        End Function

        ''' <summary>Inicia una transacci&#243;n sobre la conexi&#243;n definida.
        ''' <example>Dim myDataManag As New DataManager
        ''' <br/>...
        ''' <br/>myDataManag.BeginTrans 'Iniciamos una transaccion
        ''' <br/>myDataManag.CommitTrans 'Confirmar la transacci&#243;n</example>
        ''' </summary>
        Public Sub BeginTrans()
            Try
                ' A second BeginTrans while one is active is refused; the Catch below wraps every
                ' failure in a LocalizedException with GetString24.
                If _blInTrans Then Throw New LocalizedException(StringTable.GetString23(), LocalizedException.SeverityTypes.Error)

                ' _blInTrans is still False here. Without KeepOpen, OpenConnection disposes any
                ' earlier connection and creates and opens a new one; with KeepOpen it reuses and
                ' opens the existing one. Because the flag is set only after BeginTransaction
                ' succeeds, later calls get this same connection.
                OpenConnection(True)
                _adoTrans = _adoconObj.BeginTransaction()
                _blInTrans = True
            Catch ex As Exception
                _blInTrans = False
                Throw New LocalizedException(ex, StringTable.GetString24(), LocalizedException.SeverityTypes.Error)
            End Try
        End Sub

        ''' <summary>Deshace una transacci&#243;n previamente iniciada.
        ''' <example>Dim myDataManag As New DataManager
        ''' <br/>...
        ''' <br/>myDataManag.BeginTrans 'Iniciamos una transaccion
        ''' <br/>myDataManag.RollBackTrans 'Deshacer la transacci&#243;n</example>
        ''' </summary>
        Public Sub RollbackTrans()
            Try
                ' The Finally clears the transaction and, unless KeepOpen is set, disposes the
                ' connection even when Rollback fails or no transaction was active, so the object
                ' returns to per-call connections afterwards.
                If Not _blInTrans Then Throw New LocalizedException(StringTable.GetString25(), LocalizedException.SeverityTypes.Error)
                _adoTrans.Rollback()
            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString26(), LocalizedException.SeverityTypes.Error)
            Finally
                _adoTrans = Nothing
                _blInTrans = False
                If _keepOpen = False AndAlso _adoconObj IsNot Nothing Then _adoconObj.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Hace permanentes todos los cambios realizados sobre la BBDD
        ''' desde el comienzo de la transacci&#243;n.
        ''' </summary>
        Public Sub CommitTrans()
            Try
                If Not _blInTrans Then Throw New LocalizedException(StringTable.GetString25(), LocalizedException.SeverityTypes.Error)
                ' If Commit throws, the resets below are skipped, so InTrans stays True and
                ' _adoTrans stays set, and the caller can still call RollbackTrans.
                _adoTrans.Commit()
                _adoTrans = Nothing
                _blInTrans = False
                ' Without KeepOpen the transaction's connection is disposed, and the next call
                ' gets a new one through OpenConnection.
                If _keepOpen = False Then _adoconObj.Dispose()
            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString27(), LocalizedException.SeverityTypes.Error)
            End Try
        End Sub

        ''' <summary>Creamos un adaptador para la sentencia pedida.</summary>
        ''' <param name="SqlSentence">Instrucci&#243;n SQL</param>
        Public Function DataAdapter(ByVal SqlSentence As String, ByVal [params] As List(Of Common.DbParameter)) As Common.DbDataAdapter
            Try
                ' The order matters. Linked-server placeholders are translated first; then
                ' _parseParams turns the remaining inline placeholders into parameters, appending
                ' them to params by reference; only then is the adapter built and remembered in
                ' CurrentDataAdapter.
                If ParseLinkedServers Then _translateLinkedServer(SqlSentence)
                _parseParams(SqlSentence, [params])
                _adoDataAdapter = _createDataAdapter(SqlSentence, [params])
                Return CType(_adoDataAdapter, Common.DbDataAdapter)
            Catch ex As Exception
                ' Errors are normalised by _processError, kept in LastException and thrown, so
                ' callers see the same exception that LastException holds.
                _lastError = _processError(ex)
                Throw _lastError
            End Try
        End Function

        ''' <summary>Devuelve el DataReader asociado a la instrucci&#243;n</summary>
        ''' <param name="SqlSentence">Instruccion SQL</param>
        ''' <param name="params">Lista de parametros</param>
        Public Function DataReader(SqlSentence As String, Optional [params] As List(Of Common.DbParameter) = Nothing) As Common.DbDataReader
            ' Outside a transaction and KeepOpen, the reader owns its connection through
            ' CommandBehavior.CloseConnection, so closing the reader releases it; the caller must
            ' close or dispose the reader.
            Try
                If ParseLinkedServers Then _translateLinkedServer(SqlSentence)
                _parseParams(SqlSentence, [params])
                Return _executeDataReader(SqlSentence, [params])
            Catch ex As Exception
                _lastError = _processError(ex)
                Throw _lastError
            End Try
        End Function

        ''' <summary>
        ''' This overload skips _parseParams and uses the caller's behavior as given. Without
        ''' CloseConnection, the per-call connection stays open after the reader closes, until the
        ''' next OpenConnection call disposes it.
        ''' </summary>
        Public Function DataReader(SqlSentence As String, ByVal aBehavior As CommandBehavior) As Common.DbDataReader
            Try
                If ParseLinkedServers Then _translateLinkedServer(SqlSentence)
                Return _executeDataReader(SqlSentence, aBehavior)
            Catch ex As Exception
                _lastError = _processError(ex)
                Throw _lastError
            End Try
        End Function

        Public Function XmlReader(SqlSentence As String) As System.Xml.XmlReader
            Try
                Dim adoComObj As Common.DbCommand = Nothing
                Try
                    If ParseLinkedServers Then _translateLinkedServer(SqlSentence)
                    adoComObj = _connector.GetDbCommand(SqlSentence, OpenConnection(False))
                    If _Timeout <> 0 Then adoComObj.CommandTimeout = _Timeout
                    If _blInTrans Then
                        adoComObj.Transaction = _adoTrans
                    Else
                        If adoComObj.Connection.State = ConnectionState.Closed Then adoComObj.Connection.Open()
                    End If
                    ' Only the SQL engine produces an XmlReader. For any other engine, the
                    ' InvalidOperationException is wrapped by the inner Catch and then processed
                    ' and rethrown by the outer one.
                    If _DBType = eDBType.SQL Then
                        Return CType(adoComObj, SqlClient.SqlCommand).ExecuteXmlReader()
                    Else
                        Throw New InvalidOperationException(StringTable.GetString28())
                    End If
                Catch ex As Exception
                    Throw New LocalizedException(ex, StringTable.GetString29(), LocalizedException.SeverityTypes.Error)
                Finally
                    If Not adoComObj Is Nothing Then
                        ' Outside a transaction and KeepOpen, this Finally disposes the command
                        ' and its connection as the method returns.
                        If Not Me.InTrans AndAlso Not Me.KeepOpen Then
                            adoComObj.Connection.Dispose()
                            adoComObj.Dispose()
                        End If
                    End If
                End Try
            Catch ex As Exception
                _lastError = _processError(ex)
                Throw _lastError
            End Try
        End Function

        ''' <summary>A parameter of this connection's engine, for the SQL that callers run with a parameter list.</summary>
        Public Function Parameter(ByVal Name As String, ByVal Value As Object) As Common.DbParameter
            ' A command is built only to call CreateParameter, so the parameter has the type used
            ' by the current engine's provider.
            Using cmd As Common.DbCommand = Command(String.Empty)
                Dim p As Common.DbParameter = cmd.CreateParameter()
                p.ParameterName = Name
                ' Nothing becomes DBNull.Value, which providers send as SQL NULL.
                p.Value = If(Value, DBNull.Value)
                ' The connection created for the throwaway command is disposed, unless it is the
                ' shared one.
                If Not InTrans AndAlso Not KeepOpen Then cmd.Connection.Dispose()
                Return p
            End Using
        End Function

        ''' <summary>Devuelve un objeto Command.</summary>
        ''' <param name="SqlSentence">Una sentencia SQL.</param>
        Public Function Command(ByVal SqlSentence As String) As Common.DbCommand
            Dim lstSqlParams As List(Of Common.DbParameter) = Nothing
            Try
                If ParseLinkedServers Then _translateLinkedServer(SqlSentence)
                ' The command comes back bound to the connection from OpenConnection(False),
                ' unopened outside a transaction; the caller opens, runs and disposes it.
                Return _createCommand(SqlSentence, lstSqlParams)
            Catch ex As Exception
                _lastError = _processError(ex)
                Throw _lastError
            End Try
        End Function

        ''' <summary>
        ''' Crea un DataSet con el contenido devuelto despues de ejecutar la
        ''' instrucci&#243;n o proceso almacenado solicitado.
        ''' </summary>
        ''' <param name="SqlSentence">Instrucci&#243;n o proceso que retorna un Select.</param>
        Public Function DataSet(ByVal SqlSentence As String) As DataSet
            ' Every DataSet overload funnels into _createDataset. GetString5 as the table name
            ' selects the default naming there, and a page size of 0 loads all rows.
            Return _createDataset(Nothing, SqlSentence, StringTable.GetString5(), 0, 0, Nothing)
        End Function

        Public Function DataSet(ByVal SqlSentence As String, aTableName As String) As DataSet
            Return _createDataset(Nothing, SqlSentence, aTableName, 0, 0, Nothing)
        End Function

        ''' <summary>
        ''' With an existing DataSet, the new table is added to it and the same object is returned.
        ''' </summary>
        Public Function DataSet(ByVal aDataSet As DataSet, ByVal SqlSentence As String, Optional [params] As List(Of Common.DbParameter) = Nothing) As DataSet
            Return _createDataset(aDataSet, SqlSentence, StringTable.GetString5(), 0, 0, [params])
        End Function

        Public Function DataSet(ByVal aDataSet As DataSet, ByVal SqlSentence As String, ByVal aTableName As String, Optional [params] As List(Of Common.DbParameter) = Nothing) As DataSet
            Return _createDataset(aDataSet, SqlSentence, aTableName, 0, 0, [params])
        End Function

        ''' <summary>
        ''' Pages are zero-based: aStartPage times aPageSize rows are skipped. Example: aStartPage 2
        ''' and aPageSize 50 return rows 100 to 149 of the result.
        ''' </summary>
        Public Function DataSet(ByVal SqlSentence As String, ByVal aStartPage As Integer, ByVal aPageSize As Integer, Optional [params] As List(Of Common.DbParameter) = Nothing) As DataSet
            Return _createDataset(Nothing, SqlSentence, StringTable.GetString5(), aStartPage, aPageSize, [params])
        End Function

        Public Function DataSet(ByVal SqlSentence As String, ByVal aTableName As String, ByVal aStartPage As Integer, ByVal aPageSize As Integer, Optional [params] As List(Of Common.DbParameter) = Nothing) As DataSet
            Return _createDataset(Nothing, SqlSentence, aTableName, aStartPage, aPageSize, [params])
        End Function

        Public Function DataSet(ByVal aDataSet As DataSet, ByVal SqlSentence As String, ByVal aStartPage As Integer, ByVal aPageSize As Integer, Optional [params] As List(Of Common.DbParameter) = Nothing) As DataSet
            Return _createDataset(aDataSet, SqlSentence, StringTable.GetString5(), aStartPage, aPageSize, [params])
        End Function

        Public Function DataSet(ByVal aDataSet As DataSet, ByVal SqlSentence As String, ByVal aTableName As String, ByVal aStartPage As Integer, ByVal aPageSize As Integer, Optional [params] As List(Of Common.DbParameter) = Nothing) As DataSet
            Return _createDataset(aDataSet, SqlSentence, aTableName, aStartPage, aPageSize, [params])
        End Function

        ''' <summary>Ejecuta un sql y devuelve un datatable.</summary>
        ''' <param name="SqlSentence">instrucci&#243;n a ejecutar.</param>
        Public Function DataTable(SqlSentence As String, Optional [params] As List(Of Common.DbParameter) = Nothing) As DataTable
            ' Returns the first table that _createDataset produced, or Nothing when the SQL was
            ' blank or produced no table.
            Return _createDataTable(SqlSentence, StringTable.GetString5(), 0, 0, [params])
        End Function

        Public Function DataTable(ByVal SqlSentence As String, ByVal aTableName As String, Optional [params] As List(Of Common.DbParameter) = Nothing) As DataTable
            Return _createDataTable(SqlSentence, aTableName, 0, 0, [params])
        End Function

        Public Function DataTable(SqlSentence As String, aStartPage As Integer, aPageSize As Integer, Optional [params] As List(Of Common.DbParameter) = Nothing) As DataTable
            Return _createDataTable(SqlSentence, StringTable.GetString5(), aStartPage, aPageSize, [params])
        End Function

        Public Function DataTable(ByVal SqlSentence As String, ByVal aTableName As String, aStartPage As Integer, aPageSize As Integer, Optional [params] As List(Of Common.DbParameter) = Nothing) As DataTable
            Return _createDataTable(SqlSentence, aTableName, aStartPage, aPageSize, [params])
        End Function

        Public Function DataTableColumnsExtendedProperties(ByVal TableName As String, Optional ByVal ExtendedProperty As String = "") As DataTable
            Return _createDataTableColumnsExtendedProperties(TableName, ExtendedProperty)
        End Function

        ''' <summary>Devuelve un objeto Command para el proceso almacenado indicado.</summary>
        ''' <param name="aStored">Proceso a llamar.</param>
        Public Function Stored(ByVal aStored As String) As Common.DbCommand
            ' Returns a stored-procedure command whose parameters are copied from a derived
            ' definition; a failure is processed, kept in LastException and thrown.
            Try
                Return _createStored(aStored, True)
            Catch ex As Exception
                _lastError = _processError(ex)
                Throw _lastError
            End Try
        End Function

        ''' <summary>Devuelve un objeto Command para el proceso almacenado indicado.</summary>
        ''' <param name="aStored">proceso a llamar.</param>
        ''' <param name="aExists">Devuelve si el proceso existe o no.</param>
        Public Function Stored(ByVal aStored As String, ByRef aExists As Boolean) As Common.DbCommand
            ' aExists comes back False when deriving the procedure's parameters raised
            ' InvalidOperationException, which _createStored treats as a missing procedure.
            Try
                Return _createStored(aStored, aExists)
            Catch ex As Exception
                _lastError = _processError(ex)
                Throw _lastError
            End Try
        End Function

        Public Function GetValue(SqlSentence As String, aFieldName As String, Optional [params] As List(Of Common.DbParameter) = Nothing) As Object
            Try
                ' Only the first row is read. Nothing comes back both when there is no row and
                ' when the query fails, in which case the processed error is in LastException; a
                ' database NULL comes back as DBNull.Value.
                Using adoDataReader As Common.DbDataReader = DataReader(SqlSentence, [params])
                    If adoDataReader Is Nothing Then Return Nothing
                    If adoDataReader.Read = True Then
                        Dim value As Object = adoDataReader(aFieldName)
                        adoDataReader.Close()
                        Return value
                    Else
                        Return Nothing
                    End If
                End Using
            Catch ex As Exception
                _lastError = _processError(ex)
                Return Nothing
            End Try
        End Function

        ''' <summary>Devuelve el primer valor del campo indicado por su posici&#243;n.</summary>
        ''' <param name="SqlSentence">Instrucci&#243;n SQL.</param>
        ''' <param name="params">Lista de par&#225;metros.</param>
        Public Function GetValue(SqlSentence As String, aFieldOrder As Int32, Optional [params] As List(Of Common.DbParameter) = Nothing) As Object
            Try
                Using adoDataReader As Common.DbDataReader = DataReader(SqlSentence, [params])
                    If adoDataReader Is Nothing Then Return Nothing
                    If adoDataReader.Read = True Then
                        ' Column positions start at 0.
                        Dim value As Object = adoDataReader(aFieldOrder)
                        adoDataReader.Close()
                        Return value
                    Else
                        Return Nothing
                    End If
                End Using
            Catch ex As Exception
                _lastError = _processError(ex)
                Return Nothing
            End Try
        End Function

        Public Function GetValue(SqlSentence As String, Optional [params] As List(Of Common.DbParameter) = Nothing) As Object
            ' Without a field, the value of the first column is returned.
            Return GetValue(SqlSentence, 0, [params])
        End Function

        Public Sub ExecuteSQLInstruction(SqlSentence As String)
            ExecuteSQLInstruction(SqlSentence, Nothing)
        End Sub

        Public Sub ExecuteSQLInstruction(SqlSentence As String, [params] As List(Of Common.DbParameter))
            Try
                ' _parseParams runs only for a non-Nothing list, so inline placeholders are
                ' rewritten only when a list is given. Exceptions are caught and dropped, and
                ' _lastError is left as it was.
                If Not [params] Is Nothing Then _parseParams(SqlSentence, [params])
                _createCommand(SqlSentence, [params]).ExecuteNonQuery()
            Catch ex As Exception
            End Try
        End Sub

        Public Function IsSelect(ByVal sentence As String, ByRef lerror As String) As Boolean
            ' The IsSelect, IsMultiSelect, IsInsert, IsUpdate and IsDelete checks are all made by
            ' the connector; lerror receives whatever message the connector sets.
            Return _connector.IsSelect(sentence, lerror)
        End Function

        Public Function IsMultiSelect(ByVal sentence As String, ByRef lerror As String) As Boolean
            Return _connector.IsMultiSelect(sentence, lerror)
        End Function

        Public Function IsInsert(ByVal sentence As String, ByRef lerror As String) As Boolean
            Return _connector.IsInsert(sentence, lerror)
        End Function

        Public Function IsUpdate(ByVal sentence As String, ByRef lerror As String) As Boolean
            Return _connector.IsUpdate(sentence, lerror)
        End Function

        Public Function IsDelete(ByVal sentence As String, ByRef lerror As String) As Boolean
            Return _connector.IsDelete(sentence, lerror)
        End Function

        Public Function TestSql(ByVal SqlSentence As String, Optional ByRef dt As DataTable = Nothing,
                                Optional [params] As List(Of Common.DbParameter) = Nothing) As Boolean
            Try
                ' Clears LastException, applies the same translation and parameter parsing as
                ' DataAdapter, and lets the connector run the test; dt receives any table the
                ' connector fills. Errors give False with the processed exception in
                ' LastException.
                _lastError = Nothing
                If ParseLinkedServers Then _translateLinkedServer(SqlSentence)
                _parseParams(SqlSentence, [params])
                Return _connector.TestSql(Me, SqlSentence, dt, [params])
            Catch ex As Exception
                _lastError = _processError(ex)
                Return False
            End Try
        End Function

        Public Function ExecuteSql(ByVal SqlSentence As String) As Integer
            Return ExecuteSql(SqlSentence, Nothing)
        End Function

        ''' <summary>
        ''' Returns the rows affected, or 0 on failure with the processed exception in
        ''' LastException. Since 0 is also a valid row count, callers such as CreateTable read
        ''' LastException instead.
        ''' </summary>
        Public Function ExecuteSql(ByVal SqlSentence As String, [params] As List(Of Common.DbParameter)) As Integer
            Dim adoComObj As Common.DbCommand = Nothing
            Try
                _lastError = Nothing

                ' Inline placeholders are parsed only when a parameter list is given;
                ' linked-server names are translated either way.
                If Not [params] Is Nothing Then _parseParams(SqlSentence, [params])
                If ParseLinkedServers Then _translateLinkedServer(SqlSentence)
                adoComObj = _createCommand(SqlSentence, [params])
                ' In a transaction the connection is already open from BeginTrans; elsewhere the
                ' command's connection may be new and closed.
                If Not InTrans AndAlso adoComObj.Connection.State = ConnectionState.Closed Then adoComObj.Connection.Open()

                Return adoComObj.ExecuteNonQuery()
            Catch ex As Exception
                _lastError = _processError(ex)
                Return 0
            Finally
                If Not adoComObj Is Nothing Then
                    ' Per-call connections and commands are disposed here, while the shared
                    ' connection of a transaction or KeepOpen stays for the next call.
                    If Not Me.InTrans AndAlso Not Me.KeepOpen Then
                        adoComObj.Connection.Dispose()
                        adoComObj.Dispose()
                    End If
                End If
            End Try
        End Function

        ''' <summary>
        ''' Runs like ExecuteSql but without parameter parsing, and it throws. LastException gets
        ''' the processed error, while the thrown LocalizedException carries the original exception
        ''' and its message.
        ''' </summary>
        Public Function ExecuteSqlWithError(ByVal SqlSentence As String) As Integer
            Dim adoComObj As Common.DbCommand = Nothing
            Try
                _lastError = Nothing

                If ParseLinkedServers Then _translateLinkedServer(SqlSentence)
                adoComObj = _createCommand(SqlSentence, Nothing)
                If Not InTrans AndAlso adoComObj.Connection.State = ConnectionState.Closed Then adoComObj.Connection.Open()
                Return adoComObj.ExecuteNonQuery()
            Catch ex As Exception
                _lastError = _processError(ex)
                Throw New LocalizedException(ex, StringTable.GetString30(), ex.Message)
            Finally
                If Not adoComObj Is Nothing Then
                    If Not InTrans AndAlso Not KeepOpen Then
                        adoComObj.Connection.Dispose()
                        adoComObj.Dispose()
                    End If
                End If
            End Try
        End Function

        Public Sub ExecuteSqlWithError(ByVal SqlSentenceCol As System.Collections.Specialized.StringCollection)
            Dim SqlSentence As String = StringTable.GetString5()
            Try
                ' Sentences run one by one in collection order, and the first failure stops the
                ' loop. Earlier sentences stay applied unless the caller wraps the batch in
                ' BeginTrans.
                For Each SqlSentenceDef As String In SqlSentenceCol
                    If ParseLinkedServers Then _translateLinkedServer(SqlSentence)
                    SqlSentence = SqlSentenceDef
                    ExecuteSqlWithError(SqlSentenceDef)
                Next
            Catch ex As Exception
                _lastError = _processError(ex)
                Throw New LocalizedException(ex, StringTable.GetString31(), ex.Message)
            End Try
        End Sub

#End Region

#Region " Estructura Stored "

        ''' <summary>Comprueba si el proceso almacenado existe en la BBDD.</summary>
        ''' <param name="aStored">Objeto SQL</param>
        ''' <returns>Boolean</returns>
        Public Function StoredExist(ByVal aStored As String) As Boolean
            ' A procedure exists when the connector can derive its parameters on a new, separate
            ' connection. Only InvalidOperationException is read as absence; any other exception
            ' propagates to the caller.
            Dim existe As Boolean = False
            Try
                _executeStoredFill(aStored)
                existe = True
            Catch exFinObj As InvalidOperationException
                'si salta excepción es que el proceso no existe
                existe = False
            End Try
            Return existe
        End Function

        ''' <summary>Ejecuta una Stored sin devolver los valores de salida de los par&#225;metros por nombre.</summary>
        ''' <param name="aStored">Stored a ejecutar.</param>
        ''' <param name="aList">Parametros relacionados con el Stored.</param>
        ''' <param name="aExists">Indica si la stored existe.</param>
        ''' <returns>Boolean</returns>
        Public Function ExecuteERPStored(ByVal aStored As String, ByVal aList As Utilities.General.BaseCollection, ByRef aExists As Boolean) As Boolean
            ' aSetReturnFailValues False selects positional mapping in _setParameters and
            ' _getOutputParameters, pairing list entry i with command parameter i+1. True, as in
            ' ExecuteStored, matches by parameter name instead.
            Return _executeStored(aStored, aList, False, aExists)
        End Function

        ''' <summary>Ejecuta una Stored.</summary>
        ''' <param name="aStored">Stored a ejecutar.</param>
        ''' <param name="aList">Parametros relacionados con el Stored.</param>
        ''' <returns>Boolean</returns>
        Public Function ExecuteStored(ByVal aStored As String, ByVal aList As Utilities.General.BaseCollection) As Boolean
            ' Matches parameters by name; aExists is passed as a literal, so the caller learns
            ' nothing about whether the procedure exists.
            Return _executeStored(aStored, aList, True, True)
        End Function

        ''' <summary>
        ''' Positional mapping like ExecuteERPStored, without reporting whether the procedure
        ''' exists.
        ''' </summary>
        Public Function ExecuteGipeStored(ByVal aStored As String, ByVal aList As Utilities.General.BaseCollection) As Boolean
            Return _executeStored(aStored, aList, False, True)
        End Function

        Public Function ExecuteStored(ByVal aStored As String, ByVal aList As Utilities.General.BaseCollection, ByRef aExists As Boolean) As Boolean
            Return _executeStored(aStored, aList, True, aExists)
        End Function

        ''' <summary>Ejecuta una Stored y retorna un objeto Datatable.</summary>
        ''' <param name="aStored">Proceso a llamar.</param>
        ''' <param name="aList">Parametros.</param>
        ''' <param name="aResult">Tabla destino.</param>
        Public Function ExecuteStoredResult(ByVal aStored As String, ByVal aList As Utilities.General.BaseCollection, ByRef aResult As DataTable) As Boolean
            ' aResult receives the first result set. The return value is the connector's judgement
            ' of the procedure result, and output parameters are copied back into aList by name.
            Return _executeStoredResult(aStored, aList, aResult, True, True)
        End Function

        ''' <summary>Ejecuta una Stored y retorna un objeto Datatable.</summary>
        ''' <param name="aStored">Proceso a llamar.</param>
        ''' <param name="aList">Parametros.</param>
        ''' <param name="aResult">Tabla destino.</param>
        ''' <param name="aExists">Si existe o no la stored.</param>
        Public Function ExecuteStoredResult(ByVal aStored As String, ByVal aList As Utilities.General.BaseCollection, ByRef aResult As DataTable, ByRef aExists As Boolean) As Boolean
            Return _executeStoredResult(aStored, aList, aResult, True, aExists)
        End Function

        ''' <summary>Ejecuta una Stored y retorna un objeto Dataset.</summary>
        ''' <param name="aStored">Proceso a llamar.</param>
        ''' <param name="aList">Parametros</param>
        ''' <param name="aResult">Dataset Destino</param>
        ''' <param name="TableNames">Lista de tablas, separadas por comas, que se van a generar a partir de los datos resultantes de la Stored.</param>
        Public Function ExecuteStoredResult(ByVal aStored As String, ByVal aList As Utilities.General.BaseCollection, ByRef aResult As DataSet, ByVal TableNames As String) As Boolean
            ' TableNames is split on commas without trimming, and the names go to the result sets
            ' in order: "A,B" names the first two sets A and B, while "A, B" names the second "
            ' B".
            Return _executeStoredResult(aStored, aList, aResult, TableNames, True, True)
        End Function

        Public Function ExecuteStoredResult(ByVal aStored As String, ByVal aList As Utilities.General.BaseCollection, ByRef aResult As DataSet, ByVal TableNames As String, ByRef aExists As Boolean) As Boolean
            Return _executeStoredResult(aStored, aList, aResult, TableNames, True, aExists)
        End Function

        ''' <summary>
        ''' Exposes _processError, so callers can shape their own exceptions the same way.
        ''' </summary>
        Public Function ProcessError(e As Exception) As Exception
            Return _processError(e)
        End Function

#End Region

        ''' <summary>Retorna el n&#250;mero de Registros de una instrucci&#243;n.</summary>
        Public Function RecordCount(ByVal SqlSentence As String, Optional [params] As List(Of Common.DbParameter) = Nothing) As Integer
            ' Parses inline placeholders, translates linked servers, then counts rows with
            ' _executeRecordCount, which wraps the SQL without its ORDER BY; errors are thrown,
            ' not stored.
            _parseParams(SqlSentence, [params])

            If ParseLinkedServers Then _translateLinkedServer(SqlSentence)
            Return _executeRecordCount(SqlSentence, [params])
        End Function

        ''' <summary>
        ''' Adds each Input or InputOutput parameter object itself, keyed by its name without "@",
        ''' to aList. Returns True when at least one was added, and False when none was added or on
        ''' any error.
        ''' </summary>
        Public Function Stored_GetInputParams(ByVal aStored As Common.DbCommand, ByRef aList As Utilities.General.BaseCollection) As Boolean
            Return _getInputParameters(aStored, aList)
        End Function

        Public Function Stored_GetInputParams(ByVal aStored As String, ByRef aList As Utilities.General.BaseCollection) As Boolean
            ' The command is built through Stored, so a missing procedure throws here rather than
            ' giving False.
            Dim mCommand As Common.DbCommand = Stored(aStored)
            Return _getInputParameters(mCommand, aList)
        End Function

#Region " Funciones Privadas "

        ''' <summary>Inicializar el conector seg&#250;n el tipo de base de datos</summary>
        Private Sub InitializeConnector()
            ' Only SQL, MYSQL and ORACLE get a connector; OLEDB is rejected with
            ' ArgumentException.
            Select Case _DBType
                Case eDBType.SQL
                    _connector = New Host.SqlDataManagerConnector()
                Case eDBType.MYSQL
                    _connector = New Host.MySqlConnector()
                Case eDBType.ORACLE
                    _connector = New Host.OracleConnector()
                Case eDBType.OLEDB
                    Throw New ArgumentException(StringTable.GetString32())
            End Select
        End Sub

        ''' <summary>
        ''' Genera un objeto Command en base al nombre del proceso almacenado.
        ''' </summary>
        ''' <param name="sqlSentence">Nombre del proceso almacenado.</param>
        ''' <param name="aExists">Devuelve si el proceso existe.</param>
        ''' <returns>Comando SQL.</returns>
        Private Function _createStored(ByVal sqlSentence As String, Optional ByRef aExists As Boolean = True) As Common.DbCommand
            ' Returns a stored-procedure command on the connection from OpenConnection(False),
            ' with parameters copied from those that _executeStoredFill derived on a separate
            ' connection. aExists is set True first and False when derivation raises
            ' InvalidOperationException.
            Dim adoCmdObj As Common.DbCommand
            Dim adoSourceCmdObj As Common.DbCommand = Nothing
            Try
                aExists = True
                adoCmdObj = _connector.GetDbCommand(sqlSentence, OpenConnection(False))
                If _blInTrans Then adoCmdObj.Transaction = _adoTrans
                adoCmdObj.CommandType = CommandType.StoredProcedure
                Dim adoParam As Common.DbParameter

                ' The inner handlers set aExists and wrap the error. The LocalizedException they
                ' throw then reaches the outer Catch, which wraps it once more.
                Try
                    adoSourceCmdObj = _executeStoredFill(sqlSentence)
                Catch excFinObj As InvalidOperationException
                    aExists = False
                    Throw New LocalizedException(excFinObj, StringTable.GetString33(), LocalizedException.SeverityTypes.Error)
                Catch ex As Exception
                    Throw New LocalizedException(ex, StringTable.GetString34(), LocalizedException.SeverityTypes.Error)
                End Try

                If _Timeout <> 0 Then adoCmdObj.CommandTimeout = _Timeout

                ' Parameters are copied rather than moved, because a parameter object belongs to
                ' one command's collection and the derive command is disposed in the Finally
                ' below.
                For Each adoParam In adoSourceCmdObj.Parameters
                    adoCmdObj.Parameters.Add(_createParameter(adoParam))
                Next

                Return adoCmdObj
            Catch exFinObj As InvalidOperationException
                aExists = False
                Throw New LocalizedException(exFinObj, StringTable.GetString33(), LocalizedException.SeverityTypes.Error)
            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString34(), LocalizedException.SeverityTypes.Error)
            Finally
                ' Disposes the derive command and its connection whether the copy succeeded or
                ' not.
                If adoSourceCmdObj IsNot Nothing Then
                    If adoSourceCmdObj.Connection IsNot Nothing Then
                        If adoSourceCmdObj.Connection.State <> ConnectionState.Closed Then adoSourceCmdObj.Connection.Close()
                        adoSourceCmdObj.Connection.Dispose()
                        adoSourceCmdObj.Connection = Nothing
                    End If
                    adoSourceCmdObj.Dispose()
                    adoSourceCmdObj = Nothing
                End If
            End Try
        End Function

        ''' <summary>
        ''' Genera un comando SQL.
        ''' </summary>
        ''' <param name="sqlSentence">Cadena sql de la cual queramos generar la instrucci&#243;n</param>
        ''' <param name="params">Lista de par&#225;metros existentes en la instrucci&#243;n sql.</param>
        Private Function _createCommand(ByVal sqlSentence As String, ByVal params As List(Of Common.DbParameter)) As Common.DbCommand
            ' Returns a command on the connection from OpenConnection(False), with the timeout,
            ' the transaction and the given parameter objects attached. Outside a transaction the
            ' connection is not opened, so callers open it.
            Try
                Dim adoCmdOBj As Common.DbCommand

                If ParseLinkedServers Then _translateLinkedServer(sqlSentence)

                adoCmdOBj = _connector.GetDbCommand(sqlSentence, OpenConnection(False))
                If _Timeout <> 0 Then adoCmdOBj.CommandTimeout = _Timeout
                If _blInTrans Then adoCmdOBj.Transaction = _adoTrans
                ' The caller's parameter objects are attached directly, which is why
                ' _createDataset clones its list with SQLUtilities.cloneSQLParams for each adapter
                ' it builds.
                If Not params Is Nothing Then adoCmdOBj.Parameters.AddRange(params.ToArray)

                Return adoCmdOBj
            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString35(), LocalizedException.SeverityTypes.Error)
            End Try
        End Function

        ''' <summary>
        ''' Ejecuta una Instrucci&#243;n y Retorna un DataReader con el resultado asociado.
        ''' </summary>
        ''' <param name="sqlSentence">Instruccion SQL.</param>
        ''' <param name="params">Parametros de la instrucci&#243;n.</param>
        Private Function _executeDataReader(ByVal sqlSentence As String, ByVal params As List(Of Common.DbParameter)) As Common.DbDataReader
            Try
                Dim adoComObj As Common.DbCommand
                Dim adoParam As Common.DbParameter

                If ParseLinkedServers Then _translateLinkedServer(sqlSentence)

                adoComObj = _connector.GetDbCommand(sqlSentence, OpenConnection(False))
                If Not Util.IsBlank(params) Then
                    For Each adoParam In params
                        adoComObj.Parameters.Add(adoParam)
                    Next
                End If

                If _Timeout <> 0 Then adoComObj.CommandTimeout = _Timeout

                ' Inside a transaction the connection is already open and belongs to the
                ' transaction, so the reader uses the default behavior.
                If _blInTrans Then
                    adoComObj.Transaction = _adoTrans
                    Return adoComObj.ExecuteReader()
                Else
                    If adoComObj.Connection.State = ConnectionState.Closed Then adoComObj.Connection.Open()
                    ' With KeepOpen the shared connection must outlive the reader; otherwise
                    ' CloseConnection ties the per-call connection's life to the reader.
                    If _keepOpen Then
                        Return adoComObj.ExecuteReader(CommandBehavior.Default)
                    Else
                        Return adoComObj.ExecuteReader(CommandBehavior.CloseConnection)
                    End If
                End If
            Catch exc As Exception
                ' The thrown InvalidOperationException carries ErrorMessage when an engine message
                ' was received, and otherwise the original message; the original exception and its
                ' type are not kept.
                If Not Util.IsBlank(ErrorMessage) Then
                    Throw New InvalidOperationException(ErrorMessage)
                Else
                    Throw New InvalidOperationException(exc.Message)
                End If
            End Try
        End Function

        ''' <summary>
        ''' The caller's behavior is passed through untouched, both in and out of a transaction.
        ''' </summary>
        Private Function _executeDataReader(ByVal sqlSentence As String, ByVal aBehavior As CommandBehavior) As Common.DbDataReader
            Try
                Dim adoComObj As Common.DbCommand
                If ParseLinkedServers Then _translateLinkedServer(sqlSentence)

                adoComObj = _connector.GetDbCommand(sqlSentence, OpenConnection(False))
                If _Timeout <> 0 Then adoComObj.CommandTimeout = _Timeout
                If _blInTrans Then
                    adoComObj.Transaction = _adoTrans
                Else
                    If adoComObj.Connection.State = ConnectionState.Closed Then adoComObj.Connection.Open()
                End If
                Return adoComObj.ExecuteReader(aBehavior)
            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString36(), LocalizedException.SeverityTypes.Error)
            End Try
        End Function

        ''' <summary>
        ''' Turns an exception into the one stored in LastException; Nothing gives a new
        ''' LocalizedException.
        ''' </summary>
        Private Function _processError(ByVal e As Exception) As Exception
            If e Is Nothing Then Return New LocalizedException(StringTable.GetString37(), LocalizedException.SeverityTypes.Error)
            Try
                ' MySql and Oracle exceptions, and any exception whose type name lacks the
                ' GetString38 fragment, come back unchanged. When ErrorMessage is set, they are
                ' wrapped instead, with ErrorMessage as the inner message.
                If TypeOf e Is MySqlException OrElse TypeOf e Is OracleException OrElse Not e.GetType.Name.Contains(StringTable.GetString38()) Then
                    If Not Util.IsBlank(ErrorMessage) Then Return New Exception(e.Message, New Exception(ErrorMessage, e))
                    Return e
                End If

                ' Anything left is cast to SqlException; if the cast fails, the Catch returns the
                ' cast error instead.
                Dim sqlEx As SqlClient.SqlException = DirectCast(e, SqlClient.SqlException)
                Dim sqlMessage As New StringBuilder
                ' Each SqlError adds one text followed by GetString47, so a batch that raised
                ' three errors gives three parts in one message.
                For Each sqlErr As SqlClient.SqlError In sqlEx.Errors
                    Dim msg As String = StringTable.GetString5()
                    Select Case sqlErr.Number
                        ' For 547 the text is chosen by testing the lower-cased server message for
                        ' three fragments. When none matches, that error contributes only
                        ' GetString5.
                        Case 547 ' Foreign Key violation
                            If sqlEx.Message.ToLower.Contains(StringTable.GetString39()) Then
                                msg = StringTable.GetString40()
                            ElseIf sqlEx.Message.ToLower.Contains(StringTable.GetString41()) Then
                                msg = StringTable.GetString42()
                            ElseIf sqlEx.Message.ToLower.Contains(StringTable.GetString43()) Then
                                msg = StringTable.GetString42()
                            End If
                        Case 8152 'Longitud de campos excedida
                            msg = StringTable.GetString44()
                        Case 2627 'duplicada la llave
                            msg = StringTable.GetString45()
                        Case 515 'no puede ser nulo
                            msg = StringTable.GetString46()
                        ' Errors 3621 and 3609 get GetString5 as their text.
                        Case 3621
                            msg = StringTable.GetString5()
                        Case 3609
                            msg = StringTable.GetString5()
                        Case Else
                            msg = sqlErr.Message
                    End Select
                    sqlMessage.Append(msg & StringTable.GetString47())
                Next

                ' The original exception stays as InnerException, so its error numbers and details
                ' can still be reached.
                Return New Exception(sqlMessage.ToString, e)
            Catch ex As Exception
                Return ex
            End Try
        End Function

        ''' <summary>
        ''' Builds the adapter on the connection from OpenConnection(False) without opening it;
        ''' DbDataAdapter.Fill opens a closed connection itself and closes it again after filling.
        ''' </summary>
        Private Function _createDataAdapter(ByVal SqlSentence As String, ByVal [params] As List(Of Common.DbParameter)) As Common.DbDataAdapter
            Dim daAdapter As Common.DbDataAdapter
            Dim mConnection As Common.DbConnection

            Try
                If ParseLinkedServers Then _translateLinkedServer(SqlSentence)
                mConnection = OpenConnection(False)
                daAdapter = _connector.GetDbDataAdapter(SqlSentence, mConnection)
                If _Timeout <> 0 Then
                    With daAdapter
                        If Not .InsertCommand Is Nothing Then .InsertCommand.CommandTimeout = _Timeout
                        If Not .SelectCommand Is Nothing Then .SelectCommand.CommandTimeout = _Timeout
                        If Not .UpdateCommand Is Nothing Then .UpdateCommand.CommandTimeout = _Timeout
                        If Not .DeleteCommand Is Nothing Then .DeleteCommand.CommandTimeout = _Timeout
                    End With
                End If
                ' The same parameter objects are attached to every non-Nothing command of the
                ' adapter.
                If Not Util.IsBlank([params]) Then
                    For Each adoParam As Common.DbParameter In [params]
                        If Not daAdapter.InsertCommand Is Nothing Then daAdapter.InsertCommand.Parameters.Add(adoParam)
                        If Not daAdapter.SelectCommand Is Nothing Then daAdapter.SelectCommand.Parameters.Add(adoParam)
                        If Not daAdapter.UpdateCommand Is Nothing Then daAdapter.UpdateCommand.Parameters.Add(adoParam)
                        If Not daAdapter.DeleteCommand Is Nothing Then daAdapter.DeleteCommand.Parameters.Add(adoParam)
                    Next
                End If

                ' Inside a transaction every command must carry _adoTrans, since SqlClient refuses
                ' to run a command on a connection that has a pending local transaction unless the
                ' command's Transaction is set.
                If _blInTrans Then
                    With daAdapter
                        If Not .InsertCommand Is Nothing Then .InsertCommand.Transaction = _adoTrans
                        If Not .SelectCommand Is Nothing Then .SelectCommand.Transaction = _adoTrans
                        If Not .UpdateCommand Is Nothing Then .UpdateCommand.Transaction = _adoTrans
                        If Not .DeleteCommand Is Nothing Then .DeleteCommand.Transaction = _adoTrans
                    End With
                End If

                Return daAdapter
            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString48(), LocalizedException.SeverityTypes.Error)
            End Try
        End Function

        ''' <summary>
        ''' With aSetNewValues True, the value of every Output or InputOutput parameter is written
        ''' into aList under its name without "@", adding keys that are missing. With False, list
        ''' entry i takes the value of command parameter i+1 when that parameter is an output.
        ''' Example: keys A and B take the values of parameters 1 and 2, and parameter 0 is not
        ''' read. The result comes from the connector's GetStoredResult; any exception gives False.
        ''' </summary>
        Private Function _getOutputParameters(ByVal aStored As Common.DbCommand, ByVal aList As Utilities.General.BaseCollection, ByVal aSetNewValues As Boolean) As Boolean
            Dim mCurrentParam As Common.DbParameter
            Try
                If aSetNewValues Then
                    For Each param As Common.DbParameter In aStored.Parameters
                        Dim pname As String
                        pname = param.ParameterName.Trim("@"c)
                        If param.Direction = ParameterDirection.InputOutput OrElse
                               param.Direction = ParameterDirection.Output Then
                            If aList.Keys.Contains(pname) Then
                                aList(pname) = param.Value
                            Else
                                aList.Add(pname, param.Value)
                            End If
                        End If
                    Next
                Else
                    For i As Integer = 0 To aList.Count - 1
                        mCurrentParam = aStored.Parameters(i + 1)
                        If mCurrentParam.Direction = ParameterDirection.InputOutput OrElse
                               mCurrentParam.Direction = ParameterDirection.Output Then
                            aList(aList.Keys(i)) = mCurrentParam.Value
                        End If
                    Next
                End If
                Return _connector.GetStoredResult(aStored)
            Catch
                Return False
            End Try
        End Function

        Private Function _getInputParameters(ByVal aStored As Common.DbCommand, ByVal aList As Utilities.General.BaseCollection) As Boolean
            Dim curPName As String
            Dim checkExists As Integer
            Try
                checkExists = 0
                For Each adoParamInput As Common.DbParameter In aStored.Parameters
                    curPName = adoParamInput.ParameterName.Trim("@"c)
                    If adoParamInput.Direction = ParameterDirection.Input _
                        OrElse adoParamInput.Direction = ParameterDirection.InputOutput Then
                        aList.Add(curPName, adoParamInput)
                        checkExists += 1
                    End If
                Next
                Return (checkExists > 0)
            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        ''' With aSetNewValues True, parameters are matched by name after trimming the prefix
        ''' character, and the one named GetString49 is skipped, ignoring case. Names found in aList
        ''' take their value; names not found get DBNull.Value, unless their DbType is Object, which
        ''' keeps the derived value. With False, list entry i goes to parameter i+1, so aList must
        ''' hold fewer entries than the command has parameters, or the index fails and is wrapped.
        ''' </summary>
        Private Function _setParameters(ByVal aStored As Common.DbCommand, ByVal aList As Utilities.General.BaseCollection, ByVal aSetNewValues As Boolean) As Boolean
            Try
                If aSetNewValues Then
                    For Each adoParam As Common.DbParameter In aStored.Parameters
                        ' CChar keeps only the first character of the connector's
                        ' ParameterNamePrefix, and Trim removes that character from both ends of
                        ' the name.
                        Dim pName As String = adoParam.ParameterName.Trim(CChar(_connector.ParameterNamePrefix))
                        If pName.ToLower <> StringTable.GetString49() Then
                            If aList.ContainsKey(pName) Then
                                Dim objParam As Object = aList(pName)
                                ' Los parámetros de tipo tabla reciben su valor como JSON
                                If TypeOf adoParam Is SqlClient.SqlParameter AndAlso CType(adoParam, SqlClient.SqlParameter).SqlDbType = SqlDbType.Structured AndAlso objParam.GetType.ToString = StringTable.GetString50() Then
                                    ' A table-valued SqlClient parameter whose value has the
                                    ' runtime type named GetString50 is turned from JSON into a
                                    ' DataTable by SQLUtilities.JSONToDatatable.
                                    adoParam.Value = SQLUtilities.JSONToDatatable(CStr(objParam))
                                ElseIf TypeOf objParam Is DataTable AndAlso Not TypeOf adoParam Is SqlClient.SqlParameter Then
                                    ' Other engines have no table parameters: the rows go as JSON, which their procedures read.
                                    adoParam.Value = Newtonsoft.Json.JsonConvert.SerializeObject(objParam)
                                Else
                                    adoParam.Value = objParam
                                End If
                            ElseIf adoParam.DbType <> DbType.Object Then
                                adoParam.Value = DBNull.Value
                            End If
                        End If
                    Next
                Else
                    Dim adoParam As Common.DbParameter
                    For i As Integer = 0 To aList.Count - 1
                        adoParam = aStored.Parameters(i + 1)
                        If TypeOf adoParam Is SqlClient.SqlParameter AndAlso CType(adoParam, SqlClient.SqlParameter).SqlDbType = SqlDbType.Structured Then
                            If aList.ElementAt(i).Value.GetType.ToString = StringTable.GetString50() Then
                                adoParam.Value = SQLUtilities.JSONToDatatable(CStr(aList.ElementAt(i).Value))
                                Continue For
                            End If
                        End If
                        adoParam.Value = aList.ElementAt(i).Value
                    Next
                End If
                Return True
            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString51(), LocalizedException.SeverityTypes.Error)
            End Try
        End Function

        ''' <summary>
        ''' Governs connection lifetime. During a transaction or with KeepOpen it returns the one
        ''' shared connection, creating it on first use and opening it only when openIt is True.
        ''' Otherwise it closes and disposes the previous connection and returns a new one, open
        ''' only if openIt is True. So outside those modes, a reader still open from an earlier call
        ''' loses its connection at the next call.
        ''' </summary>
        Friend Function OpenConnection(Optional ByVal openIt As Boolean = False) As Common.DbConnection
            If _blInTrans OrElse _keepOpen Then
                If _adoconObj Is Nothing Then
                    _adoconObj = CreateConnection(openIt)
                ElseIf openIt AndAlso _adoconObj.State = ConnectionState.Closed Then
                    _adoconObj.Open()
                End If
                Return _adoconObj
            Else
                If Not _adoconObj Is Nothing Then
                    If _adoconObj.State = ConnectionState.Open Then _adoconObj.Close()
                    _adoconObj.Dispose()
                End If
                _adoconObj = CreateConnection(openIt)
                Return _adoconObj
            End If
        End Function

        Private Function _createDataTable(ByVal aSqlSentence As String, ByVal aTableName As String, Optional ByVal aStartPage As Integer = 0, Optional ByVal aPageSize As Integer = 0, Optional ByVal [params] As List(Of Common.DbParameter) = Nothing) As DataTable
            Try
                Dim tmpDataSet As DataSet = _createDataset(Nothing, aSqlSentence, aTableName, aStartPage, aPageSize, [params])
                If tmpDataSet Is Nothing Then Return Nothing
                If tmpDataSet.Tables.Count = 0 Then Return Nothing
                Return tmpDataSet.Tables(0)
            Catch ex As Exception
                _lastError = _processError(ex)
                ' Errors are rethrown with the table name, the SQL and the processed message, and
                ' LastException keeps the processed error.
                Throw New LocalizedException(ex, StringTable.GetString52(), aTableName, aSqlSentence, _lastError.Message)
            End Try
        End Function

        Private Function _createDataTableColumnsExtendedProperties(ByVal aTableName As String, Optional ByVal ExtendedProperty As String = "") As DataTable
            Try
                Dim tmpDataSet As DataSet
                ' The table name and the optional property are formatted into the StringTable SQL
                ' templates. Under Option Compare Text, an ExtendedProperty equal to GetString5 in
                ' any case skips the filter.
                Dim sqlSentence As String = StringTable.GetString53() &
                    String.Format(StringTable.GetString54(), aTableName)
                If Not ExtendedProperty = StringTable.GetString5() Then
                    sqlSentence &= String.Format(StringTable.GetString55(), ExtendedProperty)
                End If

                tmpDataSet = _createDataset(Nothing, sqlSentence, aTableName, 0, 0, Nothing)
                If tmpDataSet Is Nothing Then Return Nothing
                If tmpDataSet.Tables.Count = 0 Then Return Nothing
                Return tmpDataSet.Tables(0)
            Catch ex As Exception
                _lastError = _processError(ex)
                Throw New LocalizedException(ex, StringTable.GetString56(), aTableName, _lastError.Message)
            End Try
        End Function

        ''' <summary>
        ''' Loads the SQL result into a new or given DataSet, with optional paging. Success leaves
        ''' LastException empty unless FillSchema failed.
        ''' </summary>
        Private Function _createDataset(ByVal aDataSet As DataSet, ByVal aSqlSentence As String, ByVal aTableName As String, Optional ByVal aStartPage As Integer = 0, Optional ByVal aPageSize As Integer = 0, Optional ByVal [params] As List(Of Common.DbParameter) = Nothing) As DataSet
            Dim TableOffset As Integer
            Try
                _lastError = Nothing
                ' Nothing or GetString5 as the SQL records an error and returns Nothing without
                ' throwing, which _createDataTable passes on as Nothing.
                If aSqlSentence Is Nothing OrElse aSqlSentence = StringTable.GetString5() Then
                    _lastError = New LocalizedException(StringTable.GetString57(), LocalizedException.SeverityTypes.Error)
                    Return Nothing
                End If
                If ParseLinkedServers Then _translateLinkedServer(aSqlSentence)

                ' Every adapter gets a fresh clone of params, because attaching a parameter to one
                ' command binds it there, and this method may build up to four adapters from the
                ' same list.
                Dim daTable As Common.DbDataAdapter = DataAdapter(aSqlSentence, SQLUtilities.cloneSQLParams([params]))

                Dim dsDataset As DataSet
                If aDataSet Is Nothing Then
                    dsDataset = New DataSet
                Else
                    dsDataset = aDataSet
                    TableOffset = dsDataset.Tables.Count
                End If

                Dim tableName As String
                If aTableName = StringTable.GetString5() Then
                    ' TableOffset stays 0 for a new DataSet, so the default name is GetString58
                    ' alone. With n tables already present, the name is GetString58 followed by
                    ' n-1; a DataSet holding 3 tables gets GetString58 followed by 2.
                    tableName = CStr(IIf(TableOffset = 0, StringTable.GetString58(), StringTable.GetString58() & CStr(TableOffset - 1)))
                Else
                    tableName = aTableName
                End If

                If aPageSize = 0 Then
                    daTable.Fill(dsDataset, tableName)
                Else
                    Dim adoCadena As String = StringTable.GetString5()
                    Try
                        ' The first choice is the connector's paging SQL starting at row
                        ' aStartPage*aPageSize, and Fill keeps at most aPageSize rows of its
                        ' result. Example: page 2 of size 50 asks for rows from 100.
                        adoCadena = _getPaginatedSql(aSqlSentence, aStartPage * aPageSize, aPageSize)
                        daTable = DataAdapter(adoCadena, SQLUtilities.cloneSQLParams([params]))
                        daTable.Fill(dsDataset, 0, aPageSize, tableName)
                    Catch ex As Exception
                        ' If that fails, the row-number wrapper is tried with bounds startRow and
                        ' startRow plus aPageSize, 100 and 150 in the example.
                        adoCadena = _getRowNumberPaginatedSql(aSqlSentence, aStartPage * aPageSize, aStartPage * aPageSize + aPageSize, SQLUtilities.cloneSQLParams([params]))
                        If Not Util.IsBlank(adoCadena) Then
                            Try
                                daTable = DataAdapter(adoCadena, SQLUtilities.cloneSQLParams([params]))
                                daTable.Fill(dsDataset, tableName)
                            Catch ex2 As Exception
                                ' As a last resort the unpaged SQL runs, and Fill skips the first
                                ' aStartPage*aPageSize rows and keeps the next aPageSize, so rows
                                ' before the page are read and discarded on the client.
                                daTable = DataAdapter(aSqlSentence, SQLUtilities.cloneSQLParams([params]))
                                daTable.Fill(dsDataset, aStartPage * aPageSize, aPageSize, tableName)
                            End Try
                        Else
                            daTable = DataAdapter(aSqlSentence, SQLUtilities.cloneSQLParams([params]))
                            daTable.Fill(dsDataset, aStartPage * aPageSize, aPageSize, tableName)
                        End If
                    End Try
                End If

                Try
                    ' A FillSchema failure is only recorded; the filled DataSet is still returned,
                    ' with LastException set.
                    If _blFillSchema Then daTable.FillSchema(dsDataset, SchemaType.Source, tableName)
                Catch ex As Exception
                    _lastError = New LocalizedException(ex, StringTable.GetString59(), LocalizedException.SeverityTypes.Error)
                End Try

                If Not daTable Is Nothing Then
                    ' Disposing the last adapter also disposes the one that CurrentDataAdapter
                    ' holds.
                    daTable.Dispose()
                End If
                Return dsDataset
            Catch ex As Exception
                _lastError = _processError(ex)
                Throw New LocalizedException(ex, StringTable.GetString60(), aSqlSentence, _lastError.Message)
            End Try
        End Function

        ''' <summary>Convierte los valores inline de la sentencia en par&#225;metros y traduce las conexiones enlazadas.</summary>
        Private Sub _parseParams(ByRef SqlSentence As String, ByRef [params] As List(Of Common.DbParameter))
            ' Runs only when the lower-cased SQL contains GetString20. Each GetString61 match,
            ' trimmed of braces and tildes at both ends, is first compared with the configured
            ' connection names, ignoring case.
            Try
                If SqlSentence.ToLower.Contains(StringTable.GetString20()) Then
                    Dim matchPattern As New Text.RegularExpressions.Regex(StringTable.GetString61())

                    ' A Nothing list is replaced by a new one, and since params is ByRef the
                    ' caller receives that list with the added parameters.
                    If [params] Is Nothing Then [params] = New List(Of Common.DbParameter)
                    Dim localConnectionName As Object = Nothing
                    For Each cnnStr As ConnectionStringSettings In ConfigurationManager.ConnectionStrings
                        If cnnStr.ConnectionString.ToLower() = ConnectString.ToLower() Then localConnectionName = cnnStr.Name
                    Next
                    For Each m As System.Text.RegularExpressions.Match In matchPattern.Matches(SqlSentence)

                        Dim tmpConn As String = m.Value.TrimStart("{"c).TrimEnd("}"c).TrimStart("~"c).TrimEnd("~"c)
                        Dim IsRegularLinkMatch As Boolean = False

                        For Each cnnStr As ConnectionStringSettings In ConfigurationManager.ConnectionStrings
                            If tmpConn.ToLower = cnnStr.Name.ToLower Then
                                IsRegularLinkMatch = True
                                ' The target connection string is read by the builder of its
                                ' own provider. A parse failure ends in the LocalizedException
                                ' below.
                                Dim strCatalog As String = DbProvider.InitialCatalog(cnnStr)

                                ' If the current connection has an entry in Extends.LinkedServers
                                ' that lists this target, the catalog is prefixed with the related
                                ' value and GetString19.
                                If localConnectionName IsNot Nothing AndAlso Extends.LinkedServers.Contains(localConnectionName.ToString) AndAlso
                                   Extends.LinkedServers(localConnectionName.ToString()).RelatedConnections.Contains(tmpConn) Then
                                    strCatalog = Extends.LinkedServers(localConnectionName.ToString()).RelatedConnections(tmpConn).ToString() & StringTable.GetString19() & DbProvider.InitialCatalog(cnnStr)
                                End If

                                ' With ParseLinkedServers False, the connection token is left in
                                ' the SQL, but it still counts as matched and is not read as a
                                ' parameter.
                                If ParseLinkedServers Then
                                    SqlSentence = SqlSentence.Replace(m.Value, strCatalog)
                                End If
                            End If
                        Next

                        If Not IsRegularLinkMatch Then
                            ' A token that names no connection is read as an inline parameter:
                            ' fields separated by GetString62 give the name, a DbType number, a
                            ' size and the value, and the first character of the name field is
                            ' dropped. The parameter name gets the connector's
                            ' ParameterNamePrefix.
                            Dim param_name As String = _connector.ParameterNamePrefix & tmpConn.Substring(1, tmpConn.IndexOf(StringTable.GetString62()) - 1)
                            tmpConn = tmpConn.Substring(tmpConn.IndexOf(StringTable.GetString62()) + 1)
                            ' The number is cast straight to DbType, so 11 gives DbType.Int32 and
                            ' 7 gives DbType.Decimal; a type or size field that is not an integer
                            ' throws and ends in the LocalizedException below.
                            Dim paramType As DbType = CType(CInt(tmpConn.Substring(0, tmpConn.IndexOf(StringTable.GetString62()))), DbType)
                            tmpConn = tmpConn.Substring(tmpConn.IndexOf(StringTable.GetString62()) + 1)
                            Dim size As String = tmpConn.Substring(0, tmpConn.IndexOf(StringTable.GetString62()))
                            tmpConn = tmpConn.Substring(tmpConn.IndexOf(StringTable.GetString62()) + 1)
                            Dim value As String = tmpConn
                            Dim nparametro As Common.DbParameter = _connector.GetDbParameter(param_name, paramType, CInt(size))
                            ' ConvertValue turns the text into a Double for the decimal and
                            ' floating types; every other type keeps the text.
                            nparametro.Value = ConvertValue(value, nparametro.DbType)
                            [params].Add(nparametro)

                            ' Replace swaps every occurrence of the token for the connector's
                            ' ParameterBindPrefix plus the parameter name, so the SQL placeholder
                            ' and the parameter share one name.
                            SqlSentence = SqlSentence.Replace(m.Value, _connector.ParameterBindPrefix & param_name)
                        End If
                    Next

                End If
            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString63(), LocalizedException.SeverityTypes.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Uses the same connection lookup as _parseParams, but with the GetString64 pattern and no
        ''' parameter handling. Tokens that name no configured connection stay in the text, and
        ''' callers often run it several times on one sentence.
        ''' </summary>
        Private Sub _translateLinkedServer(ByRef SqlSentence As String)
            Try
                If SqlSentence.ToLower.Contains(StringTable.GetString20()) Then
                    Dim matchPattern As New Text.RegularExpressions.Regex(StringTable.GetString64())
                    Dim localConnectionName As Object = Nothing
                    For Each cnnStr As ConnectionStringSettings In ConfigurationManager.ConnectionStrings
                        If cnnStr.ConnectionString.ToLower() = ConnectString.ToLower() Then localConnectionName = cnnStr.Name
                    Next
                    For Each m As System.Text.RegularExpressions.Match In matchPattern.Matches(SqlSentence)
                        Dim tmpConn As String = m.Value.TrimStart("{"c).TrimEnd("}"c).TrimStart("~"c).TrimEnd("~"c)
                        For Each cnnStr As ConnectionStringSettings In ConfigurationManager.ConnectionStrings
                            If tmpConn.ToLower = cnnStr.Name.ToLower Then
                                Dim strCatalog As String = DbProvider.InitialCatalog(cnnStr)

                                If localConnectionName IsNot Nothing AndAlso Extends.LinkedServers.Contains(localConnectionName.ToString) AndAlso
                                   Extends.LinkedServers(localConnectionName.ToString()).RelatedConnections.Contains(tmpConn) Then
                                    strCatalog = Extends.LinkedServers(localConnectionName.ToString()).RelatedConnections(tmpConn).ToString() & StringTable.GetString19() & DbProvider.InitialCatalog(cnnStr)
                                End If

                                SqlSentence = SqlSentence.Replace(m.Value, strCatalog)
                            End If
                        Next
                    Next

                End If
            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString65(), LocalizedException.SeverityTypes.Error)
            End Try
        End Sub

        ''' <summary>
        ''' For Currency, Decimal, Double and Single, GetString19 in the text is replaced by
        ''' GetString4 and the result is converted with CDbl under the current culture, giving a
        ''' Double even for Decimal. Every other type returns Value unchanged, and a Nothing Value
        ''' throws for the listed types.
        ''' </summary>
        Public Function ConvertValue(Value As Object, ByVal dbType As DbType) As Object
            Select Case dbType
                Case DbType.Currency, DbType.Decimal, DbType.Double, DbType.Single
                    Return CDbl(Value.ToString.Replace(StringTable.GetString19(), StringTable.GetString4()))
                Case Else
                    Return Value
            End Select
        End Function

        Private Function _getPaginatedSql(ByVal sentence As String, ByVal startRow As Integer, ByVal pageSize As Integer) As String
            Return _connector.GetPaginatedSql(sentence, startRow, pageSize)
        End Function

        ''' <summary>
        ''' startRow and endRow are row bounds: the first and the last row, for example 100 and 150
        ''' for page 2 of 50.
        ''' </summary>
        Private Function _getRowNumberPaginatedSql(ByVal sentence As String, ByVal startRow As Integer, ByVal endRow As Integer, ByVal [params] As List(Of Common.DbParameter)) As String
            Dim result, Cadena, CadenaOrderBy As String
            Dim probe As DataSet
            Dim resultado, columnasFormato As StringBuilder
            Dim array_fields_alias As String()
            Dim campoorderby, alias_campos_order_by1, array_fields_alias1 As ArrayList
            Dim INICopias_y_alias, FINCopias_Y_Orderby, existesinalias, CadenaFinal2, RANDOM_DATA As String
            Try
                Cadena = sentence
                ' ProcessOrderBy takes the ORDER BY part of the sentence; it decides the row
                ' numbering and is removed from the inner query further down.
                CadenaOrderBy = SQLUtilities.ProcessOrderBy(sentence)

                ' This probe runs the sentence once, with GetString66 added through
                ' SQLUtilities.AddWhere, only to read its column list into probe. It is a real round
                ' trip before the paged query.
                Dim adapter As Common.DbDataAdapter = DataAdapter(SQLUtilities.AddWhere(sentence, StringTable.GetString66(), True), [params])
                probe = New DataSet
                adapter.Fill(probe)

                resultado = New StringBuilder
                columnasFormato = New StringBuilder
                ' resultado gets each column name followed by GetString4, and columnasFormato gets
                ' each name between GetString67 and GetString68, forming the outer select list.
                For Each Column As DataColumn In probe.Tables(0).Columns
                    resultado.Append(Column.ColumnName & StringTable.GetString4())
                    columnasFormato.Append(StringTable.GetString67() & Column.ColumnName & StringTable.GetString68())
                Next

                ' Without an ORDER BY, the first column of the probe result is used, between
                ' GetString69 and GetString70.
                If Util.IsBlank(CadenaOrderBy) Then
                    CadenaOrderBy = StringTable.GetString69() & resultado.ToString.Trim(","c).Split(","c)(0) & StringTable.GetString70()
                End If

                ' GetString71 is removed from the order clause, ignoring case, and the rest is
                ' split on commas. Each part is then stripped of the GetString72, GetString73,
                ' GetString3, GetString11, GetString67 and GetString70 fragments, leaving bare
                ' field references.
                array_fields_alias = Replace(CadenaOrderBy, StringTable.GetString71(), StringTable.GetString5(), 1, -1, CompareMethod.Text).Split(","c)
                For H As Integer = 0 To array_fields_alias.Length - 1
                    array_fields_alias(H) = Replace(array_fields_alias(H).Trim, StringTable.GetString72(), StringTable.GetString5(), 1, -1, CompareMethod.Text)
                    array_fields_alias(H) = Replace(array_fields_alias(H).Trim, StringTable.GetString73(), StringTable.GetString5(), 1, -1, CompareMethod.Text)
                    array_fields_alias(H) = Replace(array_fields_alias(H).Trim, StringTable.GetString3(), StringTable.GetString5(), 1, -1, CompareMethod.Text)
                    array_fields_alias(H) = Replace(array_fields_alias(H).Trim, StringTable.GetString11(), StringTable.GetString5(), 1, -1, CompareMethod.Text)
                    array_fields_alias(H) = Replace(array_fields_alias(H).Trim, StringTable.GetString67(), StringTable.GetString5(), 1, -1, CompareMethod.Text)
                    array_fields_alias(H) = Replace(array_fields_alias(H).Trim, StringTable.GetString70(), StringTable.GetString5(), 1, -1, CompareMethod.Text)
                    array_fields_alias(H) = array_fields_alias(H).Trim
                Next

                campoorderby = New ArrayList
                alias_campos_order_by1 = New ArrayList
                array_fields_alias1 = New ArrayList

                For H As Integer = 0 To array_fields_alias.Length - 1
                    ' campo con alias de tabla
                    If array_fields_alias(H).ToString.Contains(StringTable.GetString19()) AndAlso array_fields_alias(H).Split("."c)(1) <> StringTable.GetString5() Then
                        alias_campos_order_by1.Add(array_fields_alias(H))
                        array_fields_alias(H) = array_fields_alias(H).Split("."c)(1)
                        array_fields_alias1.Add(array_fields_alias(H))
                    End If

                    ' An order field missing from the probe columns is added to the inner select
                    ' under a random alias. Cadena is rebuilt from StringTable fragments, the
                    ' field and the alias, followed by Cadena with its first six characters
                    ' dropped.
                    If Not _existField(probe, array_fields_alias(H).ToString) Then
                        Dim aleatorio As String = StringTable.GetString74() & CStr(Util.RandomNumber())
                        Cadena = StringTable.GetString75() & array_fields_alias(H).ToString.Trim & StringTable.GetString76() & aleatorio & StringTable.GetString77() & Right(Cadena, Cadena.Length - 6)
                        campoorderby.Add(aleatorio)
                    End If
                Next

                ' The random suffixes make clashes between the generated names and the sentence's
                ' own columns unlikely.
                INICopias_y_alias = StringTable.GetString78() & CStr(Util.RandomNumber())
                FINCopias_Y_Orderby = StringTable.GetString79() & CStr(Util.RandomNumber())

                existesinalias = CadenaOrderBy
                ' Qualified names in the order clause become GetString67, then the bare column,
                ' then GetString70, since the outer query sees only the inner query's column
                ' names.
                For I As Integer = 0 To alias_campos_order_by1.Count - 1
                    existesinalias = Replace(existesinalias, alias_campos_order_by1(I).ToString, StringTable.GetString67() & array_fields_alias1(I).ToString & StringTable.GetString70(), 1, -1, CompareMethod.Text)
                Next

                ' The inner query is the sentence without its original ORDER BY, formatted with
                ' the rewritten order and the two generated names.
                CadenaFinal2 = String.Format(StringTable.GetString80(), existesinalias, FINCopias_Y_Orderby, Cadena.Replace(CadenaOrderBy, StringTable.GetString5()), INICopias_y_alias)

                RANDOM_DATA = StringTable.GetString78() & CStr(Util.RandomNumber())

                ' The outer query selects the probed columns and keeps the row numbers between
                ' startRow and endRow, for example 100 and 150 for page 2 of 50.
                result = String.Format(StringTable.GetString81(), columnasFormato.ToString.Trim(","c), CadenaFinal2, RANDOM_DATA, FINCopias_Y_Orderby, startRow, endRow)
            Catch ex As Exception
                ' On any failure the result is GetString5, which _createDataset tests with
                ' Util.IsBlank before falling back to an unpaged Fill that skips rows on the
                ' client.
                result = StringTable.GetString5()
            End Try
            Return result
        End Function

        ''' <summary>Indica si el campo existe entre las columnas de la primera tabla del DataSet.</summary>
        Private Function _existField(ByVal aDataSet As DataSet, ByVal atributo As String) As Boolean
            ' Compares trimmed, lower-cased names with the columns of the first table only; a
            ' blank name never matches.
            For Each column As DataColumn In aDataSet.Tables(0).Columns
                If Not Util.IsBlank(atributo.Trim) AndAlso column.ColumnName.ToLower = atributo.Trim.ToLower Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Builds the command, sets its parameters, runs it with ExecuteNonQuery and copies outputs
        ''' back to aList. Returns the connector's result, or False with the processed error in
        ''' LastException.
        ''' </summary>
        Private Function _executeStored(ByVal aStored As String, ByVal aList As Utilities.General.BaseCollection, ByVal aSetReturnFailValues As Boolean, Optional ByRef aExists As Boolean = True) As Boolean
            Dim adoComObj As Common.DbCommand = Nothing
            Dim rowsAffected As Integer
            Try
                _lastError = Nothing
                adoComObj = _createStored(aStored, aExists)
                ' Cleared after _createStored, because the derive connection opened there can also
                ' raise info messages; only messages from the run below count.
                ErrorMessage = Nothing

                If adoComObj Is Nothing Then
                    _lastError = New LocalizedException(StringTable.GetString82(), LocalizedException.SeverityTypes.Error)
                    Return False
                End If

                ' _setParameters throws rather than returning False, so its errors reach the Catch
                ' below.
                If Not _setParameters(adoComObj, aList, aSetReturnFailValues) Then Return False

                If Not InTrans AndAlso adoComObj.Connection.State = ConnectionState.Closed Then adoComObj.Connection.Open()
                rowsAffected = adoComObj.ExecuteNonQuery()
                ' Output values are already on the parameter objects once ExecuteNonQuery returns,
                ' so the per-call connection can be released before they are read.
                If Not InTrans AndAlso Not KeepOpen Then adoComObj.Connection.Dispose()

                If Not Util.IsBlank(ErrorMessage) Then
                    _lastError = New Exception(ErrorMessage)
                    ErrorMessage = Nothing
                End If

                ' Outputs are read when rows were affected or no message arrived. Example: a
                ' message with 3 rows affected still reads outputs and returns the connector's
                ' result, while LastException holds the message; a message with 0 rows returns
                ' False.
                If rowsAffected > 0 OrElse _lastError Is Nothing Then
                    Return _getOutputParameters(adoComObj, aList, aSetReturnFailValues)
                Else
                    Return False
                End If
            Catch ex As Exception
                _lastError = _processError(ex)
                Return False
            Finally
                If Not adoComObj Is Nothing Then
                    If Not Me.InTrans AndAlso Not Me.KeepOpen Then
                        adoComObj.Connection.Dispose()
                        adoComObj.Dispose()
                    End If
                End If
            End Try
        End Function

        ''' <summary>
        ''' Passes aExists as True, so callers of this overload learn nothing about whether the
        ''' procedure exists.
        ''' </summary>
        Private Function _executeStoredResult(ByVal aStored As String, ByVal aList As Utilities.General.BaseCollection, ByRef aResult As DataTable, ByVal aSetReturnFailValues As Boolean) As Boolean
            Return _executeStoredResult(aStored, aList, aResult, aSetReturnFailValues, True)
        End Function

        Private Function _executeStoredResult(ByVal aStored As String, ByVal aList As Utilities.General.BaseCollection, ByRef aResult As DataTable, ByVal aSetReturnFailValues As Boolean, ByRef aExists As Boolean) As Boolean
            Dim adoComObj As Common.DbCommand = Nothing
            Try
                ' As in _executeStored, ErrorMessage is cleared after the derive step, so only
                ' messages from the run count.
                adoComObj = _createStored(aStored, aExists)
                _lastError = Nothing
                ErrorMessage = Nothing
                If adoComObj Is Nothing Then
                    _lastError = New LocalizedException(StringTable.GetString83(), LocalizedException.SeverityTypes.Error)
                    Return False
                End If
                If Not _setParameters(adoComObj, aList, aSetReturnFailValues) Then Return False

                If Not InTrans AndAlso adoComObj.Connection.State = ConnectionState.Closed Then adoComObj.Connection.Open()
                ' _readDataTable closes the reader before returning; providers make output
                ' parameter values available only after that, in time for _getOutputParameters.
                aResult = _readDataTable(adoComObj)

                If Not Util.IsBlank(ErrorMessage) Then
                    _lastError = New Exception(ErrorMessage)
                End If
                ErrorMessage = Nothing
                If _lastError Is Nothing Then
                    ' The connector judges the procedure result. A False result records
                    ' GetString84, but output parameters are copied into aList either way.
                    Dim resultado As Boolean = _connector.GetStoredResult(adoComObj)
                    If Not resultado Then _lastError = New LocalizedException(StringTable.GetString84(), LocalizedException.SeverityTypes.Error)
                    _getOutputParameters(adoComObj, aList, aSetReturnFailValues)
                    Return resultado
                Else
                    Return False
                End If
            Catch ex As Exception
                _lastError = _processError(ex)
                Return False
            Finally
                If Not adoComObj Is Nothing Then
                    If Not Me.InTrans AndAlso Not Me.KeepOpen Then
                        adoComObj.Connection.Dispose()
                        adoComObj.Dispose()
                    End If
                End If
            End Try
        End Function

        ''' <summary>
        ''' Passes aExists as True, like the DataTable counterpart.
        ''' </summary>
        Private Function _executeStoredResult(ByVal aStored As String, ByVal aList As Utilities.General.BaseCollection, ByRef aResult As DataSet, ByVal TableNames As String, ByVal aSetReturnFailValues As Boolean) As Boolean
            Return _executeStoredResult(aStored, aList, aResult, TableNames, aSetReturnFailValues, True)
        End Function

        Private Function _executeStoredResult(ByVal aStored As String, ByVal aList As Utilities.General.BaseCollection, ByRef aResult As DataSet, ByVal TableNames As String, ByVal aSetReturnFailValues As Boolean, ByRef aExists As Boolean) As Boolean
            Dim adoComObj As Common.DbCommand = Nothing
            Try
                adoComObj = _createStored(aStored, aExists)
                ErrorMessage = Nothing
                If adoComObj Is Nothing Then
                    _lastError = New LocalizedException(StringTable.GetString83(), LocalizedException.SeverityTypes.Error)
                    Return False
                End If
                If Not _setParameters(adoComObj, aList, aSetReturnFailValues) Then Return False

                If Not InTrans AndAlso adoComObj.Connection.State = ConnectionState.Closed Then adoComObj.Connection.Open()
                aResult = _readDataSet(adoComObj, TableNames)

                If Not Util.IsBlank(ErrorMessage) Then
                    _lastError = New Exception(ErrorMessage)
                End If
                ErrorMessage = Nothing
                Dim storedeResult As Boolean = False
                ' Here the result is parameter 0's value read as a Boolean, instead of asking the
                ' connector; a DBNull there fails CBool and ends in the Catch with False.
                If adoComObj.Parameters.Count > 0 AndAlso adoComObj.Parameters(0).Value IsNot Nothing Then storedeResult = CBool(adoComObj.Parameters(0).Value)
                If storedeResult Then
                    _getOutputParameters(adoComObj, aList, aSetReturnFailValues)
                    Return storedeResult
                Else
                    ' This overload does not clear LastException at its start, so an error already
                    ' recorded is kept, and GetString84 is set only when none is.
                    If _lastError Is Nothing Then _lastError = New LocalizedException(StringTable.GetString84(), LocalizedException.SeverityTypes.Error)
                    Return False
                End If
            Catch ex As Exception
                _lastError = _processError(ex)
                Return False
            Finally
                If Not adoComObj Is Nothing Then
                    If Not Me.InTrans AndAlso Not Me.KeepOpen Then
                        adoComObj.Connection.Dispose()
                        adoComObj.Dispose()
                    End If
                End If
            End Try
        End Function

        ''' <summary>Crea una conexi&#243;n nueva, descifrando la cadena de conexi&#243;n si es necesario.</summary>
        Private Function CreateConnection(ByVal openIt As Boolean) As Common.DbConnection
            Try
                Dim connString As String
                Dim connection As Common.DbConnection
                Try
                    ' A connection string containing any of three StringTable fragments, ignoring
                    ' case, is used as it is. Anything else goes through Encryption.DeCrypt, and
                    ' if that throws, the stored string is used unchanged.
                    If _cnString.ToLower.Contains(StringTable.GetString85()) OrElse _cnString.ToLower.Contains(StringTable.GetString86()) OrElse _cnString.ToLower.Contains(StringTable.GetString87()) Then
                        connString = _cnString
                    Else
                        connString = New Encryption().DeCrypt(_cnString)
                    End If
                Catch ex As Exception
                    connString = _cnString
                End Try

                connection = _connector.GetDbConnection(connString)
                ' Info-message handlers are attached by engine so that ErrorMessage collects
                ' engine messages; each cast requires the connector to return that engine's
                ' connection class.
                If _DBType = eDBType.SQL Then
                    AddHandler CType(connection, SqlClient.SqlConnection).InfoMessage, AddressOf OnSqlInfoMessage
                ElseIf _DBType = eDBType.MYSQL Then
                    AddHandler CType(connection, MySqlConnection).InfoMessage, AddressOf OnMySqlInfoMessage
                ElseIf _DBType = eDBType.ORACLE Then
                    AddHandler CType(connection, OracleConnection).InfoMessage, AddressOf OnOracleInfoMessage
                End If
                ' StateChange is attached before any Open, so the SQLInstructions statements also
                ' run on this connection's first open, including when openIt is True below.
                AddHandler connection.StateChange, AddressOf OnConnectionStateChange
                If openIt Then connection.Open()
                Return connection
            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString88(), LocalizedException.SeverityTypes.Error)
            End Try
        End Function

        ''' <summary>Crea una copia del par&#225;metro indicado.</summary>
        Private Function _createParameter(ByVal source As Common.DbParameter) As Common.DbParameter
            ' Copies the parameter definition into a new parameter of the current engine. The
            ' provider-specific type is set after DbType because setting it adjusts DbType on
            ' these provider parameters, so both end up matching the source; the casts require
            ' source to come from the same provider.
            Dim newParam As Common.DbParameter = _connector.GetDbParameter()
            newParam.DbType = source.DbType
            newParam.Direction = source.Direction
            newParam.IsNullable = source.IsNullable
            newParam.ParameterName = source.ParameterName
            newParam.Precision = source.Precision
            newParam.Scale = source.Scale
            newParam.Size = source.Size
            newParam.SourceColumn = source.SourceColumn
            newParam.SourceVersion = source.SourceVersion
            If TypeOf newParam Is SqlClient.SqlParameter Then
                CType(newParam, SqlClient.SqlParameter).SqlDbType = CType(source, SqlClient.SqlParameter).SqlDbType
            ElseIf TypeOf newParam Is MySqlParameter Then
                CType(newParam, MySqlParameter).MySqlDbType = CType(source, MySqlParameter).MySqlDbType
            ElseIf TypeOf newParam Is OracleParameter Then
                CType(newParam, OracleParameter).OracleDbType = CType(source, OracleParameter).OracleDbType
            End If
            newParam.Value = source.Value
            Return newParam
        End Function

        Private Sub OnSqlInfoMessage(ByVal sender As Object, ByVal e As SqlClient.SqlInfoMessageEventArgs)
            ' Only messages whose first error has Number 0 are kept, and each one replaces the
            ' previous ErrorMessage.
            If e.Errors.Count > 0 AndAlso e.Errors(0).Number = 0 Then
                ErrorMessage = e.Message
            End If
        End Sub

        Private Sub OnMySqlInfoMessage(ByVal sender As Object, ByVal e As MySqlInfoMessageEventArgs)
            If e.errors.Count() > 0 Then
                Dim mySqlErr As MySqlError = e.errors(0)
                ' MySQL messages are kept unless the first error's level, lower-cased, equals
                ' GetString89.
                If mySqlErr.Level.ToLower <> StringTable.GetString89() Then
                    ErrorMessage = mySqlErr.Message
                End If
            End If
        End Sub

        Private Sub OnOracleInfoMessage(ByVal sender As Object, ByVal e As OracleInfoMessageEventArgs)
            ' Same rule as for SQL: only messages whose first error has Number 0 are kept.
            If e.Errors.Count > 0 AndAlso e.Errors(0).Number = 0 Then
                ErrorMessage = e.Message
            End If
        End Sub

        ''' <summary>Ejecuta las instrucciones SQL de contexto cada vez que se abre una conexi&#243;n.</summary>
        Private Sub OnConnectionStateChange(ByVal sender As Object, ByVal e As StateChangeEventArgs)
            ' Every SQLInstructions entry runs each time any connection this class creates becomes
            ' Open (SqlClient raises Closed-to-Open; MySql.Data raises Closed-to-Connecting, then
            ' Open-to-Open), including the derive connections in _executeStoredFill and the
            ' one in canConnect. The entries run inside Open, before the caller's statement and
            ' before any transaction begins. An error in one propagates out of the Open call.
            If SQLInstructions IsNot Nothing AndAlso e.CurrentState = ConnectionState.Open Then
                For i As Integer = 0 To SQLInstructions.Count - 1
                    ' Each statement runs on the connection that raised the event, with no
                    ' transaction and the provider default timeout, and its command is disposed
                    ' right after.
                    Dim cmd As Common.DbCommand = _connector.GetDbCommand(SQLInstructions(i).ToString, CType(sender, Common.DbConnection))
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                Next
            End If
        End Sub

        Private Function _executeRecordCount(ByVal aSqlSentence As String, ByVal [params] As List(Of Common.DbParameter)) As Integer
            Dim adoComObj As Common.DbCommand = Nothing
            Try
                ' The SQL without its ORDER BY is wrapped in the GetString90 template and read
                ' with ExecuteScalar as an Integer; OpenConnection(True) opens the connection, so
                ' no separate Open is needed.
                Dim sentence As String = String.Format(StringTable.GetString90(), SQLUtilities.RemoveOrderBy(aSqlSentence))
                adoComObj = _connector.GetDbCommand(sentence, OpenConnection(True))
                If _blInTrans Then adoComObj.Transaction = _adoTrans
                If Not [params] Is Nothing Then
                    For Each param As Common.DbParameter In [params]
                        ' The caller's parameter objects are attached to this command directly.
                        adoComObj.Parameters.Add(param)
                    Next
                End If
                Return CInt(adoComObj.ExecuteScalar())
            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString91(), LocalizedException.SeverityTypes.Error)
            Finally
                If Not adoComObj Is Nothing Then
                    If Not InTrans AndAlso Not KeepOpen Then
                        adoComObj.Connection.Dispose()
                        adoComObj.Dispose()
                    End If
                End If
            End Try
        End Function

        Private Function _readDataTable(ByVal aComObj As Common.DbCommand) As DataTable
            Try
                ' DataTable.Load reads only the first result set.
                Using aDataReader As Common.DbDataReader = aComObj.ExecuteReader
                    Dim aDataTable As New DataTable
                    aDataTable.Load(aDataReader)
                    aDataReader.Close()
                    Return aDataTable
                End Using
            Catch ex As Exception
                Throw New LocalizedException(ex, LocalizedException.SeverityTypes.Error)
            End Try
        End Function

        Private Function _readDataSet(ByVal aComObj As Common.DbCommand, ByVal aTableNames As String) As DataSet
            Try
                Using aDataReader As Common.DbDataReader = aComObj.ExecuteReader
                    Dim aDataSet As New DataSet()
                    ' DataSet.Load gives the result sets the names from aTableNames, in order;
                    ' OverwriteChanges replaces any existing row values.
                    aDataSet.Load(aDataReader, LoadOption.OverwriteChanges, aTableNames.Split(","c))
                    aDataReader.Close()
                    Return aDataSet
                End Using
            Catch ex As Exception
                Throw New LocalizedException(ex, LocalizedException.SeverityTypes.Error)
            End Try
        End Function

        ''' <summary>Obtiene un comando con los par&#225;metros derivados del proceso almacenado.</summary>
        Private Function _executeStoredFill(ByVal aSqlSentence As String) As Common.DbCommand
            ' Opens a dedicated connection outside any transaction so the connector can derive the
            ' procedure's parameters. The command is returned only to carry those parameter
            ' definitions; its connection is already closed and disposed by then.
            Dim mStoredCommand As Common.DbCommand = Nothing
            Dim mStoredCommandError As Exception = Nothing
            Try
                Using aConnection As Common.DbConnection = CreateConnection(False)
                    Try
                        Try
                            mStoredCommand = _connector.GetDbCommand(aSqlSentence, aConnection)
                            With mStoredCommand
                                .CommandType = CommandType.StoredProcedure
                                ' Deriving needs an open connection. Opening it fires
                                ' OnConnectionStateChange, so the SQLInstructions statements run
                                ' here too.
                                If .Connection.State = ConnectionState.Closed Then .Connection.Open()
                                _connector.DeriveParameters(mStoredCommand)
                            End With
                        Catch ex As Exception
                            ' The error is held and rethrown after the connection is closed,
                            ' keeping its original type, so StoredExist and _createStored can
                            ' recognise InvalidOperationException.
                            mStoredCommandError = ex
                        End Try
                    Finally
                        aConnection.Close()
                        aConnection.Dispose()
                    End Try
                End Using
            Catch ex As Exception
                Throw ex
            End Try
            If Not mStoredCommandError Is Nothing Then Throw mStoredCommandError
            Return mStoredCommand
        End Function

#End Region

    End Class

End Namespace
