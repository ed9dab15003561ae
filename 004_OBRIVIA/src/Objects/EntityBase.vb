Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Data
Imports OBRIVIA.Objects.Settings

Namespace Objects

    ''' <summary>The object's settings from the user's token, its data manager and where clause.</summary>
    Public MustInherit Class EntityBase
        Implements IEntity

        Protected _conf As ObjectSettings
        Protected _token As ConfToken
        Protected _dm As DataManager
        Protected _where As String
        Protected _name As String

        Protected Sub New(name As String, where As String, token As ConfToken, dm As DataManager)
            _name = name
            _token = token
            _where = If(where, String.Empty)
            _conf = token.ObjectsConfiguration(name)
            If _conf Is Nothing Then Throw New ArgumentException("Unknown object " & name, NameOf(name))
            _dm = If(dm, New DataManager(If(String.IsNullOrEmpty(_conf.ConnStringId), "DataConnectionString", _conf.ConnStringId), False, Nothing))
        End Sub

        Public ReadOnly Property Name As String Implements IEntity.Name
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property ParentName As String Implements IEntity.ParentName
            Get
                Return _conf.ParentName
            End Get
        End Property

        Public ReadOnly Property TableName As String Implements IEntity.TableName
            Get
                Return _conf.TableName
            End Get
        End Property

        ''' <summary>The key columns joined by "|".</summary>
        Public ReadOnly Property KeyFields As String Implements IEntity.KeyFields
            Get
                Return String.Join("|", _conf.KeyFields.Cast(Of String)())
            End Get
        End Property

        Public ReadOnly Property Configuration As ObjectSettings Implements IEntity.Configuration
            Get
                Return _conf
            End Get
        End Property

        Public ReadOnly Property ConfToken As ConfToken Implements IEntity.ConfToken
            Get
                Return _token
            End Get
        End Property

        Public ReadOnly Property DataManager As DataManager Implements IEntity.DataManager
            Get
                Return _dm
            End Get
        End Property

        Public ReadOnly Property ObjectWhere As String Implements IEntity.ObjectWhere
            Get
                Return _where
            End Get
        End Property

        Public Property LastException As Exception Implements IEntity.LastException

        ''' <summary>
        ''' One page (zero-based; size 0: all) of the object's data view viewName, limited to the rows that meet the
        ''' object's where and filter, in orderBy or else the view's order.
        ''' </summary>
        Public Function GetDataView(viewName As String, page As Integer, pageSize As Integer, filter As String, orderBy As String,
                                    Optional opt1 As String = Nothing, Optional opt2 As Object = Nothing) As DataTable
            If Not _conf.DataViews.Contains(viewName) Then Throw New ArgumentException("Unknown view " & viewName & " of " & _name, NameOf(viewName))
            Dim view As ObjectDataViewSettings = _conf.DataViews(viewName)
            Dim conditions As String() = {_where, filter}.Where(Function(c) Not String.IsNullOrWhiteSpace(c)).Select(Function(c) "(" & c & ")").ToArray()
            Dim sql As String = "SELECT * FROM (" & view.SQL & ") v"
            If conditions.Length > 0 Then sql &= " WHERE " & String.Join(" AND ", conditions)
            If String.IsNullOrWhiteSpace(orderBy) Then orderBy = view.OrderBy
            If Not String.IsNullOrWhiteSpace(orderBy) Then sql &= " ORDER BY " & orderBy
            Dim table As DataTable = _dm.DataTable(sql, viewName, page, pageSize)
            If _dm.LastException IsNot Nothing Then Throw _dm.LastException
            Return table
        End Function

        ''' <summary>A parameter of the object's connection, named @name, with its value.</summary>
        Protected Function NewParameter(name As String, value As Object) As Common.DbParameter
            Using cmd As Common.DbCommand = _dm.Command(String.Empty)
                Dim p As Common.DbParameter = cmd.CreateParameter()
                p.ParameterName = "@" & name
                p.Value = If(value, DBNull.Value)
                If cmd.Connection IsNot Nothing AndAlso Not _dm.InTrans AndAlso Not _dm.KeepOpen Then cmd.Connection.Dispose()
                Return p
            End Using
        End Function

        ''' <summary>The object's table quoted for its connection.</summary>
        Protected Function QuotedTable() As String
            Return _dm.QuoteName(_conf.TableName)
        End Function

        Protected Function WhereSql() As String
            Return If(String.IsNullOrWhiteSpace(_where), String.Empty, " WHERE " & _where)
        End Function

    End Class

End Namespace
