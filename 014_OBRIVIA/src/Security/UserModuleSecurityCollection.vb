' Keeps UserModuleSecurity entries in a ClassCollection keyed by _moduleName. Each wrapper turns
' any exception from the base collection into False instead of throwing.
Imports OBRIVIA.Utilities.General
#Region "Custom Namespace declarations"
Namespace Security
#End Region

<Serializable()> _
Public Class UserModuleSecurityCollection
    Inherits ClassCollection(Of UserModuleSecurity)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overloads Function Add(ByVal UserModuleSecurity As UserModuleSecurity) As Boolean
        Try
            Me.Add(UserModuleSecurity._moduleName, UserModuleSecurity)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The lookup uses the entry's current _moduleName, so that name must equal the one used when
    ''' the entry was added.
    ''' </summary>
    Public Overloads Function Remove(ByVal UserModuleSecurity As UserModuleSecurity) As Boolean
        Try
            MyBase.Remove(UserModuleSecurity._moduleName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Overloads Function Remove(ByVal ModuleName As String) As Boolean
        Try
            MyBase.Remove(ModuleName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Overloads Function Contains(ByVal ModuleName As String) As Boolean
        Try
            Return Me.Keys.Contains(ModuleName)
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
End Namespace
