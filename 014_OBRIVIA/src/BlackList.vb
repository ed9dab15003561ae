' Screens the string parameters of a method call against exclusion rules held in a database table.
' GetTable loads the table once per table name into the shared cache and returns a new DataView
' over it. Check walks the parameters and asks GetChekData for the rule row that best fits the
' method and parameter. The nested CheckData then tests the value against a pipe-separated list,
' then a regular expression. A lock shared by all instances serialises loading and filtering.
Option Explicit On

Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Caching
Imports System.Text.RegularExpressions
Imports System.Configuration
Imports System.Data.SqlClient
Imports Resources

Public Class BlackList
    Dim _tablename As String
    Public LastError As String
    ''' <summary>
    ''' Shared by every BlackList instance, so only one table load or filter pass runs at a time.
    ''' </summary>
    Shared _lock As New Object

    Sub New(_tablename As String)
        Me._tablename = _tablename
    End Sub

    ''' <summary>
    ''' On a cache hit this wraps the cached table; on a miss it runs the command, stores the result
    ''' under the same key, then wraps it. Any failure is rethrown as InvalidOperationException
    ''' naming the table.
    ''' </summary>
    Private Function GetTable() As DataView
        SyncLock _lock
            Try
                Dim dt As DataTable = MyCache.GetItem(StringTable.GetString206() + _tablename)
                If dt Is Nothing Then
                    Dim command As String = StringTable.GetString207() + _tablename
                    dt = New Data.DataManager(StringTable.GetString1()).DataTable(command)
                    MyCache.AddItem(StringTable.GetString206() + _tablename, dt, -1)
                End If
                Return New DataView(dt)
            Catch ex As Exception
                Throw New InvalidOperationException(StringTable.GetString208() & _tablename, ex)
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Tries four row filters from most to least specific: method and parameter, parameter alone,
    ''' method alone, then a fixed filter taking neither value. The first row of the first filter
    ''' that leaves rows becomes the CheckData, and Nothing means no rule applies. The caller's view
    ''' keeps the last filter applied.
    ''' </summary>
    Public Function GetChekData(dv As DataView, Method As String, Param As String) As CheckData
        SyncLock _lock
        ' Single quotes are doubled so that a value like O'Neil stays inside a quoted filter
        ' literal as O''Neil.
        dv.RowFilter = String.Format(StringTable.GetString209(), Replace(Method, "'", "''"), Replace(Param, "'", "''"))
        If dv.Count > 0 Then
            Return New CheckData(dv(0).Item(StringTable.GetString210()).ToString, dv(0).Item(StringTable.GetString211()).ToString)
        End If
        dv.RowFilter = String.Format(StringTable.GetString212(), Replace(Param, "'", "''"))
        If dv.Count > 0 Then
            Return New CheckData(dv(0).Item(StringTable.GetString210()).ToString, dv(0).Item(StringTable.GetString211()).ToString)
        End If
        dv.RowFilter = String.Format(StringTable.GetString213(), Replace(Method, "'", "''"))
        If dv.Count > 0 Then
            Return New CheckData(dv(0).Item(StringTable.GetString210()).ToString, dv(0).Item(StringTable.GetString211()).ToString)
        End If
        dv.RowFilter = StringTable.GetString214()
        If dv.Count > 0 Then
            Return New CheckData(dv(0).Item(StringTable.GetString210()).ToString, dv(0).Item(StringTable.GetString211()).ToString)
        End If
        Return Nothing
        End SyncLock
    End Function

    ''' <summary>
    ''' Only non-blank String values are checked, and the first rejection returns False with
    ''' LastError built from the key, the method and the rule's message. Any exception becomes
    ''' UnauthorizedAccessException.
    ''' </summary>
    Public Function Check(Method As String, Params As IDictionary(Of String, Object)) As Boolean

        Try
            LastError = StringTable.GetString52()
            Dim dv As DataView = GetTable()
            For Each p As KeyValuePair(Of String, Object) In Params
                If Not IsBlank(p.Value) AndAlso p.Value.GetType Is GetType(String) Then
                    Dim checkResult As CheckData = GetChekData(dv, Method, p.Key)
                    If checkResult IsNot Nothing Then
                        If Not checkResult.Check(p.Value.ToString) Then
                            LastError = String.Format(StringTable.GetString215(), p.Key, Method) + checkResult.LastError
                            Return False
                        End If
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            Throw New UnauthorizedAccessException(StringTable.GetString216() & _tablename, ex)

        End Try
    End Function

    Public Class CheckData
        Public ExcludeList As String
        Public ExcludeRegEx As String
        Public ExcludeListValues As String()
        Public LastError As String
        ''' <summary>
        ''' The list is split on '|' only here, so 'foo|Bar' gives two entries, and a later change
        ''' to ExcludeList leaves ExcludeListValues unchanged.
        ''' </summary>
        Public Sub New(aExcludeList As String, aExcludeRegEx As String)
            Me.ExcludeList = aExcludeList
            Me.ExcludeRegEx = aExcludeRegEx
            ExcludeListValues = ExcludeList.Split("|"c)
        End Sub
        ''' <summary>
        ''' The expression is tried only if the list passes, so LastError names the first failure.
        ''' </summary>
        Public Function Check(value As String) As Boolean
            LastError = StringTable.GetString52()
            If Not CheckList(value) Then
                Return False
            Else
                Return CheckRegEx(value)
            End If
        End Function

        ''' <summary>
        ''' Each regex match in the value is compared case-insensitively with every entry, so the
        ''' match 'BAR' hits the entry 'Bar'. A blank list accepts every value.
        ''' </summary>
        Public Function CheckList(Value As String) As Boolean
            Dim r As New Regex(StringTable.GetString249())
            If IsBlank(ExcludeList) Then Return True
            For Each m As Match In r.Matches(Value)
                For Each f As String In ExcludeListValues
                    If m.Value.ToLower = f.ToLower Then
                        LastError = String.Format(StringTable.GetString250(), m.Value.ToLower, Value)
                        Return False
                    End If
                Next
            Next
            Return True
        End Function

        Public Function CheckRegEx(Value As String) As Boolean
            Dim r As Regex
            ' A single match anywhere in the value rejects it, and a blank expression accepts
            ' every value.
            If IsBlank(ExcludeRegEx) Then Return True
            r = New Regex(ExcludeRegEx)
            If r.Matches(Value).Count > 0 Then
                LastError = String.Format(StringTable.GetString251(), Value, ExcludeRegEx)
                Return False
            End If
            Return True
        End Function

    End Class
End Class
