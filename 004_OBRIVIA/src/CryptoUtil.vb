Imports System.Security.Cryptography
Imports System.Text

Friend Class CryptoUtil

    ''' <summary>
    ''' Hashes the UTF-8 bytes of Value with HMAC-SHA256 under Key and returns the 32-byte digest;
    ''' any key length is accepted.
    ''' </summary>
    Public Function ComputeHmacSha256(Value As String, Key As Byte()) As Byte()
        Try
            Dim aBytes As Byte() = Encoding.UTF8.GetBytes(Value)
            Using aHmac As New HMACSHA256(Key)
                Return aHmac.ComputeHash(aBytes, 0, aBytes.Length)
            End Using
        Catch ex As CryptographicException
            ' Rethrows as a new CryptographicException that carries only the original message.
            Throw New CryptographicException(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Encrypts the UTF-8 bytes of Value with Triple DES in CBC mode and returns the raw
    ''' ciphertext.
    ''' </summary>
    Public Function EncryptTripleDes(Value As String, Key As Byte()) As Byte()
        ' Null or empty input is rejected before any key or provider work happens.
        If String.IsNullOrEmpty(Value) Then
            Throw New FormatException()
        End If

        Dim aBytes As Byte() = Encoding.UTF8.GetBytes(Value)
        Dim aProvider As New TripleDESCryptoServiceProvider()
        Try
            ' The IV is eight zero bytes, so the same Value and Key always give the same
            ' ciphertext.
            Dim aIV As Byte() = New Byte(7) {}
            aProvider.BlockSize = 64
            aProvider.KeySize = 192
            aProvider.Mode = CipherMode.CBC
            ' Zero padding fills the last block with zero bytes. For example, a 10-byte input
            ' becomes 16 bytes of ciphertext.
            aProvider.Padding = PaddingMode.Zeros
            aProvider.IV = aIV
            ' The key must be a length Triple DES accepts; otherwise the CryptographicException
            ' raised here is rethrown below.
            aProvider.Key = Key
            Dim aEncrypted As Byte()
            Using aEncryptor As ICryptoTransform = aProvider.CreateEncryptor()
                aEncrypted = aEncryptor.TransformFinalBlock(aBytes, 0, aBytes.Length)
            End Using
            aProvider.Clear()
            Return aEncrypted
        Catch ex As CryptographicException
            Throw New CryptographicException(ex.Message)
        Finally
            ' Dispose in Finally also runs when encryption throws.
            aProvider.Dispose()
        End Try
    End Function

End Class
