' Impersonates a Windows account on the current thread and later reverts it. The parameterless
' startImpersonation checks a configuration switch, then reads and decrypts the account settings
' and passes them to the overload. The overload logs the account on and keeps the impersonation
' context and identity in fields. undoImpersonation uses those fields, so it must follow a
' successful start on the same instance.
Imports System.Configuration
Imports OBRIVIA.Utilities
Imports OBRIVIA.Utilities.General
Imports Host
Imports Resources
#Region "Custom Namespace declarations"
Namespace Security
#End Region

Public Class Impersonate
    ''' <summary>
    ''' These two values are passed to LogonUserA as the logon type and the logon provider.
    ''' </summary>
    Dim LOGON32_LOGON_INTERACTIVE As Integer = 2                                'Do not change this value.
    Dim LOGON32_PROVIDER_DEFAULT As Integer = 0                                 'Do not change this value.
    Dim impersonationHandle As System.Security.Principal.WindowsImpersonationContext 'This object holds the impersonation context after the windows user is impersonated
    Dim impersonatedId As System.Security.Principal.WindowsIdentity

#Region "Public Methods"

    ''' <summary>
    ''' Returns True without impersonating when the switch does not match. Otherwise it returns the
    ''' overload's result. Username and password must not be blank, while the domain may be blank.
    ''' </summary>
    Public Function startImpersonation() As Boolean
        Dim results As Boolean
        'First verify that this server requires impersonation
        If Config.AppSettings(StringTable.GetString7()).Value.ToLower = StringTable.GetString8() Then


            Dim userName As String = Config.AppSettings(StringTable.GetString9()).Value
            Dim domain As String = Config.AppSettings(StringTable.GetString10()).Value
            Dim password As String = Config.AppSettings(StringTable.GetString11()).Value
            Dim oEncrypt As New Cryptography.Encryption

            If Util.IsBlank(userName) Then Throw New ArgumentException(StringTable.GetString12())
            If Util.IsBlank(password) Then Throw New ArgumentException(StringTable.GetString13())

            'Decrypt the configuration file values
            If oEncrypt.IsEncrypted(userName) Then userName = oEncrypt.DeCrypt(userName)
            ' A value is decrypted only when IsEncrypted reports it as encrypted, so plain and
            ' encrypted settings can be mixed.
            If oEncrypt.IsEncrypted(domain) Then domain = oEncrypt.DeCrypt(domain)
            If oEncrypt.IsEncrypted(password) Then password = oEncrypt.DeCrypt(password)

            results = startImpersonation(userName, domain, password)
        Else
            results = True
        End If
        Return results
    End Function

    ''' <summary>
    ''' AndAlso stops at the first call that returns zero. A failed revert skips the logon, and a
    ''' failed logon skips duplication; results stays False in those cases. The duplicated token is
    ''' what gets impersonated.
    ''' </summary>
    Public Function startImpersonation(userName As String, domain As String, password As String) As Boolean
        Dim results As Boolean

        Dim newId As System.Security.Principal.WindowsIdentity
        Dim tokenHandle As IntPtr = IntPtr.Zero
        Dim dupeTokenHandle As IntPtr = IntPtr.Zero
        results = False

        'Revert to the process identity, log on the given windows user and impersonate a duplicate of its token.
        If NativeMethods.RevertToSelf() <> 0 AndAlso NativeMethods.LogonUserA(userName, domain, password, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, tokenHandle) <> 0 AndAlso NativeMethods.DuplicateToken(tokenHandle, 2, dupeTokenHandle) <> 0 Then
            newId = New System.Security.Principal.WindowsIdentity(dupeTokenHandle)
            impersonationHandle = newId.Impersonate()
            impersonatedId = newId
            If impersonationHandle IsNot Nothing Then results = True
        End If

        ' Both token handles are closed whenever they were set, on success and failure alike, so
        ' this method leaves neither open.
        If Not dupeTokenHandle.Equals(IntPtr.Zero) Then NativeMethods.CloseHandle(dupeTokenHandle)
        If Not tokenHandle.Equals(IntPtr.Zero) Then NativeMethods.CloseHandle(tokenHandle)

        'Return results.
        Return results
    End Function

    ''' <summary>
    ''' Reverts the stored context and disposes the stored identity. Any exception is swallowed, so
    ''' this call never throws.
    ''' </summary>
    Public Sub undoImpersonation()
        Try
            If impersonationHandle IsNot Nothing Then
                impersonationHandle.Undo()
            End If
            If impersonatedId IsNot Nothing Then impersonatedId.Dispose()
        Catch
        End Try
    End Sub

#End Region

End Class
End Namespace
