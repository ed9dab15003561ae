' Describes one column for the data layer: its name, key, identity, null and unique flags, CLR and
' DbType types, size, default value and mapping. The constructor copies the DataManager's database
' type and quote strings so that Description can later build a column definition for that database
' on its own. The class derives from MarshalByRefObject but implements ISerializable, so it can
' also be copied by value through GetObjectData and the protected constructor; the two must use
' the same keys with matching meanings. The public read-only properties expose Friend fields that
' other code in the assembly may set directly.
Option Explicit On
Option Strict On

Imports System
Imports System.Runtime.Serialization
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Data

Namespace OBRIVIA.Data

    <Serializable()> Public Class FieldSettings
        Inherits MarshalByRefObject
        Implements ISerializable

        Friend ColumnName As String
        ''' <summary>
        ''' Not set by the public constructor; only SetDefault, deserialization or Friend access
        ''' give it a value. Nothing means no default, which feeds into Required.
        ''' </summary>
        Friend DefaultObject As Object
        Friend IsIdentity As Boolean
        Friend IsCalculated As Boolean
        ''' <summary>
        ''' Reached through GetSqlDbType and SetSqlDbType rather than directly.
        ''' </summary>
        Private _SqlDbType As DbType
        Friend MaxLength As Integer
        Friend Precision As Integer
        Friend Scale As Integer
        Friend IsKey As Boolean
        Friend ClrType As Type
        Friend Nullable As Boolean
        Friend IsUnique As Boolean
        Friend SourceTable As String
        ''' <summary>
        ''' The public constructor sets neither this nor MappedColumn, so mapping comes only from
        ''' Friend access or deserialization.
        ''' </summary>
        Friend IsMapped As Boolean = False
        Friend MappedColumn As String

        ''' <summary>
        ''' These three are captured at construction and are not written by GetObjectData; the
        ''' deserializing constructor does not set them.
        ''' </summary>
        Private DatabaseType As eDBType
        Private OpenQuote As String
        Private CloseQuote As String

        Friend Function GetSqlDbType() As DbType
            Return _SqlDbType
        End Function

        Friend Sub SetSqlDbType(value As DbType)
            _SqlDbType = value
        End Sub

        ''' <summary>
        ''' A length of -1 has a special meaning in GetFieldTypeDescripcion, and precision and scale
        ''' of 0 mean no explicit precision for Decimal columns.
        ''' </summary>
        Public Sub New(dm As DataManager, fieldName As String, key As Boolean, identity As Boolean,
                       allowNull As Boolean, fieldType As Type, unique As Boolean,
                       tableName As String, length As Integer, Optional calculated As Boolean = False,
                       Optional dbtype As DbType = DbType.Object, Optional precission As Integer = 0, Optional scale As Integer = 0)

            DatabaseType = dm.Type
            OpenQuote = dm.OpenQuote
            CloseQuote = dm.CloseQuote
            ColumnName = fieldName
            IsKey = key
            IsIdentity = identity
            Nullable = allowNull
            ClrType = fieldType
            IsUnique = unique
            SourceTable = tableName
            MaxLength = length
            IsCalculated = calculated
            Me.SetSqlDbType(dbtype)
            Precision = precission
            Me.Scale = scale

        End Sub

        'This is needed to override the standard serialization procedure of a MarshalByRefObject
        Protected Overridable Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue(Resources.StringTable.GetString101(), ColumnName)
            ' A default is stored as two entries: its type's full name and its text from
            ' Util.ObjectToStr. With no default, the type entry gets fragment 5 as a marker and no
            ' value entry is written, which is the marker the reading constructor checks.
            If DefaultObject IsNot Nothing Then
                info.AddValue(Resources.StringTable.GetString102(), DefaultObject.GetType.FullName)
                info.AddValue(Resources.StringTable.GetString103(), Util.ObjectToStr(DefaultObject))
            Else
                info.AddValue(Resources.StringTable.GetString102(), Resources.StringTable.GetString5())
            End If
            info.AddValue(Resources.StringTable.GetString104(), IsIdentity)
            info.AddValue(Resources.StringTable.GetString105(), IsCalculated)
            ' DbType is stored as its Int32 value and cast back on reading.
            info.AddValue(Resources.StringTable.GetString106(), CInt(GetSqlDbType()))
            info.AddValue(Resources.StringTable.GetString107(), MaxLength)
            info.AddValue(Resources.StringTable.GetString108(), IsKey)
            ' Only the full name is stored, and ClrType must not be Nothing here. Type.GetType on
            ' the reading side resolves such a name only for types in the calling assembly or the
            ' core library, returning Nothing otherwise.
            info.AddValue(Resources.StringTable.GetString109(), ClrType.FullName)
            info.AddValue(Resources.StringTable.GetString110(), Nullable)
            info.AddValue(Resources.StringTable.GetString111(), IsUnique)
            info.AddValue(Resources.StringTable.GetString112(), SourceTable)
            info.AddValue(Resources.StringTable.GetString113(), IsMapped)
            info.AddValue(Resources.StringTable.GetString114(), MappedColumn)
        End Sub

        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            ColumnName = info.GetString(Resources.StringTable.GetString101())
            Dim str As String = info.GetString(Resources.StringTable.GetString102())
            ' The value entry is read only when the type entry differs from the no-default marker,
            ' because that entry is absent otherwise.
            If str <> Resources.StringTable.GetString5() Then
                DefaultObject = Util.StrToObject(str, info.GetString(Resources.StringTable.GetString103()))
            End If
            IsIdentity = info.GetBoolean(Resources.StringTable.GetString104())
            IsCalculated = info.GetBoolean(Resources.StringTable.GetString105())
            SetSqlDbType(CType(info.GetInt32(Resources.StringTable.GetString106()), DbType))
            MaxLength = info.GetInt32(Resources.StringTable.GetString107())
            ' GetString converts the stored Boolean to its text, and CBool turns it back, giving
            ' the same value GetBoolean would.
            IsKey = CBool(info.GetString(Resources.StringTable.GetString108()))
            ClrType = Type.GetType(info.GetString(Resources.StringTable.GetString109()))
            Nullable = info.GetBoolean(Resources.StringTable.GetString110())
            IsUnique = info.GetBoolean(Resources.StringTable.GetString111())
            SourceTable = info.GetString(Resources.StringTable.GetString112())
            IsMapped = info.GetBoolean(Resources.StringTable.GetString113())
            MappedColumn = info.GetString(Resources.StringTable.GetString114())
        End Sub

        Public ReadOnly Property FieldName As String
            Get
                Return ColumnName
            End Get
        End Property

        Public ReadOnly Property DefaultValue As Object
            Get
                Return DefaultObject
            End Get
        End Property

        Public ReadOnly Property Identity As Boolean
            Get
                Return IsIdentity
            End Get
        End Property

        Public ReadOnly Property Calculated As Boolean
            Get
                Return IsCalculated
            End Get
        End Property

        Public ReadOnly Property DataTypeSQL As DbType
            Get
                Return GetSqlDbType()
            End Get
        End Property

        Public ReadOnly Property Key As Boolean
            Get
                Return IsKey
            End Get
        End Property

        Public ReadOnly Property FieldType As Type
            Get
                Return ClrType
            End Get
        End Property

        Public ReadOnly Property AllowsNulls As Boolean
            Get
                Return Nullable
            End Get
        End Property

        Public ReadOnly Property Unique As Boolean
            Get
                Return IsUnique
            End Get
        End Property

        Public ReadOnly Property TableName As String
            Get
                Return SourceTable
            End Get
        End Property

        Public ReadOnly Property Length As Integer
            Get
                Return MaxLength
            End Get
        End Property

        Public ReadOnly Property MappedField As String
            Get
                Return MappedColumn
            End Get
        End Property

        Public ReadOnly Property Mapped As Boolean
            Get
                Return IsMapped
            End Get
        End Property

        ''' <summary>
        ''' Property that tells the DataManager if it is necessary to add this field as a parameter in the Insert or Update commands
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Required As Boolean
            Get
                ' Keys are always required, even identity keys. A non-key column is required only
                ' when it rejects nulls, has no default and is not identity. For example, a
                ' non-null identity column with no default is not required, while a non-null text
                ' column with no default is.
                Dim vReturnValue As Boolean
                If IsKey Then
                    vReturnValue = True
                Else
                    If Not Nullable Then
                        If DefaultObject Is Nothing Then
                            If Identity Then
                                vReturnValue = False
                            Else
                                vReturnValue = True
                            End If
                        Else
                            vReturnValue = False
                        End If
                    Else
                        vReturnValue = False
                    End If
                End If
                Return vReturnValue
            End Get
        End Property

        Public Sub SetDefault(aValue As String)
            ' The type is matched by its ToString text. On a match the text goes through CBool,
            ' which throws for text it cannot parse. Every other type stores the raw string, so
            ' the default is a String whatever the column type is.
            If FieldType.ToString = Resources.StringTable.GetString115() Then
                DefaultObject = CBool(aValue)
            Else
                DefaultObject = aValue
            End If
        End Sub

        ''' <summary>
        ''' Order: quoted name, fragment 116, type text, fragment 116, then the null or not-null
        ''' fragment, then identity options wrapped in fragment 116. Failures from the helpers are
        ''' wrapped again here, so a type error carries both this prefix and the helper's.
        ''' </summary>
        Public Function Description() As String
            Dim result As String
            Try
                result = OpenQuote & FieldName & CloseQuote & Resources.StringTable.GetString116()
                result &= GetFieldTypeDescripcion() & Resources.StringTable.GetString116()
                If AllowsNulls Then
                    result &= Resources.StringTable.GetString117()
                Else
                    ' For Oracle, a non-nullable identity column gets no not-null fragment; for
                    ' every other database type, each non-nullable column gets it.
                    If DatabaseType = eDBType.ORACLE Then
                        If Identity = False Then
                            result &= Resources.StringTable.GetString118()
                        End If
                    Else
                        result &= Resources.StringTable.GetString118()
                    End If
                End If
                If Identity Then
                    result &= Resources.StringTable.GetString116() & GetIdentityOptions() & Resources.StringTable.GetString116()
                End If
                Return result
            Catch ex As Exception
                Throw New InvalidOperationException(Resources.StringTable.GetString119() & ex.Message, ex)
            End Try

        End Function

        Private Function GetIdentityOptions() As String
            ' The OLEDB and unknown cases throw; Description's catch turns them into its wrapped
            ' exception.
            Select Case DatabaseType
                Case eDBType.SQL
                    Return Resources.StringTable.GetString120()
                Case eDBType.OLEDB
                    Throw New ArgumentException(Resources.StringTable.GetString121())
                Case eDBType.MYSQL
                    Return Resources.StringTable.GetString122()
                Case eDBType.ORACLE
                    Return Resources.StringTable.GetString123()
                Case Else
                    Throw New InvalidOperationException(Resources.StringTable.GetString124())
            End Select
        End Function


        Private Function GetFieldTypeDescripcion() As String
            Dim vReturnValue As String

            Try
                ' Branches that assign rather than Return fall through to the final Return with
                ' this value, so a combination no branch sets returns it unchanged.
                vReturnValue = Resources.StringTable.GetString5()
                ' Unsigned integer types share the text of their signed counterparts. Byte and
                ' SByte share text 130 on SQL and MySQL, and Oracle reuses the Boolean text for
                ' them.
                Select Case ClrType
                    Case GetType(Boolean)
                        Select Case DatabaseType
                            Case eDBType.SQL
                                vReturnValue = Resources.StringTable.GetString125()
                            Case eDBType.OLEDB
                                Throw New ArgumentException(Resources.StringTable.GetString126())
                            Case eDBType.MYSQL
                                vReturnValue = Resources.StringTable.GetString127()
                            Case eDBType.ORACLE
                                vReturnValue = Resources.StringTable.GetString128()
                            Case Else
                                Throw New InvalidOperationException(Resources.StringTable.GetString129())
                        End Select
                    Case GetType(Byte), GetType(SByte)
                        Select Case DatabaseType
                            Case eDBType.SQL
                                vReturnValue = Resources.StringTable.GetString130()
                            Case eDBType.OLEDB
                                Throw New ArgumentException(Resources.StringTable.GetString126())
                            Case eDBType.MYSQL
                                vReturnValue = Resources.StringTable.GetString130()
                            Case eDBType.ORACLE
                                vReturnValue = Resources.StringTable.GetString128()
                            Case Else
                                Throw New InvalidOperationException(Resources.StringTable.GetString129())
                        End Select
                    Case GetType(Char), GetType(String)
                        Select Case DatabaseType
                            Case eDBType.SQL
                                vReturnValue = Resources.StringTable.GetString131()
                                ' SQL: lengths 1 to 8000 append the length in brackets built from
                                ' fragments 3 and 11, so 50 gives fragment 131, then fragment 3,
                                ' then "50", then fragment 11. A length of -1 appends fragment
                                ' 132, and any other length leaves fragment 131 bare.
                                If Length > 0 AndAlso Length <= 8000 Then
                                    vReturnValue &= Resources.StringTable.GetString3() & Length & Resources.StringTable.GetString11()
                                ElseIf Length = -1 Then
                                    vReturnValue &= Resources.StringTable.GetString132()
                                End If
                            Case eDBType.OLEDB
                                Throw New ArgumentException(Resources.StringTable.GetString126())
                            Case eDBType.MYSQL
                                ' MySQL replaces rather than appends: lengths 1 to 8000 give
                                ' fragment 133 plus the length plus fragment 11, -1 gives fragment
                                ' 134, and any other length keeps the initial value.
                                If Length > 0 AndAlso Length <= 8000 Then
                                    vReturnValue = Resources.StringTable.GetString133() & Length & Resources.StringTable.GetString11()
                                ElseIf Length = -1 Then
                                    vReturnValue = Resources.StringTable.GetString134()
                                End If
                            Case eDBType.ORACLE
                                ' Oracle allows lengths 1 to 4000 and appends to the initial
                                ' value; -1 replaces it with fragment 136.
                                If Length > 0 AndAlso Length <= 4000 Then
                                    vReturnValue &= Resources.StringTable.GetString135() & Length & Resources.StringTable.GetString11()
                                ElseIf Length = -1 Then
                                    vReturnValue = Resources.StringTable.GetString136()
                                End If
                            Case Else
                                Throw New InvalidOperationException(Resources.StringTable.GetString129())
                        End Select
                    Case GetType(Date), GetType(Date)
                        Select Case DatabaseType
                            Case eDBType.SQL
                                ' Only SQL looks at the DbType, picking fragment 137 for
                                ' DbType.Date and fragment 138 for any other DbType.
                                If Me.GetSqlDbType() = DbType.Date Then
                                    Return Resources.StringTable.GetString137()
                                Else
                                    Return Resources.StringTable.GetString138()
                                End If
                            Case eDBType.OLEDB
                                Throw New ArgumentException(Resources.StringTable.GetString126())
                            Case eDBType.MYSQL
                                Return Resources.StringTable.GetString139()
                            Case eDBType.ORACLE
                                Return Resources.StringTable.GetString137()
                            Case Else
                                Throw New InvalidOperationException(Resources.StringTable.GetString129())
                        End Select
                    Case GetType(Decimal)
                        Dim cadena As String = Resources.StringTable.GetString5()
                        ' Precision and scale of 0 together select fragment 140. Otherwise 18 and
                        ' 2 give fragment 3, then "18", then fragment 4, then "2", then fragment
                        ' 11. All three supported databases prefix the result with fragment 141.
                        If Precision = 0 AndAlso Scale = 0 Then
                            cadena = Resources.StringTable.GetString140()
                        Else
                            cadena = Resources.StringTable.GetString3() & Precision & Resources.StringTable.GetString4() & Scale & Resources.StringTable.GetString11()
                        End If
                        Select Case DatabaseType
                            Case eDBType.SQL
                                Return Resources.StringTable.GetString141() & cadena
                            Case eDBType.OLEDB
                                Throw New ArgumentException(Resources.StringTable.GetString126())
                            Case eDBType.MYSQL
                                Return Resources.StringTable.GetString141() & cadena
                            Case eDBType.ORACLE
                                Return Resources.StringTable.GetString141() & cadena
                            Case Else
                                Throw New InvalidOperationException(Resources.StringTable.GetString129())
                        End Select
                    Case GetType(Double)
                        Select Case DatabaseType
                            Case eDBType.SQL
                                vReturnValue = Resources.StringTable.GetString142()
                            Case eDBType.OLEDB
                                Throw New ArgumentException(Resources.StringTable.GetString126())
                            Case eDBType.MYSQL
                                Return Resources.StringTable.GetString142()
                            Case eDBType.ORACLE
                                Return Resources.StringTable.GetString143()
                            Case Else
                                Throw New InvalidOperationException(Resources.StringTable.GetString129())
                        End Select
                    Case GetType(Integer), GetType(UInteger)
                        Select Case DatabaseType
                            Case eDBType.SQL
                                vReturnValue = Resources.StringTable.GetString144()
                            Case eDBType.OLEDB
                                Throw New ArgumentException(Resources.StringTable.GetString126())
                            Case eDBType.MYSQL
                                Return Resources.StringTable.GetString144()
                            Case eDBType.ORACLE
                                Return Resources.StringTable.GetString145()
                            Case Else
                                Throw New InvalidOperationException(Resources.StringTable.GetString129())
                        End Select
                    Case GetType(Long), GetType(ULong)
                        Select Case DatabaseType
                            Case eDBType.SQL
                                vReturnValue = Resources.StringTable.GetString146()
                            Case eDBType.OLEDB
                                Throw New ArgumentException(Resources.StringTable.GetString126())
                            Case eDBType.MYSQL
                                Return Resources.StringTable.GetString146()
                            Case eDBType.ORACLE
                                Return Resources.StringTable.GetString147()
                            Case Else
                                Throw New InvalidOperationException(Resources.StringTable.GetString129())
                        End Select
                    Case GetType(Short), GetType(UShort)
                        Select Case DatabaseType
                            Case eDBType.SQL
                                vReturnValue = Resources.StringTable.GetString148()
                            Case eDBType.OLEDB
                                Throw New ArgumentException(Resources.StringTable.GetString126())
                            Case eDBType.MYSQL
                                Return Resources.StringTable.GetString148()
                            Case eDBType.ORACLE
                                Return Resources.StringTable.GetString149()
                            Case Else
                                Throw New InvalidOperationException(Resources.StringTable.GetString129())
                        End Select
                    Case GetType(Single)
                        Select Case DatabaseType
                            Case eDBType.SQL
                                vReturnValue = Resources.StringTable.GetString150()
                            Case eDBType.OLEDB
                                Throw New ArgumentException(Resources.StringTable.GetString126())
                            Case eDBType.MYSQL
                                ' MySQL gives Single the same text as Double.
                                Return Resources.StringTable.GetString142()
                            Case eDBType.ORACLE
                                Return Resources.StringTable.GetString151()
                            Case Else
                                Throw New InvalidOperationException(Resources.StringTable.GetString129())
                        End Select
                    Case GetType(Object)
                        ' Object and any type not listed throw NotImplementedException naming the
                        ' type; the catch below turns it, like every other exception here, into an
                        ' InvalidOperationException.
                        Throw New NotImplementedException(Resources.StringTable.GetString152() & ClrType.ToString & Resources.StringTable.GetString153())
                    Case Else
                        Throw New NotImplementedException(Resources.StringTable.GetString152() & ClrType.ToString & Resources.StringTable.GetString153())
                End Select
                Return vReturnValue
            Catch ex As Exception
                Throw New InvalidOperationException(Resources.StringTable.GetString154() & ex.Message, ex)
            End Try

        End Function

    End Class

End Namespace
