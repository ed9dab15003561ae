Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Data
Imports OBRIVIA.Objects.Settings

Namespace Objects

    ''' <summary>
    ''' The rows of a configured collection object that meet its where clause, read whole or by page; enumerated
    ''' as entities of its default child.
    ''' </summary>
    Public Class EntityCollection
        Inherits EntityBase
        Implements IEnumerable(Of EntityObject)

        Public Sub New(name As String, token As ConfToken)
            MyClass.New(name, String.Empty, token, Nothing)
        End Sub

        Public Sub New(name As String, token As ConfToken, dm As DataManager)
            MyClass.New(name, String.Empty, token, dm)
        End Sub

        Public Sub New(name As String, where As String, token As ConfToken)
            MyClass.New(name, where, token, Nothing)
        End Sub

        Public Sub New(name As String, where As String, token As ConfToken, dm As DataManager)
            MyBase.New(name, where, token, dm)
        End Sub

        Private Function SelectSql(filter As String, orderBy As String) As String
            Dim conditions As New List(Of String)
            If Not String.IsNullOrWhiteSpace(_where) Then conditions.Add("(" & _where & ")")
            If Not String.IsNullOrWhiteSpace(filter) Then conditions.Add("(" & filter & ")")
            Dim sql As String = "SELECT * FROM " & QuotedTable()
            If conditions.Count > 0 Then sql &= " WHERE " & String.Join(" AND ", conditions)
            If String.IsNullOrWhiteSpace(orderBy) Then orderBy = _conf.OrderBy
            If Not String.IsNullOrWhiteSpace(orderBy) Then sql &= " ORDER BY " & orderBy
            Return sql
        End Function

        ''' <summary>Every row that meets the where clause, in the object's order.</summary>
        Public Function GetData() As DataSet
            Return CheckedValue(_dm.DataSet(SelectSql(Nothing, Nothing), _conf.TableName))
        End Function

        ''' <summary>One page (zero-based) of the rows, in orderBy or else the object's order.</summary>
        Public Function GetPageData(page As Integer, pageSize As Integer, Optional withDescrips As Boolean = False, Optional orderBy As String = Nothing,
                                    Optional opt1 As Boolean = False, Optional opt2 As Boolean = False) As DataTable
            Return GetPageData(page, pageSize, Nothing, withDescrips, orderBy, opt1, opt2)
        End Function

        ''' <summary>One page (zero-based) of the rows that also meet filter.</summary>
        Public Function GetPageData(page As Integer, pageSize As Integer, filter As String, withDescrips As Boolean, orderBy As String,
                                    opt1 As Boolean, opt2 As Boolean) As DataTable
            Return CheckedValue(_dm.DataTable(SelectSql(filter, orderBy), _conf.TableName, page, pageSize))
        End Function

        ''' <summary>The settings of the entities the collection lists (its default child, else its own).</summary>
        Public ReadOnly Property ChildConfiguration As ObjectSettings
            Get
                Return If(String.IsNullOrEmpty(_conf.DefaultChild), _conf, _token.ObjectsConfiguration(_conf.DefaultChild))
            End Get
        End Property

        ''' <summary>Whether the user may update the rows of the collection (the right on its child object).</summary>
        Public Function CanUpdate() As Boolean
            Return _token.UserSecurity.CanUpdateObject(ChildConfiguration, _where, _dm)
        End Function

        ''' <summary>
        ''' Deletes the rows that meet the where clause (all of them, so a blank where is refused), when checkSecurity
        ''' the user's delete right on the child object first; a failure stays in the data manager's LastException.
        ''' </summary>
        Public Function Delete(Optional checkSecurity As Boolean = True) As Boolean
            If String.IsNullOrWhiteSpace(_where) Then Return False
            If checkSecurity AndAlso Not _token.UserSecurity.CanDeleteObject(ChildConfiguration, _where, _dm) Then Return False
            _dm.ExecuteSql("DELETE FROM " & QuotedTable() & WhereSql(), Nothing)
            Return _dm.LastException Is Nothing
        End Function

        ''' <summary>How many rows meet the where clause.</summary>
        Public ReadOnly Property Count As Integer
            Get
                Dim sql As String = "SELECT COUNT(*) FROM " & QuotedTable() & WhereSql()
                Return CInt(CheckedValue(_dm.GetValue(sql)))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of EntityObject) Implements IEnumerable(Of EntityObject).GetEnumerator
            Dim child As String = If(String.IsNullOrEmpty(_conf.DefaultChild), _name, _conf.DefaultChild)
            Dim rows As DataTable = GetData().Tables(0)
            Return rows.Rows.Cast(Of DataRow)().Select(Function(r) New EntityObject(child, _token, _dm, r)).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

    End Class

End Namespace
