Imports System
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Linq
Imports System.Security.Claims
Imports System.Web
Imports OBRIVIA.Authentication
Imports OBRIVIA.Utilities
Imports OBRIVIA.Utilities.General

''' <summary>
''' Serves a stored document looked up by token, whole or as a thumbnail, while impersonating.
''' </summary>
Public Class Download
    Implements IHttpHandler

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest

        ' DESC: Before get the files, check the user authenticity
        If Config.AppSettings.Contains("USE_NO_AUTH_HANDLERS") AndAlso Config.AppSettings("USE_NO_AUTH_HANDLERS").Value.ToString().ToLower() = "true" Then
            ' NOTE: It uses no auth -but we NEED to leave the authentication process in there because in the portals we use to use complex ways of doing a clientID + HASH in the URL to prevent
            ' NOTE: the discovery of other's documentIDs
        Else
            If General.Security.getIdentity(context.User) Is Nothing Then
                Dim returnUrl As String = Nothing
                ' At the application root returnUrl stays Nothing, and the concatenation yields
                ' the bare login path.
                If Not context.Request.ApplicationPath = context.Request.RawUrl Then
                    returnUrl = "?ReturnUrl=" + HttpUtility.UrlEncode(context.Request.RawUrl)
                End If
                context.Response.Redirect("~/Account/Login" + returnUrl, False)
                GoTo TokenRefreshDone
            End If
        End If
        ' ENDDESC

        ' DESC: If the user is Authenticated and has an AccessToken associated -we want to refresh it to avoid its expiration
        If TypeOf context.User Is ClaimsPrincipal AndAlso CType(context.User, ClaimsPrincipal).Identities.Count > 0 AndAlso CType(context.User, ClaimsPrincipal).Identities(0).Name <> "00000000-0000-0000-0000-000000000000" And Not Util.IsBlank(context.Request.QueryString("access_token")) Then
            Dim reasonResult As String = Nothing
            Dim name = CType(context.User, ClaimsPrincipal).Identities(0).Name
            Dim LoginServ As New LoginService
            LoginServ.AccessTokenSignIn(name, context.Request.QueryString("access_token"), True, False, reasonResult, False)
        End If
        ' ENDDESC

TokenRefreshDone:
        Dim docAttached As Boolean = False
        Dim contentType As String = "application/octet-stream"

        ' DESC: Before get the files, check the user authenticity
        If Config.AppSettings.Contains("USE_NO_AUTH_HANDLERS") AndAlso Config.AppSettings("USE_NO_AUTH_HANDLERS").Value.ToString().ToLower() = "true" Then
            ' NOTE: It uses no auth as the name already says on the elvavelConfig, it is necessary when dealing with ClientID - QuerystringHash combinations in order to hide the
            ' NOTE: documentIDs in the URL from the final user being Non Authenticated on the OBRIVIA WebSite (Commonly in Self Service Portals)
        Else
            ' Checked again so an unauthenticated request stops with 401 before impersonation and
            ' file access begin.
            If General.Security.getIdentity(context.User) Is Nothing Then
                context.Response.Write("Not authorized")
                context.Response.ContentType = "text/plain"
                context.Response.StatusCode = 401
                Return
            End If
        End If
        ' ENDDESC

        Dim impersonation As New OBRIVIA.Security.Impersonate
        ' The outer Finally undoes impersonation on every exit, including the early 404 and
        ' Expired returns.
        Try
            impersonation.startImpersonation()

            Dim token As String = context.Request.QueryString("token")
            Dim maxSize As String = context.Request.QueryString("maxsize")
            ' A maxsize such as "200x150" (or "true": 75x75) asks for a thumbnail.
            Dim returnMiniature As Boolean = Not General.Util.IsBlank(maxSize) AndAlso Not String.Equals(maxSize, "false", StringComparison.OrdinalIgnoreCase)

            If context.Request.QueryString("DocAttached") = "true" Then
                docAttached = True
            End If

            ' Nothing means the token matches no document, which answers 404 like a missing file.
            Dim downloadItem As Utilities.Download = Utilities.Download.GetDocumentFromToken(HttpUtility.UrlDecode(token))

            If downloadItem Is Nothing Then
                context.Response.Write("Not found")
                context.Response.ContentType = "text/plain"
                context.Response.StatusCode = 404
                Return
            End If

            Dim file As New FileInfo(downloadItem.Path)

            If Not file.Exists Then
                context.Response.Write("Not found")
                context.Response.ContentType = "text/plain"
                context.Response.StatusCode = 404
                Return
            Else
                ' An expired delete-after-download file is removed here even though it is never
                ' sent.
                If downloadItem.ExpiredDate.HasValue AndAlso downloadItem.ExpiredDate.Value < Now Then
                    If downloadItem.DeleteAfterDownload Then
                        file.Delete()
                    End If
                    context.Response.Write("Expired")
                    context.Response.ContentType = "text/plain"
                    context.Response.StatusCode = 500
                    Return
                Else
                    ' The inner Finally deletes a delete-after-download file whether the transfer
                    ' succeeded or threw.
                    Try
                        ' The headers go first: Mono sends them with the file's first bytes.
                        If docAttached Then
                            ' Only attachments get a MIME type from the file name; inline
                            ' responses keep application/octet-stream.
                            contentType = MimeMapping.GetMimeMapping(file.Name)
                            ' ".aspx" in the name becomes "_", e.g. "report.aspx.pdf" is sent as
                            ' "report_.pdf".
                            context.Response.AddHeader("content-disposition", "attachment;filename=" & file.Name.Replace(".aspx", "_"))
                        Else
                            context.Response.AddHeader("content-disposition", "inline;filename=" & file.Name.Replace(".aspx", "_"))
                        End If

                        context.Response.ContentType = contentType
                        If returnMiniature Then
                            Dim widthMax As Integer = 0
                            Dim heightMax As Integer = 0
                            If Not General.Util.IsBlank(maxSize) Then
                                If maxSize.Length > 0 AndAlso maxSize.Contains("x") Then
                                    ' Example: maxsize "200x150" gives width 200 and height 150;
                                    ' without an "x" both stay 0.
                                    widthMax = maxSize.Split("x"c)(0)
                                    heightMax = maxSize.Split("x"c)(1)
                                End If
                            End If
                            Dim imageMiniature As Byte() = General.Util.GetMiniature(downloadItem.Path.ToString(), widthMax, heightMax)
                            ' When no thumbnail bytes come back, the original file is sent
                            ' instead.
                            If Not General.Util.IsBlank(imageMiniature) Then
                                context.Response.BinaryWrite(imageMiniature)
                            Else
                                context.Response.TransmitFile(downloadItem.Path)
                            End If
                        Else
                            context.Response.TransmitFile(downloadItem.Path)
                        End If
                        ' Flushing happens before the inner Finally can delete the file.
                        context.Response.Flush()
                    Finally
                        If downloadItem.DeleteAfterDownload Then
                            file.Delete()
                        End If
                    End Try
                End If

            End If

        Finally

            impersonation.undoImpersonation()

        End Try


    End Sub

    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            ' False makes ASP.NET create a new handler instance for each request.
            Return False
        End Get
    End Property

End Class
