Imports OBRIVIA.Managers
Imports OBRIVIA.Utilities.General
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.EntityFramework
Imports Microsoft.AspNet.Identity.Owin

''' <summary>
''' Holds an in-memory list of token rows loaded from the database, and writes each change to that
''' list to the same store through SQL text. Lookups by access token or refresh token scan the
''' cached list instead of querying the database.
''' </summary>
Public Class AspNetUsers_Tokens


    ''' <summary>
    ''' On first access, or whenever the cache returns Nothing for the key, all rows are loaded
    ''' through getAllTokens and stored with -1 as the third argument. Callers lock on the list this
    ''' property returns and add to, remove from and edit it directly.
    ''' </summary>
    Public Shared ReadOnly Property Items As List(Of AspNetUsers_Token)

        Get
            If Not Caching.MyCache.GetItem(resAccount.AspNetUsers_Tokens_items) Is Nothing Then
                Return Caching.MyCache.GetItem(resAccount.AspNetUsers_Tokens_items)
            Else

                Dim result As List(Of AspNetUsers_Token) = getAllTokens()
                Caching.MyCache.AddItem(resAccount.AspNetUsers_Tokens_items, result, -1)
                Return result
            End If
        End Get
    End Property

    ''' <summary>
    ''' Wraps the identity in an OWIN AuthenticationTicket with empty properties, serializes it with
    ''' TicketSerializer and Base64-encodes the bytes so it fits the text RefreshData column.
    ''' Deserialize reverses these steps.
    ''' </summary>
    Private Shared Function Serialize(identity As System.Security.Claims.ClaimsIdentity) As String
        Dim serializer As New Microsoft.Owin.Security.DataHandler.Serializer.TicketSerializer()
        Dim ticket As New Microsoft.Owin.Security.AuthenticationTicket(identity, New Microsoft.Owin.Security.AuthenticationProperties())
        Return Convert.ToBase64String(serializer.Serialize(ticket))
    End Function
    ''' <summary>
    ''' Returns Nothing when the serializer produces no ticket. A null or malformed Base64 string
    ''' throws from Convert.FromBase64String before deserializing starts.
    ''' </summary>
    Private Shared Function Deserialize(value As String) As System.Security.Claims.ClaimsIdentity
        Dim serializer As New Microsoft.Owin.Security.DataHandler.Serializer.TicketSerializer()
        Dim ticket As Microsoft.Owin.Security.AuthenticationTicket = serializer.Deserialize(Convert.FromBase64String(value))
        If ticket Is Nothing Then
            Return Nothing
        End If
        Return ticket.Identity
    End Function
    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a quoted literal in the SQL text
    ''' built with String.Format. For example, O'Brien becomes O''Brien. Nothing is returned
    ''' unchanged.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Runs the select-all stored procedure, loads the reader into one named DataSet table and maps
    ''' each row to an AspNetUsers_Token. The string columns go through ToString, so a DBNull there
    ''' becomes an empty string. userId and both dates take the raw column value.
    ''' </summary>
    Private Shared Function getAllTokens()
        Dim result As New List(Of AspNetUsers_Token)
        Dim connInfo As System.Configuration.ConnectionStringSettings = System.Web.Configuration.WebConfigurationManager.ConnectionStrings(resAccount.database_conn_string)
        Using conn = OBRIVIA.Utilities.SQL.DbProvider.CreateConnection(connInfo)
            Using sqlCmd = OBRIVIA.Utilities.SQL.DbProvider.CreateCommand(resAccount.AspNetUsers_Tokens_select_all, conn)
                sqlCmd.CommandType = CommandType.StoredProcedure
                conn.Open()
                Using reader As System.Data.Common.DbDataReader = sqlCmd.ExecuteReader()
                    Dim dst As New DataSet
                    dst.Load(reader, LoadOption.OverwriteChanges, resAccount.tb_AspNetUsers_Tokens)
                    reader.Close()
                    ' Tables(0) is the only table in this new DataSet, the one created by the Load
                    ' call above.
                    For Each dRow As DataRow In dst.Tables(0).Rows
                        Dim token As New AspNetUsers_Token With {
                            .userId = dRow.Item(resAccount.tb_hdr_userId),
                            .TokenType = dRow.Item(resAccount.tb_hdr_TokenType).ToString,
                            .AccessToken = dRow.Item(resAccount.tb_hdr_AccessToken).ToString,
                            .RefreshToken = dRow.Item(resAccount.tb_hdr_RefreshToken).ToString,
                            .RefreshData = dRow.Item(resAccount.tb_hdr_RefreshData).ToString,
                            .Scope = dRow.Item(resAccount.tb_hdr_Scope).ToString,
                            .ExpiryDate = dRow.Item(resAccount.tb_hdr_ExpiryDate),
                            .InsertedDate = dRow.Item(resAccount.tb_hdr_Inserted),
                            .AppName = dRow.Item(resAccount.tb_hdr_AppName).ToString
                        }
                        result.Add(token)
                    Next
                End Using

            End Using
        End Using

        Return result
    End Function
    ''' <summary>
    ''' Finds the first cached row whose AccessToken matches and stores the new refresh token and
    ''' the serialized identity of RefreshTicket on it. It then runs the update statement with the
    ''' same three values. The SQL runs even when no cached row matched. The Boolean result is the
    ''' scalar returned by the statement, converted to Boolean.
    ''' </summary>
    Public Shared Function UpdateRefreshToken(AccessToken As String, RefreshToken As String, RefreshTicket As Microsoft.Owin.Security.AuthenticationTicket) As Boolean
        Dim connInfo As System.Configuration.ConnectionStringSettings = System.Web.Configuration.WebConfigurationManager.ConnectionStrings(resAccount.database_conn_string)
        ' Only the ticket's identity is kept. Its properties, such as the expiry set by the
        ' caller, are not stored.
        Dim sRefreshData As String = Serialize(RefreshTicket.Identity)
        Using conn = OBRIVIA.Utilities.SQL.DbProvider.CreateConnection(connInfo)
            SyncLock Items
                For Each o In Items
                    If o.AccessToken = AccessToken Then
                        o.RefreshData = sRefreshData
                        o.RefreshToken = RefreshToken
                        Exit For
                    End If
                Next
            End SyncLock
            ' The connection opens after the cached row has been changed, so the row stays changed
            ' in memory even if opening or the command fails.
            conn.Open()
            Using sqlCmd = OBRIVIA.Utilities.SQL.DbProvider.CreateCommand(String.Format(resAccount.AspNetUsers_Tokens_update,
                                                                          SqlText(RefreshToken),
                                                                          SqlText(sRefreshData),
                                                                          SqlText(AccessToken)
                                  ), conn)
                ' ExecuteScalar gives the first column of the first row, or Nothing when there is
                ' no row. Nothing converts to False.
                Return sqlCmd.ExecuteScalar
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Finds the cached row by refresh token, removes it from the list, deletes it from the
    ''' database and returns the identity deserialized from its RefreshData. When no cached row
    ''' matches, no SQL runs and Nothing is returned. Because the row is removed, a second call with
    ''' the same refresh token finds nothing, which makes each refresh token usable once.
    ''' </summary>
    Public Shared Function RemoveTokenFromRefresh(RefreshToken As String) As System.Security.Claims.ClaimsIdentity
        Dim connInfo As System.Configuration.ConnectionStringSettings = System.Web.Configuration.WebConfigurationManager.ConnectionStrings(resAccount.database_conn_string)

        Using conn = OBRIVIA.Utilities.SQL.DbProvider.CreateConnection(connInfo)

            Dim Row As AspNetUsers_Token = Nothing
            SyncLock Items
                For Each o In Items
                    If o.RefreshToken = RefreshToken Then
                        Row = o
                        Exit For
                    End If
                Next
            End SyncLock
            If Not Row Is Nothing Then
                SyncLock Items
                    Items.Remove(Row)
                End SyncLock
                ' The connection is opened only on the path where a row was found.
                conn.Open()
                Using sqlCmd = OBRIVIA.Utilities.SQL.DbProvider.CreateCommand(String.Format(resAccount.AspNetUsers_Tokens_delete,
                         SqlText(RefreshToken)
                      ), conn)
                    sqlCmd.ExecuteScalar()
                    Return Deserialize(Row.RefreshData)
                End Using
            End If
        End Using
        Return Nothing
    End Function
    ''' <summary>
    ''' Resolves the user id from the user name with one scalar query. It then adds a bearer-token
    ''' row for that id to the cache and inserts the same row into the database on the still-open
    ''' connection. RefreshToken, RefreshData and Scope are left unset, and UpdateRefreshToken fills
    ''' in the refresh fields later.
    ''' </summary>
    Public Shared Function InsertToken(AccessToken As String, UserName As String, ExpiryDate As Date, AppName As String) As Boolean
        Dim connInfo As System.Configuration.ConnectionStringSettings = System.Web.Configuration.WebConfigurationManager.ConnectionStrings(resAccount.database_conn_string)
        Using conn = OBRIVIA.Utilities.SQL.DbProvider.CreateConnection(connInfo)
            Dim UserId As String
            Using sqlCmd = OBRIVIA.Utilities.SQL.DbProvider.CreateCommand(String.Format(resAccount.AspNetUsers_Tokens_getByUserName,
                                                                          SqlText(UserName)
                                  ), conn)
                conn.Open()
                UserId = sqlCmd.ExecuteScalar
            End Using


            ' sInsertedDate is the value written to the database, while the cached row reads
            ' Date.Now again. The two times can therefore differ slightly.
            Dim sInsertedDate As Date = Now
            Dim token As New AspNetUsers_Token With {
                .userId = UserId,
                .TokenType = resAccount.tokenTypeBearer,
                .AccessToken = AccessToken,
                .ExpiryDate = ExpiryDate,
                .InsertedDate = Date.Now,
                .AppName = AppName
            }
            SyncLock Items
                Items.Add(token)
            End SyncLock
            ' Both dates are formatted with the tokenDateFormat pattern. A blank AppName is
            ' replaced by the tokenAppName_whenBlank text. Otherwise the quote-doubled name is
            ' wrapped in textSingleQuote, so that format slot receives either a quoted literal or
            ' the fallback text as it stands.
            Using sqlCmd = OBRIVIA.Utilities.SQL.DbProvider.CreateCommand(String.Format(resAccount.insert_token,
                                                            SqlText(UserId),
                                                            SqlText(AccessToken),
                                                            ExpiryDate.ToString(resAccount.tokenDateFormat),
                                                            sInsertedDate.ToString(resAccount.tokenDateFormat),
                                                            IIf(Util.IsBlank(AppName), resAccount.tokenAppName_whenBlank, resAccount.textSingleQuote & SqlText(AppName) & resAccount.textSingleQuote)
                                  ), conn)

                Return sqlCmd.ExecuteScalar
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Two queries on one connection: first the user id for the name, then the latest token for
    ''' that id. The result is the second query's scalar, or Nothing when it returns no row.
    ''' </summary>
    Public Shared Function GetLatestToken(UserName As String) As String
        Dim connInfo As System.Configuration.ConnectionStringSettings = System.Web.Configuration.WebConfigurationManager.ConnectionStrings(resAccount.database_conn_string)
        Using conn = OBRIVIA.Utilities.SQL.DbProvider.CreateConnection(connInfo)
            Dim UserId As String
            Using sqlCmd = OBRIVIA.Utilities.SQL.DbProvider.CreateCommand(String.Format(resAccount.AspNetUsers_Tokens_getByUserName,
                                                                     SqlText(UserName)
                                  ), conn)
                ' The connection is opened inside the first command's Using block and stays open
                ' for the second command, which is why that command has no Open call.
                conn.Open()
                UserId = sqlCmd.ExecuteScalar
            End Using

            Dim res As String
            Using sqlCmd = OBRIVIA.Utilities.SQL.DbProvider.CreateCommand(String.Format(resAccount.GetLatestToken,
                                                                     SqlText(UserId)
                                  ), conn)

                res = sqlCmd.ExecuteScalar
            End Using
            Return res
        End Using
    End Function
