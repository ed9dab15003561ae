' Declares the Win32 calls for logging on a Windows account, duplicating its token, reverting
' impersonation and closing handles. Each returns a nonzero value on success, which callers test.
' The private constructor prevents instances.
Imports OBRIVIA
Namespace Global.Host

    Friend NotInheritable Class NativeMethods

        ''' <summary>
        ''' Ansi marshals the strings as single-byte text to match the A entry point; phToken
        ''' receives the logon token, which the caller must close.
        ''' </summary>
        Public Declare Ansi Function LogonUserA Lib "advapi32.dll" (ByVal lpszUsername As String, ByVal lpszDomain As String, ByVal lpszPassword As String, ByVal dwLogonType As Integer, ByVal dwLogonProvider As Integer, ByRef phToken As IntPtr) As Integer

        Public Declare Auto Function DuplicateToken Lib "advapi32.dll" (ByVal ExistingTokenHandle As IntPtr, ByVal SECURITY_IMPERSONATION_LEVEL As Integer, ByRef DuplicateTokenHandle As IntPtr) As Integer

        Public Declare Auto Function RevertToSelf Lib "advapi32.dll" () As Long

        Public Declare Auto Function CloseHandle Lib "kernel32.dll" (ByVal handle As IntPtr) As Long

        Private Sub New()
        End Sub

    End Class

End Namespace
