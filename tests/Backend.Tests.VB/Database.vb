Imports System.Configuration
Imports System.Data.Common

''' <summary>Rows that a test sets up itself, on the connection the program uses.</summary>
Friend Module Database

    Private Function Command(sql As String, values() As Object) As DbCommand
        Dim settings As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("ApplicationServices")
        Dim connection As DbConnection = OBRIVIA.Utilities.SQL.DbProvider.CreateConnection(settings)
        connection.Open()
        Dim cmd As DbCommand = connection.CreateCommand()
        cmd.CommandText = sql
        For i As Integer = 0 To values.Length - 1
            Dim p As DbParameter = cmd.CreateParameter()
            p.ParameterName = "@p" & i
            p.Value = values(i)
            cmd.Parameters.Add(p)
        Next
        Return cmd
    End Function

    Public Sub Execute(sql As String, ParamArray values() As Object)
        Using cmd As DbCommand = Command(sql, values), connection As DbConnection = cmd.Connection
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private ReadOnly Marks As New List(Of String)
    Private ReadOnly Undo As New List(Of Action)

    ''' <summary>A statement that removes or restores rows that hold no marked name, run when the test ends (RemoveMarked).</summary>
    Public Sub AtEnd(sql As String, ParamArray values() As Object)
        Undo.Add(Sub() Execute(sql, values))
    End Sub

    ''' <summary>A test's name (random), whose tables and rows go when the test ends (RemoveMarked).</summary>
    Public Function Mark(name As String) As String
        Marks.Add(name)
        Return name
    End Function

    ''' <summary>Runs the statements of AtEnd, then drops each table whose name begins with a marked name and deletes each row of the others that holds one.</summary>
    Public Sub RemoveMarked()
        Dim undone As Action() = Undo.ToArray()
        Undo.Clear()
        Array.ForEach(undone, Sub(u) u())
        If Marks.Count = 0 Then Return
        Dim columns As New Dictionary(Of String, List(Of String))
        Using cmd As DbCommand = Command("SELECT c.TABLE_NAME, c.COLUMN_NAME FROM information_schema.COLUMNS c JOIN information_schema.TABLES t ON t.TABLE_SCHEMA = c.TABLE_SCHEMA AND t.TABLE_NAME = c.TABLE_NAME WHERE c.TABLE_SCHEMA = DATABASE() AND t.TABLE_TYPE = 'BASE TABLE' AND c.DATA_TYPE IN ('char', 'varchar', 'text', 'mediumtext', 'longtext')", {}),
              connection As DbConnection = cmd.Connection, reader As DbDataReader = cmd.ExecuteReader()
            While reader.Read()
                If Not columns.ContainsKey(reader.GetString(0)) Then columns(reader.GetString(0)) = New List(Of String)
                columns(reader.GetString(0)).Add("`" & reader.GetString(1) & "`")
            End While
        End Using
        Dim pattern As String = String.Join("|", Marks)
        Execute("SET FOREIGN_KEY_CHECKS = 0;" & String.Concat(columns.Select(Function(c) If(System.Text.RegularExpressions.Regex.IsMatch(c.Key, "^(" & pattern & ")"),
            "DROP TABLE `" & c.Key & "`;", "DELETE FROM `" & c.Key & "` WHERE CONCAT_WS(' ', " & String.Join(", ", c.Value) & ") REGEXP @p0;"))), pattern)
        Marks.Clear()
    End Sub

    Public Function Scalar(sql As String, ParamArray values() As Object) As Object
        Using cmd As DbCommand = Command(sql, values), connection As DbConnection = cmd.Connection
            Return cmd.ExecuteScalar()
        End Using
    End Function

End Module