End Class
''' <summary>
''' One row of the tokens table as held in the cache. UpdateRefreshToken edits instances in place,
''' so every holder of a reference to the row sees the new refresh fields.
''' </summary>
Public Class AspNetUsers_Token
    Property userId As String
    Property TokenType As String
    Property AccessToken As String
    Property RefreshToken As String
    Property RefreshData As String
    Property Scope As String
    Property AppName As String
    Property ExpiryDate As Date
    Property InsertedDate As Date
End Class
''' <summary>
''' OWIN refresh-token provider. The async pair issues a GUID-style refresh token that is looked up
''' in the tokens cache. The synchronous pair instead puts the serialized ticket itself into the
''' token.
''' </summary>
Public Class BasicRefreshTokenProvider
    Implements Microsoft.Owin.Security.Infrastructure.IAuthenticationTokenProvider
    Public Sub Create(context As Microsoft.Owin.Security.Infrastructure.AuthenticationTokenCreateContext) Implements Microsoft.Owin.Security.Infrastructure.IAuthenticationTokenProvider.Create


        ' The token is the ticket serialized and protected by the context's data format, so no
        ' storage is needed to read it back.
        context.SetToken(context.SerializeTicket())

    End Sub
    Public Sub Receive(context As Microsoft.Owin.Security.Infrastructure.AuthenticationTokenReceiveContext) Implements Microsoft.Owin.Security.Infrastructure.IAuthenticationTokenProvider.Receive


        ' Restores the ticket from the token text using the same data format that Create used.
        context.DeserializeTicket(context.Token)

    End Sub
    ''' <summary>
    ''' Starts with a new GUID but uses the value of any existing refresh-token claim on the
    ''' identity instead. If several such claims exist, the last one wins. A new value is added as a
    ''' claim, so later refreshes of this identity hand out the same refresh token.
    ''' </summary>
    Async Function CreateAsync(context As Microsoft.Owin.Security.Infrastructure.AuthenticationTokenCreateContext) As Task Implements Microsoft.Owin.Security.Infrastructure.IAuthenticationTokenProvider.CreateAsync
        Dim RefreshToken As String = Guid.NewGuid().ToString()

        For Each o In context.Ticket.Identity.Claims

            If o.Type.ToString = resAccount.textRefreshToken Then
                RefreshToken = o.Value
            End If

        Next

        ' Copies the ticket's property dictionary and keeps its issue time. Expiry is set to now
        ' plus the tokenExpirationTime setting in minutes, so 60 means one hour after this call.
        Dim refreshTokenProperties As New Microsoft.Owin.Security.AuthenticationProperties(context.Ticket.Properties.Dictionary) With {
           .IssuedUtc = context.Ticket.Properties.IssuedUtc,
           .ExpiresUtc = DateTime.UtcNow.AddMinutes(Config.AppSettings!tokenExpirationTime.Value)
       }
        If context.Ticket.Identity.FindFirst(resAccount.textRefreshToken) Is Nothing Then
            context.Ticket.Identity.AddClaim(New System.Security.Claims.Claim(resAccount.textRefreshToken, RefreshToken))
        End If
        Dim refreshTokenTicket As New Microsoft.Owin.Security.AuthenticationTicket(context.Ticket.Identity, refreshTokenProperties)
        ' The access token is read from the OWIN context under the ACCESS_TOKEN_NAME key. If
        ' nothing was stored under that key earlier in the request, Get returns Nothing, no cached
        ' row matches, and only the SQL update runs.
        AspNetUsers_Tokens.UpdateRefreshToken(context.OwinContext.Get(Of String)(My.Resources.Settings.ACCESS_TOKEN_NAME), RefreshToken, refreshTokenTicket)

        context.SetToken(RefreshToken)

    End Function
    ''' <summary>
    ''' Finds the cached row holding the presented refresh token, consumes it through
    ''' RemoveTokenFromRefresh and rebuilds a ticket from the stored identity. The ticket's issue
    ''' and expiry times come from the row's InsertedDate and the ExpiryDate written by InsertToken.
    ''' An unknown token gets the invalidToken text as a 401 JSON response and no ticket.
    ''' </summary>
    Async Function ReceiveAsync(context As Microsoft.Owin.Security.Infrastructure.AuthenticationTokenReceiveContext) As Task Implements Microsoft.Owin.Security.Infrastructure.IAuthenticationTokenProvider.ReceiveAsync

        ' Any exception inside the Try ends the method with no ticket set and no response written
        ' by this code.
        Try
            Dim token As AspNetUsers_Token = Nothing
            SyncLock AspNetUsers_Tokens.Items
                For Each o In AspNetUsers_Tokens.Items
                    If o.RefreshToken = context.Token Then
                        token = o
                        Exit For
                    End If
                Next
            End SyncLock
            If Not token Is Nothing Then
                Dim info As System.Security.Claims.ClaimsIdentity = AspNetUsers_Tokens.RemoveTokenFromRefresh(token.RefreshToken)
                Dim refreshTokenProperties As New Microsoft.Owin.Security.AuthenticationProperties() With {
             .IssuedUtc = token.InsertedDate,
             .ExpiresUtc = token.ExpiryDate
         }
                Dim iTicket As New Microsoft.Owin.Security.AuthenticationTicket(info, refreshTokenProperties)
                context.SetTicket(iTicket)
            Else
                context.Response.Write(resAccount.invalidToken)
                context.Response.ContentType = resAccount.jsonApplicationText
                context.Response.StatusCode = 401

            End If

        Catch ex As Exception

        End Try
    End Function
