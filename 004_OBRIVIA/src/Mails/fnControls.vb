Namespace Mails

    ''' <summary>
    ''' The names the pages that receive an OAuth authorization code (010's MailToken and ContactsToken) read in the
    ''' token endpoint's JSON answer, the setting that gives the application's public address, and the script written
    ''' to the page once the token is stored.
    ''' </summary>
    Public Module fnControls
        Public Const ConstAccessToken As String = "access_token"
        Public Const ConstRefresh_Token As String = "refresh_token"
        Public Const ConstScopes As String = "scope"
        Public Const ConstExpires_In As String = "expires_in"
        Public Const ConstError_Description As String = "error_description"
        ''' <summary>Setting (optional): the application's public address, base of the mail redirect URI.</summary>
        Public Const constMailsGraphApiEndpoint As String = "MailsGraphApiEndpoint"
        ''' <summary>Closes the consent window that the page was opened in, once the token is stored.</summary>
        Public Const MailTokenFiltered As String = "<script type=""text/javascript"">if (window.opener) { window.close(); }</script>"
    End Module

    ''' <summary>The procedures of the mail tokens and the mail accounts' token endpoints (database/010_accounts.sql).</summary>
    Public NotInheritable Class sqlHelper

        Private Sub New()
        End Sub

        ''' <summary>Stores a user's token of one account type (and mail account), keeping the refresh token when none is given.</summary>
        Public Const StUser_Mail_SaveToken As String = "gs_User_Mail_SaveToken"
        ''' <summary>The token endpoint, client and scopes of a mail account, by MailAccountId.</summary>
        Public Const StMailAccount_GetTokenSettings As String = "MailAccounts_GetTokenSettings"
        Public Const fldMailAccountId As String = "MailAccountId"
    End Class

End Namespace
