''' <summary>
''' Names of the sign-in set-up: cookies, OAuth endpoints, settings keys and the global-config query.
''' </summary>
Friend NotInheritable Class elvavelAccountCodes
    ''' <summary>
    ''' The authentication cookie name, which sits beside CookieNameSeparator.
    ''' </summary>
    Public Const CookieName As String = ".OBRIVIA.Auth"
    Public Const CookieNameSeparator As String = "_"
    Public Const ConnectionStringNameGlobalConfig As String = "ApplicationServices"
    ''' <summary>
    ''' Reads one fixed key from GlobalConfig and takes no placeholder, so it is used as it stands.
    ''' </summary>
    Public Const ESETCODE_ROW As String = "SELECT ConfigValue FROM GlobalConfig WHERE ConfigKey = 'esetcode'"
    ''' <summary>
    ''' Taken from ASP.NET Identity's DefaultAuthenticationTypes, so the name matches the one its
    ''' cookie middleware uses for the application cookie.
    ''' </summary>
    Public Const AuthenticationType As String = Microsoft.AspNet.Identity.DefaultAuthenticationTypes.ApplicationCookie
    ''' <summary>
    ''' Also taken from DefaultAuthenticationTypes: the external sign-in cookie type.
    ''' </summary>
    Public Const ExternalCookie As String = Microsoft.AspNet.Identity.DefaultAuthenticationTypes.ExternalCookie
    Public Const s_RevelatorTokenType As String = "TokenType"
    Public Const RevelatorToken_Database As String = "database"
    Public Const s_AccessTokenExpireTimeSpan As String = "AccessTokenExpireTimeSpan"
    Public Const s_AllowInsecureHttp As String = "AllowInsecureHttp"
    Public Const AuthorizeEndpointPath As String = "/api/Account/Authorize"
    Public Const TokenEndpointPath As String = "/Token"
    ''' <summary>
    ''' The "N" format of Guid.ToString gives 32 hex digits with no hyphens or braces.
    ''' </summary>
    Public Const Guid_toString As String = "N"
    Public Const SPACE_CHAR As String = " "
    Public Const HTTP_VERSION As String = "SERVER_PROTOCOL"
    ''' <summary>
    ''' A String.Format pattern for one header line: name "Host" and value "x" give "Host: x".
    ''' </summary>
    Public Const HeaderLine_format As String = "{0}: {1}"
End Class

''' <summary>
''' The token table, its queries and the texts of the user manager.
''' </summary>
Friend NotInheritable Class resAccount
    ''' <summary>
    ''' The same connection name as ConnectionStringNameGlobalConfig and CS_CONN_NAME, so token rows
    ''' and the global config share one database.
    ''' </summary>
    Public Const database_conn_string As String = "ApplicationServices"
    Public Const AspNetUsers_Tokens_items As String = "AspNetUsers_Tokens"
    Public Const AspNetUsers_Tokens_select_all As String = "AspNetUsers_Tokens_SelectAll"
    Public Const tb_AspNetUsers_Tokens As String = "AspNetUsers_Tokens"
    ''' <summary>
    ''' This constant and those that follow through AppName are the columns of AspNetUsers_Tokens.
    ''' insert_token names them in the same spelling.
    ''' </summary>
    Public Const tb_hdr_userId As String = "UserId"
    Public Const tb_hdr_TokenType As String = "TokenType"
    Public Const tb_hdr_AccessToken As String = "AccessToken"
    Public Const tb_hdr_RefreshToken As String = "RefreshToken"
    Public Const tb_hdr_RefreshData As String = "RefreshData"
    Public Const tb_hdr_Scope As String = "Scope"
    Public Const tb_hdr_ExpiryDate As String = "ExpiryDate"
    Public Const tb_hdr_Inserted As String = "InsertedDate"
    Public Const tb_hdr_AppName As String = "AppName"
    ''' <summary>
    ''' String.Format fills {0}, {1} and {2} inside single quotes, so the values are written
    ''' straight into the SQL text.
    ''' </summary>
    Public Const AspNetUsers_Tokens_update As String = "UPDATE AspNetUsers_Tokens SET RefreshToken = '{0}', RefreshData = '{1}' WHERE AccessToken = '{2}'"
    Public Const AspNetUsers_Tokens_delete As String = "DELETE FROM AspNetUsers_Tokens WHERE RefreshToken = '{0}'"
    Public Const AspNetUsers_Tokens_getByUserName As String = "SELECT Id FROM AspNetUsers WHERE UserName = '{0}'"
    ''' <summary>
    ''' Returns at most one row: the newest unexpired access token of the user. It uses NOW() and
    ''' LIMIT, so the target database must accept that syntax.
    ''' </summary>
    Public Const GetLatestToken As String = "SELECT AccessToken FROM AspNetUsers_Tokens WHERE UserId = '{0}' AND ExpiryDate > NOW() ORDER BY InsertedDate DESC LIMIT 1"
    ''' <summary>
    ''' {0} to {3} sit inside quotes but {4} does not, so the caller passes either an already quoted
    ''' app name or the literal NULL of tokenAppName_whenBlank. TokenType is always written as
    ''' bearer.
    ''' </summary>
    Public Const insert_token As String = "INSERT INTO AspNetUsers_Tokens (UserId, TokenType, AccessToken, ExpiryDate, InsertedDate, AppName) VALUES ('{0}', 'bearer', '{1}', '{2}', '{3}', {4})"
    Public Const tokenTypeBearer As String = "bearer"
    ''' <summary>
    ''' HH is the 24-hour clock, and MM is month while mm is minutes, for the ExpiryDate and
    ''' InsertedDate values of insert_token.
    ''' </summary>
    Public Const tokenDateFormat As String = "yyyy-MM-dd HH:mm:ss"
    ''' <summary>
    ''' Written unquoted into {4} of insert_token, so the column receives SQL NULL rather than the
    ''' text.
    ''' </summary>
    Public Const tokenAppName_whenBlank As String = "NULL"
    Public Const textSingleQuote As String = "'"
    Public Const textRefreshToken As String = "refresh_token"
    ''' <summary>
    ''' Doubled quotes are Visual Basic's escape, so the value is the JSON object
    ''' {"error":"invalid_grant"}.
    ''' </summary>
    Public Const invalidToken As String = "{""error"":""invalid_grant""}"
    Public Const jsonApplicationText As String = "application/json"
    Public Const token As String = "access_token"
    Public Const PhoneCode As String = "Phone Code"
    Public Const EmailCode As String = "Email Code"
    Public Const SecurityCode As String = "Security Code"
    ''' <summary>
    ''' {0} receives the security code.
    ''' </summary>
    Public Const YourSecurityCodeIs As String = "Your security code is {0}"
    Public Const textCarEmpUsers As String = "ASP.NET Identity"
    Public Const AtSymbol As String = "@"
    Public Const adminStr As String = "system"
    Public Const adminPassword_Error As String = "The system account does not sign in."
End Class

''' <summary>
''' Query-string names of the authorize endpoint.
''' </summary>
Friend NotInheritable Class ApiConst
    Public Const RedirectUriName As String = "redirect_uri"
    Public Const clientId As String = "client_id"
    Public Const state As String = "state"
    ''' <summary>
    ''' A fragment for string concatenation, not a name: it is followed by the code, then andSign
    ''' and the state.
    ''' </summary>
    Public Const AccessToken As String = "?code="
    Public Const andSign As String = "&state="
    ''' <summary>
    ''' Ends with ReturnUrl=, so the URL to return to is appended directly after it.
    ''' </summary>
    Public Const AccessUri As String = "/login1.aspx?ReturnUrl="
End Class

''' <summary>
''' The two column names read by the PasswordValidator_WebApi select in OBRIVIA.Utilities.Constants.
''' </summary>
Friend NotInheritable Class PasswordValidator_WebApiFields
    Public Const RuleName As String = "RuleName"
    Public Const RuleValue As String = "RuleValue"