End Class
''' <summary>
''' Lets a bearer token arrive in the query string. When the parameter named by resAccount.token is
''' present and non-empty, it replaces context.Token. Otherwise context.Token keeps the value it
''' already had.
''' </summary>
Public Class QueryStringOAuthBearerProvider
    Inherits Microsoft.Owin.Security.OAuth.OAuthBearerAuthenticationProvider

    Public Overrides Function RequestToken(context As Microsoft.Owin.Security.OAuth.OAuthRequestTokenContext) As Task

        Dim value As String = context.Request.Query.Get(resAccount.token)
        If Not String.IsNullOrEmpty(value) Then
            context.Token = value
        End If

        ' Returns an already-completed task, since no asynchronous work is done here.
        Return Task.FromResult(Of Object)(Nothing)

    End Function


End Class
''' <summary>
''' Sends each Identity message as a mail to message.Destination. SmtpClient is built with no
''' arguments, so the server and default sender come from the system.net mailSettings configuration.
''' </summary>
Public Class EmailService
    Implements Microsoft.AspNet.Identity.IIdentityMessageService
    Public Async Function SendAsync(message As Microsoft.AspNet.Identity.IdentityMessage) As Task Implements Microsoft.AspNet.Identity.IIdentityMessageService.SendAsync

        Using smtp As New System.Net.Mail.SmtpClient(), nwMsg As New System.Net.Mail.MailMessage

            nwMsg.To.Add(message.Destination)
            nwMsg.Subject = message.Subject
            nwMsg.Body = message.Body

            Await smtp.SendMailAsync(nwMsg)
        End Using

    End Function
End Class
Public Class SmsService
    Implements Microsoft.AspNet.Identity.IIdentityMessageService
    Public Function SendAsync(message As Microsoft.AspNet.Identity.IdentityMessage) As Task Implements Microsoft.AspNet.Identity.IIdentityMessageService.SendAsync
        Return Task.FromResult(0)
    End Function
End Class

' Configure the application user manager used in this application. UserManager is defined in ASP.NET Identity and is used by the application.
Public Class ApplicationUserManager
    Inherits Microsoft.AspNet.Identity.UserManager(Of ApplicationUser)
    ''' <summary>
    ''' Remembers the data-protection provider from the last options that carried one. Managers
    ''' created later without options can then build their user token provider from it.
    ''' </summary>
    Public Shared Shadows currentProvider As Microsoft.Owin.Security.DataProtection.IDataProtectionProvider = Nothing
    Public Sub New(store As Microsoft.AspNet.Identity.IUserStore(Of ApplicationUser))
        MyBase.New(store)
    End Sub

    ''' <summary>
    ''' Builds the store over a new ApplicationDbContext. The overload below instead uses the
    ''' ApplicationDbContext already registered in the OWIN context.
    ''' </summary>
    Public Shared Shadows Function Create(options As Microsoft.AspNet.Identity.Owin.IdentityFactoryOptions(Of ApplicationUserManager)) As ApplicationUserManager
        Dim manager = New ApplicationUserManager(New Microsoft.AspNet.Identity.EntityFramework.UserStore(Of ApplicationUser)(New ApplicationDbContext()))
        Return createInt(manager, options)
    End Function

    Public Shared Shadows Function Create(options As Microsoft.AspNet.Identity.Owin.IdentityFactoryOptions(Of ApplicationUserManager), context As Microsoft.Owin.IOwinContext) As ApplicationUserManager
        Dim manager = New ApplicationUserManager(New Microsoft.AspNet.Identity.EntityFramework.UserStore(Of ApplicationUser)(context.Get(Of ApplicationDbContext)()))
        Return createInt(manager, options)
    End Function

    ''' <summary>
    ''' Applies the settings shared by both Create overloads. User names may contain
    ''' non-alphanumeric characters and emails must be unique. Lockout is enabled for new users, and
    ''' 5 failed attempts lock the account for 5 minutes.
    ''' </summary>
    Private Shared Function createInt(manager As ApplicationUserManager, ByVal options As Microsoft.AspNet.Identity.Owin.IdentityFactoryOptions(Of ApplicationUserManager)) As ApplicationUserManager
        ' Configure validation logic for usernames

        manager.UserValidator = New Microsoft.AspNet.Identity.UserValidator(Of ApplicationUser)(manager) With {
                    .AllowOnlyAlphanumericUserNames = False,
                    .RequireUniqueEmail = True
                    }

        manager.PasswordValidator = Utils.getPasswordValidator
        ' Register two factor authentication providers. This application uses Phone and Emails as a step of receiving a code for verifying the user
        manager.RegisterTwoFactorProvider(resAccount.PhoneCode, New Microsoft.AspNet.Identity.PhoneNumberTokenProvider(Of ApplicationUser) With {
                            .MessageFormat = resAccount.YourSecurityCodeIs
                      })
        manager.RegisterTwoFactorProvider(resAccount.EmailCode, New Microsoft.AspNet.Identity.EmailTokenProvider(Of ApplicationUser) With {
                        .Subject = resAccount.SecurityCode,
                        .BodyFormat = resAccount.YourSecurityCodeIs
                    })

        manager.UserLockoutEnabledByDefault = True
        manager.DefaultAccountLockoutTimeSpan = TimeSpan.FromMinutes(5)
        manager.MaxFailedAccessAttemptsBeforeLockout = 5

        manager.EmailService = New EmailService
        manager.SmsService = New SmsService
        ' When options are blank, the stored currentProvider is used if one exists; otherwise a
        ' DPAPI provider is created. When options are given, their provider is used and
        ' remembered. If the given options carry no provider, UserTokenProvider is left unset.
        If Util.IsBlank(options) Then
            If Util.IsBlank(currentProvider) Then
                Dim dataProtectionProvider = New Microsoft.Owin.Security.DataProtection.DpapiDataProtectionProvider(resAccount.textCarEmpUsers)
                manager.UserTokenProvider = New Microsoft.AspNet.Identity.Owin.DataProtectorTokenProvider(Of ApplicationUser)(dataProtectionProvider.Create(resAccount.textCarEmpUsers))
            Else
                manager.UserTokenProvider = New Microsoft.AspNet.Identity.Owin.DataProtectorTokenProvider(Of ApplicationUser)(currentProvider.Create(resAccount.textCarEmpUsers))
            End If
        Else

            If Not options.DataProtectionProvider Is Nothing Then
                currentProvider = options.DataProtectionProvider
                manager.UserTokenProvider = New Microsoft.AspNet.Identity.Owin.DataProtectorTokenProvider(Of ApplicationUser)(options.DataProtectionProvider.Create(resAccount.textCarEmpUsers))
            End If
        End If
        Return manager
    End Function
    ''' <summary>
    ''' A value containing the AtSymbol text is looked up as an email, and any other value as a user
    ''' name. No match returns Nothing, and a null userName throws at Contains. A found user whose
    ''' lower-cased name equals adminStr is never returned; an InvalidOperationException with
    ''' adminPassword_Error is thrown instead.
    ''' </summary>
    Public Function FindByEmailOrUserName(userName As String) As ApplicationUser
        Dim user As ApplicationUser = Nothing
        If userName.Contains(resAccount.AtSymbol) Then
            user = Me.FindByEmail(userName)
        Else
            user = Me.FindByName(userName)
        End If
        If Not user Is Nothing Then
            If user.UserName.ToLower = resAccount.adminStr Then
                Throw New InvalidOperationException(resAccount.adminPassword_Error)
            End If
        End If


        Return user
    End Function

End Class
