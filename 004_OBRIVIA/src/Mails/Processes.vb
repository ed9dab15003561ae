Imports OBRIVIA.Data
Imports OBRIVIA.Utilities.General

Namespace Mails

    ''' <summary>The OAuth settings of the mail accounts, for the pages that turn an authorization code into a token.</summary>
    Public NotInheritable Class Processes

        Private Sub New()
        End Sub

        ''' <summary>
        ''' How a mail account gets its token: AccountTypeId (M: Microsoft identity platform, whose TokenEndpoint holds
        ''' {tenant} for TenantId and takes the Scopes; G: Google), the client, and TokenType, the account type the token
        ''' is stored under.
        ''' </summary>
        Public Class MailHelper
            Public Property AccountTypeId As String
            Public Property TokenEndpoint As String
            Public Property TenantId As String
            Public Property ClientId As String
            Public Property ClientSecret As String
            Public Property Scopes As String
            Public Property TokenType As String
        End Class

        ''' <summary>The token settings of the mail account MailAccountId (its MailAccountEndpoints row); throws when there are none.</summary>
        Public Shared Function getMailUserInfo(MailAccountId As String) As MailHelper
            Dim dm As New DataManager(Strings.dBJalsaliaAdmin, False, Nothing)
            Try
                Dim params As New BaseCollection
                params.Add(sqlHelper.fldMailAccountId, MailAccountId)
                Dim dt As New DataTable
                If Not dm.ExecuteStoredResult(sqlHelper.StMailAccount_GetTokenSettings, params, dt) Then Throw dm.LastException
                If dt.Rows.Count = 0 Then
                    Throw New ArgumentException("The mail account " & MailAccountId & " has no token endpoint", NameOf(MailAccountId))
                End If
                Dim r As DataRow = dt.Rows(0)
                Return New MailHelper With {
                    .AccountTypeId = r("AccountTypeId").ToString(),
                    .TokenEndpoint = r("TokenEndpoint").ToString(),
                    .TenantId = r("TenantId").ToString(),
                    .ClientId = r("ClientId").ToString(),
                    .ClientSecret = r("ClientSecret").ToString(),
                    .Scopes = r("Scopes").ToString(),
                    .TokenType = r("TokenType").ToString()}
            Finally
                dm.Close()
            End Try
        End Function

    End Class

End Namespace
