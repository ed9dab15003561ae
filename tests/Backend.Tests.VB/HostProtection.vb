Imports System.Security.Cryptography
Imports Microsoft.Owin.Security.DataProtection

''' <summary>
''' The data protection that the host hands the OWIN application (under ASP.NET, the machine key; Mono has no
''' DPAPI): AES under a key of the test run, with the purposes mixed into the key.
''' </summary>
Friend Class HostProtection
    Implements IDataProtectionProvider, IDataProtector

    Private Shared ReadOnly RunKey() As Byte = Guid.NewGuid().ToByteArray().Concat(Guid.NewGuid().ToByteArray()).ToArray()
    Private ReadOnly _purposes() As String

    Public Sub New(ParamArray purposes() As String)
        _purposes = purposes
    End Sub

    Public Function Create(ParamArray purposes() As String) As IDataProtector Implements IDataProtectionProvider.Create
        Return New HostProtection(_purposes.Concat(purposes).ToArray())
    End Function

    Private Function Cipher() As Aes
        Dim aes As Aes = Aes.Create()
        Using hmac As New HMACSHA256(RunKey)
            aes.Key = hmac.ComputeHash(System.Text.Encoding.UTF8.GetBytes(String.Join("|", _purposes)))
        End Using
        aes.IV = New Byte(15) {}
        Return aes
    End Function

    Public Function Protect(userData() As Byte) As Byte() Implements IDataProtector.Protect
        Using aes As Aes = Cipher(), enc As ICryptoTransform = aes.CreateEncryptor()
            Return enc.TransformFinalBlock(userData, 0, userData.Length)
        End Using
    End Function

    Public Function Unprotect(protectedData() As Byte) As Byte() Implements IDataProtector.Unprotect
        Using aes As Aes = Cipher(), dec As ICryptoTransform = aes.CreateDecryptor()
            Return dec.TransformFinalBlock(protectedData, 0, protectedData.Length)
        End Using
    End Function

End Class
