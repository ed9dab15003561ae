Imports System.Web
Imports System.Web.UI
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Configuration
Imports RestSharp
Imports Newtonsoft.Json
Imports OBRIVIA.Web
Imports OBRIVIA.Data

Public Class MailToken
    Inherits System.Web.UI.Page

    Protected WithEvents TokenText As System.Web.UI.WebControls.Label

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim DM As New DataManager(Global.Resources.StringTable.CachedText23())

        Try

            ' This it's going to read the parameters from URL
            Dim AuthorizationCode As String = HttpContext.Current.Request.QueryString("code")
            Dim MailAccountId As String = HttpContext.Current.Request.QueryString("state")

            ' Initialize variables
            Dim ApiToken = OBRIVIA.Web.GlobalVars.strNothing

            'We call GraphAPI with this variable MailUserInfos, as if they give us in the URL the MailAccountId as afterstate is because we need to save the token in the same mail account that we want
            'otherwise they will be saving as token for the actual login user(this is in the normal process if you don't use afterstate param) and thereare scenarios that are not the normal ones.
            Dim MailUserInfos As Mails.Processes.MailHelper = Mails.Processes.getMailUserInfo(MailAccountId)
            Select Case MailUserInfos.AccountTypeId
                Case "M"
                    MailUserInfos.TokenEndpoint = MailUserInfos.TokenEndpoint.Replace("{tenant}", MailUserInfos.TenantId)
            End Select

            'We  call the actual API GRAPH(MicroSoft o Gmail...)
            Dim client As New RestSharp.RestClient(String.Format(MailUserInfos.TokenEndpoint))
            Dim request As New RestRequest(Method.POST)
            request.AddHeader("content-type", "application/x-www-form-urlencoded")
            request.AddParameter("client_id", MailUserInfos.ClientId)
            request.AddParameter("client_secret", MailUserInfos.ClientSecret)
            request.AddParameter("code", AuthorizationCode)
            request.AddParameter("grant_type", "authorization_code")
            request.AddParameter("redirect_uri", GetGenericApiUri() + "/Mails/Auth")

            If MailUserInfos.AccountTypeId = "M" Then
                request.AddParameter("scope", MailUserInfos.Scopes)
                request.AddParameter("resource", 1)
            End If


            ' Execute the request and convert the output
            Dim restResponse As IRestResponse = client.Execute(request)

            ' The response is in Json format
            Dim responseContent = restResponse.Content
            Dim jsonresp = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(responseContent)

            If jsonresp.ContainsKey(Mails.fnControls.ConstAccessToken) Then
                ApiToken = jsonresp(Mails.fnControls.ConstAccessToken).ToString

                ' Normally the refresh token is not sent back.... so if there is a new one we store it
                Dim parms As New BaseCollection
                parms.Add("UserId", ConfToken.UserSecurity.UserId)
                parms.Add("AccountTypeId", MailUserInfos.TokenType)
                parms.Add("AccessToken", jsonresp(Mails.fnControls.ConstAccessToken).ToString)
                If jsonresp.ContainsKey(Mails.fnControls.ConstRefresh_Token) Then
                    parms.Add("RefreshToken", jsonresp(Mails.fnControls.ConstRefresh_Token).ToString)
                End If
                parms.Add("Scopes", jsonresp(Mails.fnControls.ConstScopes).ToString)
                parms.Add("ExpirationDate", DateAdd(DateInterval.Second, CDbl(jsonresp(Mails.fnControls.ConstExpires_In)), DateTime.Now))
                parms.Add("MailAccountId", MailAccountId)
                If Not DM.ExecuteStored(Mails.sqlHelper.StUser_Mail_SaveToken, parms) Then
                    ' The Sp return a 'mensajeerror' string with value it means that we have a problem when try to save the token, we use this in order to improve the error sent.
                    TokenText.Text = DM.LastException.ToString()
                Else
                    'Mensaje para el usuario cuando se guarda el token de manera correcta
                    TokenText.Text = "Token desat correctament"
                    Response.Write(Mails.fnControls.MailTokenFiltered)

                    Dim EventHelper As New ObriVia.SignalR.Events.EventHelper(ObriVia.SignalR.Events.EventHelper.eEventClass.Push, ObriVia.SignalR.Events.EventHelper.eEventType.Notify)
                    Dim eventArgs As New Dictionary(Of String, Object)
                    eventArgs.Add("show", True)
                    EventHelper.sender = eventArgs
                    EventHelper.masterIdentity = "cMailsigninButtons_uwtMailsigninButtons"
                    ObriVia.SignalR.Events.FireGenericUserEvent(EventHelper, ConfToken.UserSecurity.UserName)
                End If
            Else

                ' If the REST API request responded with a 404, there is no StatusCode attribute, so we add an ErrorText with an message to explain what is wrong
                TokenText.Text = "Error obtenint el Token<br/>" + jsonresp(Mails.fnControls.ConstError_Description).ToString

            End If

        Catch ex As Exception
            TokenText.Text = ex.Message
        Finally
            If DM IsNot Nothing Then DM.Close()

        End Try

    End Sub

    'This function return the main link of the application
    Private Function GetGenericApiUri() As String

        Dim GRAPH_API_ENDPOINT As String
        If Config.AppSettings.Contains(Mails.fnControls.constMailsGraphApiEndpoint) AndAlso Not Util.IsBlank(Config.AppSettings(Mails.fnControls.constMailsGraphApiEndpoint).Value) Then
            GRAPH_API_ENDPOINT = Config.AppSettings(Mails.fnControls.constMailsGraphApiEndpoint).Value
        Else
            GRAPH_API_ENDPOINT = HttpContextManager.Current.Request.Url.GetLeftPart(UriPartial.Authority) + IIf(HttpContextManager.Current.Request.ApplicationPath = OBRIVIA.Web.GlobalVars.strBarra, OBRIVIA.Web.GlobalVars.strNothing, HttpContextManager.Current.Request.ApplicationPath).ToString()
        End If
        Return GRAPH_API_ENDPOINT

    End Function

End Class
