Imports System.Configuration
Imports System.Data.Common

''' <summary>Rows that a test sets up itself, on the connection the program uses.</summary>
Friend Module Database

    Private Function Command(sql As String, values() As Object) As DbCommand
        Dim settings As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("ApplicationServices")
        Dim connection As DbConnection = DbProviderFactories.GetFactory(settings.ProviderName).CreateConnection()
        connection.ConnectionString = settings.ConnectionString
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

    Public Function Scalar(sql As String, ParamArray values() As Object) As Object
        Using cmd As DbCommand = Command(sql, values), connection As DbConnection = cmd.Connection
            Return cmd.ExecuteScalar()
        End Using
    End Function

End Module
