Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Objects
Imports OBRIVIA.Processing
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

''' <summary>
''' The webhooks (table WebHooks): each runs its process on its object with the values of the request, for the
''' signed-in user (webhook/{id}) or, where the webhook allows guests, for its guest user (webhook/guest/{id}).
''' </summary>
Public Class WebHooks

    ''' <summary>
    ''' Control path: the webhook row is read, a token is chosen by secure, an entity is built when
    ''' the row names an object, and the named process runs on it with the request values. A
    ''' successful or failed run is returned as a collection with the keys Success, Message and
    ''' Data, while failures before the run throw.
    ''' </summary>
    Public Shared Function ProcessWebHookConfig(ByVal webHookId As String, ByVal secure As Boolean) As Object
        Dim dm As New Data.DataManager("ApplicationServices", False, Nothing)
        Dim dt As DataTable = Nothing
        Dim args As New BaseCollection
        args.Add("WebHookId", webHookId)
        ' A failed call rethrows the data manager's own exception, so the caller sees the database
        ' error rather than an empty result.
        If Not dm.ExecuteStoredResult("WebHooks_Get", args, dt) Then Throw dm.LastException
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Throw New ArgumentException("Unknown or inactive webhook " & webHookId)
        Dim row As DataRow = dt.Rows(0)

        Dim token As ConfToken
        If secure Then
            token = GlobalVars.ConfToken
        Else
            ' A guest call needs AllowGuest set and a non-blank GuestUserName; the process then
            ' runs under a token generated for that user, not the current one.
            If Not CBool(row("AllowGuest")) OrElse Util.IsBlank(row("GuestUserName")) Then Throw New UnauthorizedAccessException("The webhook " & webHookId & " takes no guests")
            token = ConfToken.GenerateConfToken(row("GuestUserName").ToString())
        End If

        Dim entity As IEntity = Nothing
        Dim objectName As String = row("ObjectName").ToString()
        If Not Util.IsBlank(objectName) Then
            ' The default variables of the chosen token's user are expanded in the stored where
            ' clause, so a guest and a signed-in user can select different records from the same
            ' row.
            Dim where As String = token.UserSecurity.ParseDefaultVars(row("ObjectWhere").ToString())
            ' The object's IsCollection flag picks the entity type.
            If token.ObjectsConfiguration(objectName).IsCollection Then
                entity = New EntityCollection(objectName, where, token)
            Else
                entity = New EntityObject(objectName, where, token)
            End If
        End If

        ' With a blank ObjectName the entity stays Nothing and the process runs with no object.
        Dim ret As ProcessManager.ProcessHelper = New ProcessManager(row("ProcessName").ToString(), token).run(entity, RequestValues(), True)
        Dim result As New BaseCollection
        result.Add("Success", ret.Success)
        ' On failure the message is the exception's text, or Nothing when the helper holds no
        ' exception.
        result.Add("Message", If(ret.Success, ret.SuccessMessage, If(ret.LastException Is Nothing, Nothing, ret.LastException.Message)))
        result.Add("Data", ret.Data)
        Return result
    End Function

    ''' <summary>The top-level properties of a JSON body, else the form fields; then the query-string values.</summary>
    Private Shared Function RequestValues() As KeyValuePairs()
        Dim values As New List(Of KeyValuePairs)
        Dim request As System.Web.HttpRequest = If(System.Web.HttpContext.Current Is Nothing, Nothing, System.Web.HttpContext.Current.Request)
        If request Is Nothing Then Return values.ToArray()
        If request.ContentType IsNot Nothing AndAlso request.ContentType.StartsWith("application/json", StringComparison.OrdinalIgnoreCase) Then
            ' Rewinding lets the body be read even when the stream was read before.
            request.InputStream.Position = 0
            Dim body As String = New IO.StreamReader(request.InputStream).ReadToEnd()
            If Not String.IsNullOrWhiteSpace(body) Then
                ' Only top-level properties are taken, and a nested object or array becomes its
                ' JSON text. A body that is not a JSON object makes Parse throw out of the call.
                For Each p As Newtonsoft.Json.Linq.JProperty In Newtonsoft.Json.Linq.JObject.Parse(body).Properties()
                    values.Add(New KeyValuePairs With {.Key = p.Name, .Value = p.Value.ToString()})
                Next
            End If
        Else
            For Each k As String In request.Form.AllKeys
                values.Add(New KeyValuePairs With {.Key = k, .Value = request.Form(k)})
            Next
        End If
        ' Query-string pairs follow the body pairs, so one key can appear twice. Values without a
        ' key name are skipped.
        For Each k As String In request.QueryString.AllKeys
            If k IsNot Nothing Then values.Add(New KeyValuePairs With {.Key = k, .Value = request.QueryString(k)})
        Next
        Return values.ToArray()
    End Function

End Class
