Imports OBRIVIA.Data
Imports OBRIVIA.Utilities.General

Partial Public Class Sentinel

    ''' <summary>The connection whose ErrorLog table holds the errors that the Sentinel logs.</summary>
    Private Const LogConnection As String = "ApplicationServices"

    Private Const LogInsert As String = "INSERT INTO ErrorLog (Severity, ErrorLevel, ActionName, ActionParameters, ObjectName, ObjectWhere, ConnStringId, UserName, UserId, DbAction, ErrorType, MoreInfo, Message, Details, Browser, BrowserVersion, IP) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16)"

    ''' <summary>
    ''' Writes an error to the error log table, with the request's browser, and to the application log.
    ''' </summary>
    Private Shared Sub logErrors(ByVal exc As Exception,
                                 ByVal Severity As eErrorSeverity,
                                 ByVal Level As Utilities.SQL.eErrorLevel,
                                 ByVal ActionName As String,
                                 ByVal ActionParameters As Generic.IDictionary(Of String, Object),
                                 ByVal ObjectName As String,
                                 ByVal ObjectWhere As String,
                                 ByVal ConnStringId As String,
                                 ByVal UserName As String,
                                 ByVal UserId As String,
                                 ByVal DbAction As eDBAction,
                                 ByVal ErrorType As String,
                                 ByVal MoreInfo As String)

        ' The browser name, version and IP fill the last three values, @p14 to @p16.
        Dim browser As BrowserInfo = GetBrowserInfo()
        ' The array holds 17 entries in the insert's column order. ActionParameters is stored as
        ' JSON, or left Nothing when absent so that it becomes NULL. DbAction is stored as its
        ' integer value, not its name.
        Dim values() As Object = {Severity.ToString(), Level.ToString(), ActionName,
                                  If(ActionParameters Is Nothing, Nothing, Newtonsoft.Json.JsonConvert.SerializeObject(ActionParameters)),
                                  ObjectName, ObjectWhere, ConnStringId, UserName, UserId, CInt(DbAction), ErrorType, MoreInfo,
                                  exc.Message, exc.ToString(), browser.Name, browser.Version, browser.IP}

        ' Take(13) keeps entries 0 to 12, Severity through the exception message, and leaves out
        ' the full exception text and the browser fields. Convert.ToString turns Nothing into an
        ' empty part. This line runs before the database insert, so the error reaches the
        ' application log even if the insert throws.
        Util.LogError(String.Join(" | ", values.Take(13).Select(Function(v) Convert.ToString(v))), LogConnection)

        ' The command is built on the same connection name as the application log, so both writes
        ' go to one configured database.
        Using cmd As System.Data.Common.DbCommand = New DataManager(LogConnection).Command(LogInsert)
            ' Parameter names are built from the loop index ("@p" & 3 gives "@p3"), so the array
            ' length must equal the number of placeholders in LogInsert.
            For i As Integer = 0 To values.Length - 1
                Dim p As System.Data.Common.DbParameter = cmd.CreateParameter()
                p.ParameterName = "@p" & i
                ' A Nothing value is bound as DBNull.Value, which the provider sends as SQL NULL.
                p.Value = If(values(i), DBNull.Value)
                cmd.Parameters.Add(p)
            Next
            ' The command's connection is opened here and closed in the Finally block, whether or
            ' not the insert throws. An exception from the insert still propagates to the caller.
            cmd.Connection.Open()
            Try
                cmd.ExecuteNonQuery()
            Finally
                cmd.Connection.Dispose()
            End Try
        End Using
    End Sub

End Class
