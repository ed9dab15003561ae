Imports OBRIVIA.Utilities.Cryptography

Public Class EncryptionTests
    Inherits ProgramTest

    <Fact>
    Public Sub EncryptThenDecryptWithTheMachineKeyGivesTheText()
        Dim enc As New Encryption()
        ' No key is passed here. A separate Encryption instance decrypts the text on the next
        ' lines, so the key does not belong to one instance.
        Dim secret As String = enc.Encrypt("Server=127.0.0.1;Database=backend")
        Assert.NotEqual("Server=127.0.0.1;Database=backend", secret)
        Assert.True(enc.IsEncrypted(secret))
        Assert.Equal("Server=127.0.0.1;Database=backend", New Encryption().DeCrypt(secret))
    End Sub

    <Fact>
    Public Sub DecryptTakesBackTheSpaceThatAnUrlMadeOfAPlus()
        Dim enc As New Encryption()
        Dim secret As String = enc.Encrypt("a?b>c", "12345678")
        ' A URL query turns "+" into a space. DeCrypt still recovers the text after the pluses
        ' have been replaced by spaces.
        Assert.Equal("a?b>c", enc.DeCrypt(secret.Replace("+", " "), "12345678"))
    End Sub

    <Fact>
    Public Sub HtmlRoundTripKeepsMarkup()
        Dim enc As New Encryption()
        Dim secret As String = enc.EncryptHTML("<b class=""x"">it's a\b/c % = ` ?</b>")
        ' EncryptHTML's output is HTML-decoded before DeCryptHTML gets it, as happens when it
        ' passes through a page. Quotes, backslashes and symbols all survive the round trip.
        Assert.Equal("<b class=""x"">it's a\b/c % = ` ?</b>", enc.DeCryptHTML(Web.HttpUtility.HtmlDecode(secret)))
    End Sub

    <Fact>
    Public Sub IsEncryptedRefusesPlainText()
        Dim enc As New Encryption()
        Assert.False(enc.IsEncrypted(Nothing))
        Assert.False(enc.IsEncrypted("abc"))
        Assert.False(enc.IsEncrypted("not base64!"))
        ' "abcd" is well-formed Base64, but it still does not count as encrypted text.
        Assert.False(enc.IsEncrypted("abcd"))
    End Sub

    <Fact>
    Public Sub EveryAlgorithmRoundTrips()
        For Each alg As eEncryptAlgorithm In {eEncryptAlgorithm.Rc2, eEncryptAlgorithm.Rijndael, eEncryptAlgorithm.Lin}
            Dim enc As New Encryption(alg)
            ' Rijndael is given a 16-character key, and RC2 and Lin are given 8-character keys.
            Dim key As String = If(alg = eEncryptAlgorithm.Rijndael, "0123456789abcdef", "01234567")
            Assert.Equal("hello world", enc.DeCrypt(enc.Encrypt("hello world", key), key))
        Next
        ' Rijndael also round-trips when no key is given.
        Assert.Equal("hello world", New Encryption(eEncryptAlgorithm.Rijndael).DeCrypt(New Encryption(eEncryptAlgorithm.Rijndael).Encrypt("hello world")))
    End Sub

    <Fact>
    Public Sub WrongKeyDoesNotDecrypt()
        Dim enc As New Encryption()
        Dim secret As String = enc.Encrypt("hello", "12345678")
        ' Decrypting with a different key throws rather than returning wrong text.
        Assert.ThrowsAny(Of Exception)(Function() enc.DeCrypt(secret, "87654321"))
    End Sub

End Class