End Class

''' <summary>
''' Values expected in the RuleName column. Each row's RuleValue sets the matching password rule.
''' </summary>
Friend NotInheritable Class PasswordValidator_WebApiFieldValues
    Public Const RequiredLength As String = "RequiredLength"
    Public Const RequireDigit As String = "RequireDigit"
    Public Const RequireLowercase As String = "RequireLowercase"
    Public Const RequireNonLetterOrDigit As String = "RequireNonLetterOrDigit"
    Public Const RequireUppercase As String = "RequireUppercase"
End Class

''' <summary>
''' Connection, header, claim and message names of the OAuth server.
''' </summary>
Friend Module OAuthConstants
    Public Const CS_CONN_NAME As String = "ApplicationServices"
    ''' <summary>
    ''' A count of rows with the user name filled into '{0}'. Zero means the user name is not in
    ''' Users.
    ''' </summary>
    Public Const user_name_obrivia_users_ctrl As String = "SELECT COUNT(*) FROM Users WHERE UserName = '{0}'"
    Public Const password_where_user_name_obrivia_users_ctrl As String = "SELECT Password FROM Users WHERE UserName = '{0}'"
    ''' <summary>
    ''' Holds the same header name as Access_Control_Allow_Methods_ctrl, and is paired with the
    ''' "POST, OPTIONS" value of CRS_Token_ctrl.
    ''' </summary>
    Public Const CRS_Headers_ctrl As String = "Access-Control-Allow-Methods"
    Public Const CRS_Token_ctrl As String = "POST, OPTIONS"
    Public Const access_control_headers_ctrl As String = "Access-Control-Allow-Headers"
    Public Const Access_Control_Allow_Origin_ctrl As String = "Access-Control-Allow-Origin"
    Public Const Access_Control_Allow_Methods_ctrl As String = "Access-Control-Allow-Methods"
    Public Const Access_Control_Expose_Headers_ctrl As String = "Access-Control-Expose-Headers"
    Public Const Access_Control_Allow_Credential_ctrl As String = "Access-Control-Allow-Credentials"
    Public Const cms_site_ctrl As String = "cms_site"
    Public Const invalid_grant_ctrl As String = "invalid_grant"
    Public Const send_secure_authorization_headers_ctrl As String = "Authorization"
    ''' <summary>
    ''' The trailing space is part of the HTTP Basic scheme: the encoded credentials follow it
    ''' directly in the Authorization header.
    ''' </summary>
    Public Const pre_send_secure_authorization_headers_ctrl As String = "Basic "
    Public Const ctrl__String_empty As String = ""
    Public Const ctrl__String_semi_colon As String = ";"
    Public Const ctrl__grand_credentials_err As String = "The user name or password is missing."
    Public Const ctrl__invaliduser_err As String = "The user name or password is incorrect."
    ''' <summary>
    ''' Const can take ClaimTypes.Name because that member is itself a constant, so this is the
    ''' framework's name-claim URI.
    ''' </summary>
    Public Const Name_ctrl As String = System.Security.Claims.ClaimTypes.Name
    Public Const ctrl__AppValue As String = "urn:oauth:scope"
End Module
