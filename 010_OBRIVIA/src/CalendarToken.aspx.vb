' Exchanges an authorization code for a token and stores that token for the current user.
' Page_Load reads a code and a scope from the query string and posts them with the configured
' client id and secret through RestSharp. If the JSON reply holds a token, it is saved with the
' user id, scope and expiry through a stored procedure. The TokenText label reports the outcome:
' it is cleared on success, and otherwise holds HTML-encoded error text. GetURL builds the site
' base address sent as the redirect parameter.
Imports OBRIVIA.Utilities
Imports OBRIVIA.Utilities.General
Imports RestSharp
Imports OBRIVIA.Web.GlobalVars
Imports OBRIVIA.Web
Imports System.Web
Imports Newtonsoft.Json

Public Class CalendarToken
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Receives the result text. It is emptied on success and holds HTML-encoded error text on any
    ''' failure path.
    ''' </summary>
    Protected WithEvents TokenText As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Inside Page_Load the local string Scope hides this label, so Page_Load never writes to it.
    ''' </summary>
    Protected WithEvents Scope As Global.System.Web.UI.WebControls.Label

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim objParams As BaseCollection
        Dim db As New Data.DataManager(Resources.StringTable.CachedText23(), False, Nothing)
        Dim tokenResponse As Dictionary(Of String, Object)
        Dim AuthenticationToken As String
        Dim ExtensionId As String
        Dim AuthorizationCode As String
        Dim ClientId As String
        Dim ClientSecret As String
        Dim request As RestRequest
        Dim Scope As String

        Try
            AuthorizationCode = HttpContext.Current.Request.QueryString(Resources.StringTable.CachedText3())
            Scope = HttpContext.Current.Request.QueryString(Resources.StringTable.CachedText30())
            ' ExtensionId is the last segment of Scope after splitting on the characters of
            ' CachedText238; a scope of three segments yields the third. A missing scope query
            ' value makes Scope Nothing, and Split then throws into the Catch.
            ExtensionId = Scope.Split(CType(Resources.StringTable.CachedText238(), Char()))(Scope.Split(CType(Resources.StringTable.CachedText238(), Char())).Length - 1)

            ClientId = Config.AppSettings(Resources.StringTable.GetString612()).Value
            ClientSecret = Config.AppSettings(Resources.StringTable.GetString613()).Value
            AuthenticationToken = Resources.StringTable.CachedText56()
            'Aquí se crea un token a fin de interactuar con la API del dispositivo receptor de mensajes.
            'Aunque en este caso is uno de Google, mediante una clase ellos hacen funcionar un API de tipo REST
            'para interactuar con las aplicaciones de google Cal.
            Dim client As New RestClient(Resources.StringTable.GetString614())
            ' The parameters sent are the client id and secret, the same code received in the
            ' query string, the redirect address built from GetURL, and one fixed parameter.
            request = New RestRequest(Method.POST)
            request.AddHeader(Resources.StringTable.GetString615(), Resources.StringTable.GetString616())
            request.AddParameter(Resources.StringTable.CachedText17(), ClientId)
            request.AddParameter(Resources.StringTable.CachedText18(), ClientSecret)
            request.AddParameter(Resources.StringTable.CachedText3(), AuthorizationCode)
            request.AddParameter(Resources.StringTable.CachedText16(), GetURL() & Resources.StringTable.GetString617())
            request.AddParameter(Resources.StringTable.CachedText14(), Resources.StringTable.CachedText15())

            ' Empty or non-JSON content leaves tokenResponse as Nothing or throws. Either way the
            ' Catch shows the message.
            tokenResponse = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(client.Execute(request).Content)
            ' Only a reply carrying the token key is stored. Any other reply goes to the error
            ' branch.
            If tokenResponse.ContainsKey(Resources.StringTable.CachedText27()) Then
                AuthenticationToken = tokenResponse(Resources.StringTable.CachedText27()).ToString
                objParams = New BaseCollection
                objParams.Add(Resources.StringTable.CachedText24(), GlobalVars.ConfToken.UserSecurity.UserId)
                objParams.Add(Resources.StringTable.CachedText25(), Resources.StringTable.GetString618() & ExtensionId)
                objParams.Add(Resources.StringTable.CachedText31(), Scope)
                objParams.Add(Resources.StringTable.CachedText26(), tokenResponse(Resources.StringTable.CachedText27()).ToString)
                ' The second key is optional, so its field is added only when the reply has it.
                If tokenResponse.ContainsKey(Resources.StringTable.CachedText28()) Then
                    objParams.Add(Resources.StringTable.CachedText29(), tokenResponse(Resources.StringTable.CachedText28()).ToString)
                End If
                ' The expiry is the current time plus the reply's seconds value; a value of 3600
                ' gives now plus one hour. A missing or non-numeric value throws into the Catch.
                objParams.Add(Resources.StringTable.CachedText33(), DateAdd(DateInterval.Second, CDbl(tokenResponse(Resources.StringTable.CachedText32())), Date.Now))
                objParams.Add(Resources.StringTable.CachedText34(), DBNull.Value)
                ' ExecuteStored reports failure by returning False rather than throwing, so the
                ' error text is read from db.LastException.
                If db.ExecuteStored(Resources.StringTable.CachedText35(), objParams) Then
                    TokenText.Text = strNothing
                    Response.Write(Resources.StringTable.GetString619())
                Else
                    TokenText.Text = HttpUtility.HtmlEncode(db.LastException.ToString)
                End If
            Else
                ' The error text is read from another reply key. If that key is absent too, the
                ' lookup throws KeyNotFoundException and the Catch shows that message instead.
                TokenText.Text = HttpUtility.HtmlEncode(Resources.StringTable.GetString620() & tokenResponse(Resources.StringTable.CachedText19()).ToString)
            End If
        Catch ex As Exception
            TokenText.Text = HttpUtility.HtmlEncode(ex.Message)
        Finally
            ' Runs on every path, so the connection is closed even after an exception.
            If Not db Is Nothing Then db.Close()
        End Try

    End Sub


    Private Function GetURL() As String
        ' The authority plus the application path gives the base address. When the application
        ' path equals CachedText238, CachedText56 is appended instead of the path.
        Return HttpContextManager.Current.Request.Url.GetLeftPart(UriPartial.Authority) & IIf(HttpContextManager.Current.Request.ApplicationPath = Resources.StringTable.CachedText238(), Resources.StringTable.CachedText56(), HttpContextManager.Current.Request.ApplicationPath).ToString
    End Function

End Class
