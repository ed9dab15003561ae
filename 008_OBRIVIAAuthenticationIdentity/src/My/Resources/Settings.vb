Namespace My.Resources

    ''' <summary>
    ''' Settings keys and header names of the access-token provider.
    ''' </summary>
    Friend NotInheritable Class Settings
        Public Const RETURN_LATEST_TOKEN_IF_IN_TABLE As String = "ReturnLatestTokenIfInTable"
        Public Const OAUTH_TOKEN_EXPIRATION As String = "OAuthTokenExpiration"
        Public Const ACCESS_TOKEN_NAME As String = "access_token"
        Public Const TOKEN_ISSUED_BY As String = "TokenIssuedBy"
        Public Const CONTAINING_ASSEMBLY As String = "OBRIVIA.Authentication.Identity"
    End Class

End Namespace
