Imports OBRIVIA.Utilities.Cryptography

Public Class ObjectToken

    ''' <summary>
    ''' The token is the encrypted text of ObjectType joined to where by Consts.dollar, and
    ''' GetObjectType and GetWhere undo it by decrypting and splitting on that separator. If
    ''' encryption fails, the result is Consts.empty.
    ''' </summary>
    Public Shared Function Generate(ByVal ObjectType As String, ByVal where As String) As String
        Try
            Return (New Encryption).EncryptHTML(ObjectType & Consts.dollar & where)
        Catch ex As Exception
            Return Consts.empty
        End Try
    End Function

    ''' <summary>
    ''' Looks up the configuration entry for the token's decoded type. Any exception, for example
    ''' from a null confToken or a type the configuration lookup rejects, gives False.
    ''' </summary>
    Public Shared Function IsCollection(ByVal ObjectTokenString As String, ByVal confToken As OBRIVIA.Configuration.Tokens.ConfToken) As Boolean
        Try
            Return confToken.ObjectsConfiguration(GetObjectType(ObjectTokenString)).IsCollection
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function Generate(ByVal ObjectType As String) As String
        Try
            Return (New Encryption).EncryptHTML(ObjectType)
        Catch ex As Exception
            Return Consts.empty
        End Try
    End Function

    ''' <summary>
    ''' If decryption throws, the raw string is split instead, so plain text joined by Consts.dollar
    ''' still yields its type. Empty pieces are dropped, so a token that starts with the separator
    ''' returns the piece after it.
    ''' </summary>
    Public Shared Function GetObjectType(ByVal ObjectTokenString As String) As String
        Try
            If ObjectTokenString Is Nothing OrElse ObjectTokenString Is DBNull.Value OrElse ObjectTokenString = Consts.empty Then
                Return Consts.empty
            End If

            Return (New Encryption).DeCryptHTML(ObjectTokenString).Split(New String() {Consts.dollar, Nothing}, StringSplitOptions.RemoveEmptyEntries)(0)
        Catch ex As Exception
            Try
                Return ObjectTokenString.Split(New String() {Consts.dollar, Nothing}, StringSplitOptions.RemoveEmptyEntries)(0)
            Catch
                Return Consts.empty
            End Try
        End Try
    End Function

    Public Shared Function GetWhere(ByVal ObjectTokenString As String) As String
        Try

            If ObjectTokenString Is Nothing Then
                Return Consts.empty
            End If
            ' The where part is the second piece. Because empty pieces are removed, nothing after
            ' the separator leaves an upper bound of 0 and gives Consts.empty. If where itself
            ' contains the separator, only the text up to that separator comes back.
            Dim lArray() As String = (New Encryption).DeCryptHTML(ObjectTokenString).Split(New String() {Consts.dollar, Nothing}, StringSplitOptions.RemoveEmptyEntries)

            If lArray.GetUpperBound(0) > 0 Then
                Return lArray(1)
            Else
                Return Consts.empty
            End If
        Catch ex As Exception
            Return Consts.empty
        End Try
    End Function

End Class
