' Keeps UserNodeSecurity entries in a ClassCollection keyed by _nodeId. Add, both Remove overloads
' and Contains return False on any exception rather than propagating it.
Imports OBRIVIA.Utilities.General
#Region "Custom Namespace declarations"
Namespace Security
#End Region

<Serializable()> _
Public Class UserNodeSecurityCollection
    Inherits ClassCollection(Of UserNodeSecurity)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overloads Function Add(ByVal UserNodeSecurity As UserNodeSecurity) As Boolean
        Try
            Me.Add(UserNodeSecurity._nodeId, UserNodeSecurity)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Overloads Function Remove(ByVal UserNodeSecurity As UserNodeSecurity) As Boolean
        Try
            MyBase.Remove(UserNodeSecurity._nodeId)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Overloads Function Remove(ByVal NodeId As String) As Boolean
        Try
            MyBase.Remove(NodeId)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' The id must match the stored key exactly. An exception while reading Keys gives False.
    ''' </summary>
    Public Overloads Function Contains(ByVal NodeId As String) As Boolean
        Try
            Return Me.Keys.Contains(NodeId)
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
End Namespace
