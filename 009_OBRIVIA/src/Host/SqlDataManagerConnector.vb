Imports OBRIVIA.Data
Imports System.Data.Common
Imports Microsoft.SqlServer.TransactSql

Namespace Host
    ''' <summary>
    ''' Implements IDataManagerConnector for SQL Server through the SqlClient provider types. SQL
    ''' fragments, quote tokens and error-message prefixes all come from Resources.StringTable. The
    ''' ScriptDom T-SQL parser is used to classify statement text. Several methods rethrow failures
    ''' as InvalidOperationException with a string-table prefix.
    ''' </summary>
    Class SqlDataManagerConnector
        Implements IDataManagerConnector

        ''' <summary>
        ''' Each of the four token properties reads its string-table entry on every call. Nothing is
        ''' cached, and the connector holds no state of its own.
        ''' </summary>
        Public ReadOnly Property ParameterNamePrefix As String Implements IDataManagerConnector.ParameterNamePrefix
            Get
                Return Resources.StringTable.GetString198()
            End Get
        End Property

        Public ReadOnly Property ParameterBindPrefix As String Implements IDataManagerConnector.ParameterBindPrefix
            Get
                Return Resources.StringTable.GetString5()
            End Get
        End Property

        Public ReadOnly Property OpenQuote As String Implements IDataManagerConnector.OpenQuote
            Get
                Return Resources.StringTable.GetString67()
            End Get
        End Property

        Public ReadOnly Property CloseQuote As String Implements IDataManagerConnector.CloseQuote
            Get
                Return Resources.StringTable.GetString70()
            End Get
        End Property

        ''' <summary>
        ''' Returns and instance of a DbCommand
        ''' </summary>
        Public Function GetDbCommand() As Common.DbCommand Implements IDataManagerConnector.GetDbCommand
            ' Returns a new SqlCommand with no text or connection. The two-argument overload
            ' builds on it, so the concrete command type is created only here.
            Return New SqlClient.SqlCommand
        End Function

        ''' <summary>
        ''' Returns and instance of a DbCommand
        ''' </summary>

        Public Function GetDbCommand(ByVal aSQL As String, ByVal aConnection As Common.DbConnection) As Common.DbCommand Implements IDataManagerConnector.GetDbCommand
            Try
                Dim Cmd As Common.DbCommand
                ' Disposing the command does not close aConnection, so the caller must dispose
                ' both, as TestSql does in its Finally block.
                Cmd = GetDbCommand()
                Cmd.CommandText = aSQL
                Cmd.Connection = aConnection
                Return Cmd
            Catch ex As Exception
                ' Any exception while creating the command or assigning its text or connection is
                ' rethrown. The new message is a string-table prefix followed by the original
                ' message, and the original is kept as InnerException.
                Throw New InvalidOperationException(Resources.StringTable.GetString219() & ex.Message, ex)
            End Try
        End Function

        ''' <summary>
        ''' Returns and instance of a DbDataAdapter
        ''' </summary>

        Public Function GetDbDataAdapter(ByVal aSQL As String, ByVal aConnection As Common.DbConnection) As Common.DbDataAdapter Implements IDataManagerConnector.GetDbDataAdapter
            Try
                ' The adapter gets aSQL as its SelectCommand text on aConnection. Failures are
                ' wrapped the same way as in GetDbCommand.
                Return New SqlClient.SqlDataAdapter(aSQL, aConnection)
            Catch ex As Exception
                Throw New InvalidOperationException(Resources.StringTable.GetString220() & ex.Message, ex)
            End Try
        End Function

        ''' <summary>
        ''' Returns and instance of a DbConnection
        ''' </summary>

        Public Function GetDbConnection(ByVal aConnString As String) As Common.DbConnection Implements IDataManagerConnector.GetDbConnection
            Try
                ' The connection is only constructed, not opened. A malformed connection string
                ' makes the SqlConnection constructor throw, and that exception is wrapped here.
                Return New SqlClient.SqlConnection(aConnString)
            Catch ex As Exception
                Throw New InvalidOperationException(Resources.StringTable.GetString221() & ex.Message, ex)
            End Try
        End Function

        ''' <summary>
        ''' Returns an instance of a StandardDbType
        ''' </summary>

        Public Function GetStandardDbType(ByVal aNonStandardDbType As Integer) As DbType Implements IDataManagerConnector.GetStandardDbType

            ' Maps a provider type code to the generic DbType by letting SqlParameter do the
            ' conversion. The integer is assigned as SqlDbType, and reading DbType back gives
            ' SqlClient's own mapping; for example 8, which is SqlDbType.Int, comes back as
            ' DbType.Int32. There is no Try block, so a rejected code surfaces as whatever the
            ' setter throws.
            Dim aParam As SqlClient.SqlParameter
            aParam = New SqlClient.SqlParameter
            aParam.SqlDbType = aNonStandardDbType
            Return aParam.DbType

        End Function

        ''' <summary>
        ''' Insert en la tabla y devuelve el ID creado
        ''' </summary>

        Public Function InsertRowAndReturnIdentity( _
            ByVal aDataManager As DataManager,
            ByVal aTableName As String,
            ByVal aSQL As String) As Integer Implements IDataManagerConnector.InsertRowAndReturnIdentity

            Try

                ' Appends a string-table fragment to the caller's insert statement and runs the
                ' combined text through aDataManager.GetValue. The returned value is converted to
                ' Integer by the function's return type, and a failure of the query or of that
                ' conversion is wrapped as InvalidOperationException.
                Return aDataManager.GetValue(aSQL & Resources.StringTable.GetString222())

            Catch ex As Exception
                Throw New InvalidOperationException(Resources.StringTable.GetString223() & ex.Message, ex)
            End Try

        End Function

        ''' <summary>
        ''' Obtains the default values of a table
        ''' </summary>

        Public Function GetTableDefaults(ByVal aDataManager As DataManager, ByVal aTableName As String) As DataTable Implements IDataManagerConnector.GetTableDefaults
            ' Places aTableName unchanged between two string-table fragments and returns the
            ' DataTable that DataManager produces. Errors are not wrapped here.
            Return aDataManager.DataTable( _
                                                  Resources.StringTable.GetString224() & aTableName & Resources.StringTable.GetString206())
        End Function

        ''' <summary>
        ''' Private, but reachable through IDataManagerConnector.GetDbParameter. The sized overload
        ''' narrows its result back to SqlParameter, which works only because this returns a
        ''' SqlParameter.
        ''' </summary>
        Private Function GetDbParameter() As DbParameter Implements IDataManagerConnector.GetDbParameter
            Return New SqlClient.SqlParameter
        End Function

        ''' <summary>
        ''' Obtiene el schema de una tabla o procedimiento
        ''' </summary>

        Public Function GetObjectSchema( _
                ByVal aDataManager As DataManager,
                ByVal aObjectName As String) As DataTable Implements IDataManagerConnector.GetObjectSchema
            Try
                Dim aSchemaTable As DataTable = Nothing

                ' Executes the formatted query with SchemaOnly and KeyInfo, so the server returns
                ' column metadata including key information but no rows. GetSchemaTable then
                ' yields one row per result column.
                Using aReader As Common.DbDataReader = GetDbCommand( _
                    String.Format(Resources.StringTable.GetString225(), aObjectName), _
                        aDataManager.OpenConnection(True)).ExecuteReader(CommandBehavior.SchemaOnly Or CommandBehavior.KeyInfo)

                    aSchemaTable = aReader.GetSchemaTable
                    aReader.Close()
                End Using

                ' GetSchemaTable returns Nothing when the reader has no result set. In that case a
                ' second formatted query is executed normally and its schema is used instead; if
                ' that is also Nothing, the column checks below throw and the catch wraps the
                ' error.
                If aSchemaTable Is Nothing Then
                    Using aReader As Common.DbDataReader = GetDbCommand( _
                        String.Format(Resources.StringTable.GetString226(), aObjectName), _
                        aDataManager.OpenConnection(True)).ExecuteReader()

                        aSchemaTable = aReader.GetSchemaTable

                        aReader.Close()

                    End Using
                End If


                ' The two lookups share one prefix and differ only in suffix, and they supply the
                ' rows checked for the two flag columns below. Each is wrapped in a DataView only
                ' so its rows can be enumerated.
                Dim aPKTable As DataView = New DataView(aDataManager.DataTable( _
                                                                               Resources.StringTable.GetString227() & aObjectName & Resources.StringTable.GetString228()))

                Dim aFKTable As DataView = New DataView(aDataManager.DataTable( _
                                                                               Resources.StringTable.GetString227() & aObjectName & Resources.StringTable.GetString229()))


                'PK
                If Not aSchemaTable.Columns.Contains(Resources.StringTable.GetString181()) Then
                    ' The flag column is added and filled only when the schema table lacks it, so
                    ' a column of that name supplied by the reader is kept as is. Every schema row
                    ' starts False and turns True when any aPKTable row matches it.
                    aSchemaTable.Columns.Add(Resources.StringTable.GetString181(), GetType(Boolean))

                    For Each aNewRow As DataRow In aSchemaTable.Rows
                        aNewRow(Resources.StringTable.GetString181()) = False

                        For Each aRow As DataRowView In aPKTable
                            ' Compares one field of the lookup row with one field of the schema
                            ' row after ToLower on both, so values such as OrderID and orderid
                            ' count as equal. Exit For stops at the first hit, so the work is at
                            ' most schema rows times lookup rows.
                            If aRow(Resources.StringTable.GetString182()).ToString.ToLower.Equals( _
                            aNewRow(Resources.StringTable.GetString183()).ToString.ToLower) Then
                                aNewRow(Resources.StringTable.GetString181()) = True
                                Exit For
                            End If
                        Next
                    Next

                End If

                'FK
                If Not aSchemaTable.Columns.Contains(Resources.StringTable.GetString184()) Then
                    ' Same procedure as the block above, using aFKTable to fill the second flag
                    ' column.
                    aSchemaTable.Columns.Add(Resources.StringTable.GetString184(), GetType(Boolean))

                    For Each aNewRow As DataRow In aSchemaTable.Rows
                        aNewRow(Resources.StringTable.GetString184()) = False

                        For Each aRow As DataRowView In aFKTable
                            If aRow(Resources.StringTable.GetString182()).ToString.ToLower.Equals( _
                            aNewRow(Resources.StringTable.GetString183()).ToString.ToLower) Then
                                aNewRow(Resources.StringTable.GetString184()) = True
                                Exit For
                            End If
                        Next
                    Next

                End If

                Return aSchemaTable

            Catch ex As Exception
                ' Also covers failures from opening the connection and from both lookups.
                Throw New InvalidOperationException(Resources.StringTable.GetString230() & ex.Message, ex)

            End Try
        End Function

        Private Function GetDbParameter(ByVal aparameterName As String, _
            ByVal aDbType As DbType, ByVal aSize As Integer) As DbParameter Implements IDataManagerConnector.GetDbParameter
            Try
                ' Relies on the parameterless overload returning a SqlParameter, since the
                ' assignment narrows DbParameter to SqlParameter implicitly.
                Dim aNewParam As SqlClient.SqlParameter = _
                    GetDbParameter()

                aNewParam.ParameterName = aparameterName
                aNewParam.DbType = aDbType

                ' Setting DbType first lets SqlClient choose an SqlDbType. For DbType.Date the
                ' SqlDbType is then forced to SqlDbType.Date, whatever the DbType setter chose.
                If aDbType = DbType.Date Then
                    aNewParam.SqlDbType = SqlDbType.Date
                End If

                ' Size is applied after the types and is not checked here. A value of -1 is
                ' SqlClient's marker for max length, and values below -1 are rejected by
                ' SqlParameter and come back wrapped.
                aNewParam.Size = aSize

                Return aNewParam

            Catch ex As Exception
                Throw New InvalidOperationException(Resources.StringTable.GetString231() & ex.Message, ex)

            End Try

        End Function

        ''' <summary>
        ''' Joins fragment, aDataType, separator, aDataField and closing fragment verbatim. For
        ''' example, "int" and "Amount" appear in that order between the three string-table pieces.
        ''' </summary>
        Function ConvertFunctionString(ByVal aDataType As String, ByVal aDataField As String) As String Implements IDataManagerConnector.ConvertFunctionString
            Return Resources.StringTable.GetString186() & aDataType & Resources.StringTable.GetString4() & aDataField & Resources.StringTable.GetString11()
        End Function

        Function IsSelect(sql As String, ByRef aErrorMessage As String) As Boolean Implements IDataManagerConnector.IsSelect
            ' Parses first, then requires a single batch holding a single statement of the
            ' expected kind. Any exception, including a parse error from ParseString, goes to
            ' aErrorMessage with a False result, so this never throws. aErrorMessage is reset on
            ' entry, so a True result leaves it at that reset value.
            Try
                aErrorMessage = Resources.StringTable.GetString5()

                Dim statements As ScriptDom.TSqlScript = ParseString(sql)

                Return MatchesSingleStatementType(statements, Resources.StringTable.GetString232(), aErrorMessage)

            Catch ex As Exception
                aErrorMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Same as IsSelect, except the batch may hold several statements. Every one of them must
        ''' match, and a single non-matching statement makes the result False.
        ''' </summary>
        Function IsMultiSelect(sql As String, ByRef aErrorMessage As String) As Boolean Implements IDataManagerConnector.IsMultiSelect
            Try
                aErrorMessage = Resources.StringTable.GetString5()

                Dim statements As ScriptDom.TSqlScript = ParseString(sql)

                Return MatchesAllStatementsType(statements, Resources.StringTable.GetString232(), aErrorMessage)

            Catch ex As Exception
                aErrorMessage = ex.Message
                Return False
            End Try
        End Function


        Function IsInsert(sql As String, ByRef aErrorMessage As String) As Boolean Implements IDataManagerConnector.IsInsert
            Try
                aErrorMessage = Resources.StringTable.GetString5()

                Dim statements As ScriptDom.TSqlScript = ParseString(sql)

                Return MatchesSingleStatementType(statements, Resources.StringTable.GetString233(), aErrorMessage)
            Catch ex As Exception
                aErrorMessage = ex.Message
                Return False
            End Try
        End Function

        Function IsUpdate(sql As String, ByRef aErrorMessage As String) As Boolean Implements IDataManagerConnector.IsUpdate
            Try
                aErrorMessage = Resources.StringTable.GetString5()

                Dim statements As ScriptDom.TSqlScript = ParseString(sql)

                Return MatchesSingleStatementType(statements, Resources.StringTable.GetString234(), aErrorMessage)
            Catch ex As Exception
                aErrorMessage = ex.Message
                Return False
            End Try
        End Function

        Public Function IsDelete(sql As String, ByRef aErrorMessage As String) As Boolean Implements IDataManagerConnector.IsDelete
            Try
                aErrorMessage = Resources.StringTable.GetString5()

                Dim statements As ScriptDom.TSqlScript = ParseString(sql)

                Return MatchesSingleStatementType(statements, Resources.StringTable.GetString235(), aErrorMessage)
            Catch ex As Exception
                ' Unlike the other checks, the caught exception's message gets an extra
                ' string-table prefix here.
                aErrorMessage = Resources.StringTable.GetString236() & ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Checks run in a fixed order, each with its own message: no batch, more than one batch
        ''' (the parser splits batches at GO separators), no statement, more than one statement,
        ''' then the statement kind. The first failing check sets the message.
        ''' </summary>
        Function MatchesSingleStatementType(parsed As ScriptDom.TSqlScript, expectedType As String, ByRef aErrorMessage As String) As Boolean

            Try
                aErrorMessage = Resources.StringTable.GetString5()

                If parsed.Batches.Count = 0 Then
                    aErrorMessage = Resources.StringTable.GetString237()
                    Return False
                End If

                If parsed.Batches.Count > 1 Then
                    aErrorMessage = Resources.StringTable.GetString238()
                    Return False
                End If

                If parsed.Batches(0).Statements.Count = 0 Then
                    aErrorMessage = Resources.StringTable.GetString239()
                    Return False
                End If

                If parsed.Batches(0).Statements.Count > 1 Then
                    aErrorMessage = Resources.StringTable.GetString240()
                    Return False
                End If

                ' The kind test is a substring search in the statement's full class name,
                ' namespace included. The fragment therefore matches any ScriptDom class whose
                ' name contains it; a fragment as broad as "Statement" would accept every
                ' statement.
                If Not parsed.Batches(0).Statements(0).GetType().ToString().Contains(expectedType) Then
                    aErrorMessage = Resources.StringTable.GetString241() & expectedType
                    Return False
                End If

                Return True

            Catch ex As Exception
                aErrorMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Applies the same batch checks as MatchesSingleStatementType, with its own no-batch
        ''' message. Any number of statements is allowed as long as there is at least one.
        ''' </summary>
        Function MatchesAllStatementsType(parsed As ScriptDom.TSqlScript, expectedType As String, ByRef aErrorMessage As String) As Boolean

            Try
                aErrorMessage = Resources.StringTable.GetString5()

                If parsed.Batches.Count = 0 Then
                    aErrorMessage = Resources.StringTable.GetString242()
                    Return False
                End If

                If parsed.Batches.Count > 1 Then
                    aErrorMessage = Resources.StringTable.GetString238()
                    Return False
                End If

                If parsed.Batches(0).Statements.Count = 0 Then
                    aErrorMessage = Resources.StringTable.GetString239()
                    Return False
                End If

                ' The loop stops at the first statement whose class name lacks the fragment. With
                ' three statements where the second fails, the third is never examined.
                For Each tStatement As ScriptDom.TSqlStatement In parsed.Batches(0).Statements
                    If Not tStatement.GetType().ToString().Contains(expectedType) Then
                        aErrorMessage = Resources.StringTable.GetString241() & expectedType
                        Return False
                    End If

                Next

                Return True

            Catch ex As Exception
                aErrorMessage = ex.Message
                Return False
            End Try
        End Function


        Private Function ParseString(sql As String) As ScriptDom.TSqlScript
            ' The parser is built with quoted identifiers on, so double-quoted text parses as
            ' identifiers rather than string literals.
            Dim tsqlParser As ScriptDom.TSqlParser = New ScriptDom.TSql130Parser(True)
            Dim strReader As IO.StreamReader = New IO.StreamReader(OBRIVIA.Utilities.SQL.SQLUtilities.GenerateStreamFromString(sql))
            Dim tsqlFragment As ScriptDom.TSqlScript
            Dim parseErrors As IList(Of ScriptDom.ParseError) = Nothing
            ' Parse returns a fragment even when the text has errors, and it reports syntax
            ' problems through parseErrors instead of throwing.
            tsqlFragment = CType(tsqlParser.Parse(strReader, parseErrors), ScriptDom.TSqlScript)

            ' Only the first error's line and message are reported. The Is* methods catch this
            ' exception and turn it into aErrorMessage.
            If parseErrors.Count > 0 Then
                Throw New InvalidOperationException(String.Format(Resources.StringTable.GetString243(), parseErrors(0).Line, parseErrors(0).Message))
            End If

            Return tsqlFragment
        End Function

        Function TestSql(ByVal aDataManager As DataManager,
                         ByVal aSQL As String, _
                         Optional ByRef aResultTable As DataTable = Nothing, _
                         Optional CommandParameters As List(Of DbParameter) = Nothing) As Boolean _
                                        Implements IDataManagerConnector.TestSql
            ' Declared outside the Try so the Finally block can reach it. If GetDbCommand fails it
            ' stays Nothing, and the Finally block does nothing.
            Dim Cmd As Common.DbCommand = Nothing
            Try

                ' The caller's SQL is wrapped between two string-table fragments, so the text
                ' actually executed is not aSQL alone.
                Cmd = GetDbCommand(Resources.StringTable.GetString244() & aSQL & Resources.StringTable.GetString245(), _
                                   aDataManager.OpenConnection(True))

                If CommandParameters IsNot Nothing Then
                    ' The caller's parameter objects themselves are attached to this command. A
                    ' Nothing list adds no parameters.
                    Cmd.Parameters.AddRange(CommandParameters.ToArray)
                End If

                Using aReader As Common.DbDataReader = Cmd.ExecuteReader

                    ' aResultTable is replaced only after ExecuteReader succeeds, and Load reads
                    ' every row; on failure the caller's variable keeps its previous value. The
                    ' method returns True or throws, never False.
                    aResultTable = New DataTable
                    aResultTable.Load(aReader)

                    aReader.Close()

                    Return True
                End Using

            Catch ex As Exception
                Throw New InvalidOperationException(Resources.StringTable.GetString246() & ex.Message, ex)
            Finally
                ' The command is always disposed. Its connection is disposed only when
                ' aDataManager.KeepOpen is False, which leaves a kept-open connection to the
                ' DataManager.
                If Cmd IsNot Nothing Then
                    If Not aDataManager.KeepOpen Then
                        Cmd.Connection.Dispose()
                    End If
                    Cmd.Dispose()
                End If

            End Try
        End Function

        Public Sub DeriveParameters(ByVal Command As Common.DbCommand) Implements IDataManagerConnector.DeriveParameters
            ' The cast requires a SqlCommand. SqlCommandBuilder.DeriveParameters then replaces
            ' Parameters with the stored procedure's parameters read from the server; this needs
            ' CommandType.StoredProcedure and an open connection, and it puts the return-value
            ' parameter first.
            SqlClient.SqlCommandBuilder.DeriveParameters(CType(Command, SqlClient.SqlCommand))
        End Sub

        Function GetStoredResult(ByVal Command As Common.DbCommand) As Boolean Implements IDataManagerConnector.GetStoredResult
            ' Returns True when the first parameter's value, as text, differs from a string-table
            ' entry. After DeriveParameters that first parameter is the procedure's return value.
            ' A Value of Nothing makes ToString throw.
            Return Command.Parameters.Item(0).Value.ToString <> Resources.StringTable.GetString214()
        End Function

        Function GetPaginatedSql(ByVal aSQLString As String, ByVal PageIndex As Integer, ByVal PageSize As Integer) As String Implements IDataManagerConnector.GetPaginatedSql

            Dim aSQL As String
            aSQL = aSQLString

            ' Only the SQL side is lowercased before the Contains test, so the string-table
            ' fragment must itself be lowercase to be found. When it is absent, another fragment
            ' is appended first.
            If Not aSQL.ToLower.Contains(Resources.StringTable.GetString71()) Then
                aSQL = aSQL & Resources.StringTable.GetString190()
            End If

            ' PageIndex and PageSize are inserted as plain numbers between three fragments, with
            ' no arithmetic here. PageIndex 2 and PageSize 50 append the first fragment, 2, the
            ' second fragment, 50 and the third fragment.
            aSQL = aSQL & Resources.StringTable.GetString191() & PageIndex & Resources.StringTable.GetString192() & PageSize & Resources.StringTable.GetString193()
            Return aSQL
        End Function

        Function DropTable(ByVal aDataManager As DataManager, ByVal aTableName As String) As Boolean _
                        Implements IDataManagerConnector.DropTable
            Try
                Dim aSQL As String = Resources.StringTable.GetString247()
                ' The format string receives the raw table name as {0} and the DataManager-quoted
                ' name as {1}. The method returns True or throws the wrapped exception, never
                ' False.
                aSQL = String.Format(aSQL, aTableName, aDataManager.QuoteName(aTableName))
                aDataManager.ExecuteSql(aSQL)
                Return True
            Catch ex As Exception
                Throw New InvalidOperationException(Resources.StringTable.GetString248() & ex.Message, ex)
            End Try
        End Function

    End Class
End Namespace
