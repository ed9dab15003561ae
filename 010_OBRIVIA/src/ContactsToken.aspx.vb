Imports System.Web
Imports System.Web.UI
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Configuration
Imports RestSharp
Imports Newtonsoft.Json
Imports OBRIVIA.Web
Imports OBRIVIA.Data

Public Class ContactsToken
    Inherits System.Web.UI.Page

    Protected WithEvents TokenText As System.Web.UI.WebControls.Label

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim DM As New DataManager(Global.Resources.StringTable.CachedText23())

        Try

            ' This it's going to read the parameters from URL
            Dim AuthorizationCode As String = HttpContext.Current.Request.QueryString("code")
            Dim SearchType As String = HttpContext.Current.Request.QueryString("state").Split("#"c)(0)
            Dim NextPageVariable As String = HttpContext.Current.Request.QueryString("state").Split("#"c)(1)

            Dim ContactsWebClientAppId As String = Config.AppSettings("ContactsWebClientAppId").Value
            Dim ContactWebClientId As String = Config.AppSettings("ContactWebClientId").Value
            Dim ContactsWebClientSecret As String = Config.AppSettings("ContactsWebClientSecret").Value

            ' Initialize variables
            Dim ApiToken = OBRIVIA.Web.GlobalVars.strNothing
            Dim strApiLocation = "https://login.microsoftonline.com/common/oauth2/v2.0/token"

            If Not Util.IsBlank(Config.AppSettings("ContactGAPIEndpoint").Value) Then
                strApiLocation = Config.AppSettings("ContactGAPIEndpoint").Value.Replace("{tenant}", ContactsWebClientAppId)
            End If

            ' Create REST client passing the URI
            Dim client = New RestSharp.RestClient(strApiLocation)

            ' Create a REST request object
            Dim request = New RestSharp.RestRequest(RestSharp.Method.POST)
            request.AddHeader("content-type", "application/x-www-form-urlencoded")
            request.AddParameter("client_id", ContactWebClientId)

            ' Depending on the required scope, we build the request...
            If SearchType = "Work" Then
                request.AddParameter("scope", "Contacts.Read")
            ElseIf SearchType = "Personal" Then
                request.AddParameter("scope", "Contacts.Personal.Read")
            End If

            request.AddParameter("code", AuthorizationCode)
            request.AddParameter("redirect_uri", GetGenericApiUri() + "/SOCIAL/ReceiveToken.aspx")
            request.AddParameter("grant_type", "authorization_code")
            request.AddParameter("client_secret", ContactsWebClientSecret)

            ' Execute the request and convert the output
            Dim restResponse As IRestResponse = client.Execute(request)

            ' The response is in Json format
            Dim responseContent = restResponse.Content
            Dim jsonresp = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(responseContent)

            If jsonresp.ContainsKey("access_token") Then
                ApiToken = jsonresp("access_token").ToString

                ' Normally the refresh token is not sent back.... so if there is a new one we store it
                Dim parms As New BaseCollection
                parms.Add("UserId", ConfToken.UserSecurity.UserId)
                parms.Add("AccountTypeId", "Contacts" + SearchType)
                parms.Add("AccessToken", jsonresp("access_token").ToString)
                If jsonresp.ContainsKey("refresh_token") Then
                    parms.Add("RefreshToken", jsonresp("refresh_token").ToString)
                End If
                If SearchType = "Work" Then
                    parms.Add("Scopes", "Contacts.Read")
                ElseIf SearchType = "Personal" Then
                    parms.Add("Scopes", "Contacts.Personal.Read")
                End If
                parms.Add("ExpirationDate", DateAdd(DateInterval.Second, _
                                         CDbl(jsonresp("expires_in")), _
                                         DateTime.Now))
                parms.Add("MailAccountId", DBNull.Value)
                If Not DM.ExecuteStored("gs_User_Mail_SaveToken", parms) Then
                    ' The Sp return a 'mensajeerror' string with value it means that we have a problem when try to save the token, we use this in order to improve the error sent.
                    TokenText.Text = DM.LastException.ToString()
                Else
                    'Mensaje para el usuario cuando se guarda el token de manera correcta
                    TokenText.Text = "Token desat correctament"
                    Response.Write(Mails.fnControls.MailTokenFiltered)
                End If
            Else

                ' If the REST API request responded with a 404, there is no StatusCode attribute, so we add an ErrorText with an message to explain what is wrong
                TokenText.Text = "Error obtenint el Token<br/>" + jsonresp("error_description").ToString

            End If

        Catch ex As Exception
            TokenText.Text = ex.Message
        Finally
            If DM IsNot Nothing Then DM.Close()

        End Try

    End Sub


    'This function return the main link of the application
    Private Function GetGenericApiUri() As String
        Return HttpContextManager.Current.Request.Url.GetLeftPart(UriPartial.Authority) + IIf(HttpContextManager.Current.Request.ApplicationPath = OBRIVIA.Web.GlobalVars.strBarra, OBRIVIA.Web.GlobalVars.strNothing, HttpContextManager.Current.Request.ApplicationPath).ToString()

    End Function
End Class
