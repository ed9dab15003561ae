Imports OBRIVIA
Imports System.Collections.Generic
Imports System.Security.Cryptography
Imports System.Text

Namespace Global.AppAccessors
''' <summary>
''' Recovers text from a signed, dot-separated Base64 token and builds a different RSA-wrapped
''' Base64 blob from plain text. Unprotect splits the token with SplitParts, checks the RSA/SHA-1
''' signature of the first part against the second, then treats the first part as UTF-8 Base64 and
''' hands it to DecryptPayload. DecryptPayload derives a Rijndael key from a fixed 16-byte table
''' plus the embedded salt. Protect instead wraps a fresh symmetric key with the RSA key and stores
''' key, IV and ciphertext back to back with no separator or signature.
''' </summary>
Module StringProtector

    Const SizeLimit As Integer = 15
    Const KeySize As Integer = 256
    Const IterationCount As Integer = 1000
    ''' <summary>
    ''' Separates the Base64 parts of a token; SplitParts splits on it.
    ''' </summary>
    Const PartSeparator As Char = "."c

    ''' <summary>
    ''' Only parts 0 and 1 are used, so a token with three or more parts passes if those two verify.
    ''' </summary>
    Public Function Unprotect(g As String) As String
        Dim parts As Byte()() = SplitParts(g).ToArray()
        If parts.Length < 2 Then
            Throw New ArgumentException(Resources.StringTable.CachedString773())
        End If
        Dim j1 As Byte() = parts(0)
        Dim j2 As Byte() = parts(1)
        Using rsaKey = RSA.Create()
            rsaKey.FromXmlString(Resources.StringTable.CachedString774())
            Using rsaCryptoServiceProvider = New RSACryptoServiceProvider()
                Using sha1CryptoServiceProvider = New SHA1CryptoServiceProvider()
                    ' Only the public parameters are imported, so checking the signature never
                    ' needs the private key.
                    rsaCryptoServiceProvider.ImportParameters(rsaKey.ExportParameters(False))

                    If Not rsaCryptoServiceProvider.VerifyData(j1, sha1CryptoServiceProvider, j2) Then
                        Throw New ArgumentException(Resources.StringTable.CachedString775())
                    End If

                End Using

            End Using

            Try
                ' The signed bytes are UTF-8 text that is itself Base64 for DecryptPayload.
                Dim k As String = Encoding.UTF8.GetString(j1)
                Return DecryptPayload(k)
            Catch ex2 As DecoderFallbackException
                Throw New ArgumentException(Resources.StringTable.CachedString776(), CType(ex2, Exception))
            End Try

        End Using

    End Function

    Private Function ComputeKeyByte(g As Byte, h As Byte) As Byte
        ' The arithmetic is done as Integer; for inputs 0 to 3 the result stays between 20 and 80,
        ' so CByte never overflows.
        Return CByte(32 + g * 16 - h * 4)
    End Function

    Private Function DecryptPayload(g As String) As String
        Dim array As Byte() = New Byte(15) {}

        ' Index num*4+num2 visits 0 to 15 exactly once, filling the whole table.
        For num As Byte = 0 To 3
            For num2 As Byte = 0 To 3
                array(num * 4 + num2) = ComputeKeyByte(num, num2)
            Next
        Next

        ' Layout is salt, then IV, then ciphertext; for a 100-byte decode, salt is bytes 0-31, IV
        ' 32-63 and ciphertext the last 36.
        Dim array2 As Byte() = Convert.FromBase64String(g)
        Dim rgbSalt As Byte() = array2.Take(32).ToArray()
        Dim rgbIV As Byte() = array2.Skip(32).Take(32).ToArray()
        Dim cipherText As Byte() = array2.Skip(64).Take(array2.Length - 64).ToArray()

        ' PBKDF2 with 1000 iterations turns the table and salt into a 32-byte key.
        Using rfc2898DeriveBytes As New Rfc2898DeriveBytes(array, rgbSalt, 1000)
            Dim rgbKey As Byte() = rfc2898DeriveBytes.GetBytes(32)

            Using rijndaelManaged As New RijndaelManaged()
                ' A 256-bit block needs the 32-byte IV read above.
                rijndaelManaged.BlockSize = 256
                rijndaelManaged.Mode = CipherMode.CBC
                rijndaelManaged.Padding = PaddingMode.PKCS7
                Using cryptoTransform As ICryptoTransform = rijndaelManaged.CreateDecryptor(rgbKey, rgbIV)
                    Using memoryStream As New IO.MemoryStream(cipherText)
                        Using cryptoStream As New CryptoStream(CType(memoryStream, IO.Stream), cryptoTransform, CryptoStreamMode.Read)
                            Dim array3 As Byte() = New Byte(cipherText.Length - 1) {}
                            Dim count As Integer = cryptoStream.Read(array3, 0, array3.Length)
                            memoryStream.Close()
                            cryptoStream.Close()
                            ' count, not the buffer length, bounds the text, because removing
                            ' padding leaves fewer bytes than the ciphertext.
                            Return Encoding.UTF8.GetString(array3, 0, count)
                        End Using
                    End Using
                End Using
            End Using
        End Using
    End Function


    Private Function GenerateRandomBytes() As Byte()
        Dim array As Byte() = New Byte(31) {}
        Using rNGCryptoServiceProvider As New RNGCryptoServiceProvider()
            rNGCryptoServiceProvider.GetBytes(array)
        End Using

        Return array
    End Function

    ''' <summary>
    ''' Returns Base64 of the RSA-encrypted key, the IV and the ciphertext, in that order.
    ''' </summary>
    Public Function Protect(g As String) As String
        Using rsaKey = RSA.Create()
            rsaKey.FromXmlString(Resources.StringTable.CachedString774())
            Using sym = SymmetricAlgorithm.Create()

                Using encryptor As ICryptoTransform = sym.CreateEncryptor()

                    Dim encryptedData As Byte()

                    Dim otroarray As Byte() = Encoding.UTF8.GetBytes(g)
                    encryptedData = encryptor.TransformFinalBlock(otroarray, 0, otroarray.Length)
                    Dim keyFormatter = New RSAPKCS1KeyExchangeFormatter(rsaKey)
                    Dim encryptedSymmetricKey As Byte() = keyFormatter.CreateKeyExchange(sym.Key)
                    ' Sized to hold the three pieces exactly; the BlockCopy offsets below are
                    ' running sums of their lengths.
                    Dim arrayx As Byte() = New Byte(encryptedSymmetricKey.Length + sym.IV.Length + encryptedData.Length - 1) {}

                    Buffer.BlockCopy(encryptedSymmetricKey, 0, arrayx, 0, encryptedSymmetricKey.Length)
                    Buffer.BlockCopy(sym.IV, 0, arrayx, encryptedSymmetricKey.Length, sym.IV.Length)
                    Buffer.BlockCopy(encryptedData, 0, arrayx, encryptedSymmetricKey.Length + sym.IV.Length, encryptedData.Length)

                    Return Convert.ToBase64String(arrayx)
                End Using
            End Using
        End Using
    End Function

    Private Function SplitParts(g As String) As IEnumerable(Of Byte())
        Try

            ' ToArray forces every part to decode here, so a bad part's FormatException is caught
            ' and rethrown as ArgumentException.
            Return (From v In g.Split(PartSeparator) Select Convert.FromBase64String(v)).ToArray()
        Catch ex2 As FormatException
            Throw New ArgumentException(Resources.StringTable.CachedString777(), CType(ex2, Exception))
        End Try

    End Function

End Module

End Namespace
