' Keeps UserMasterTableSecurity entries in a ClassCollection keyed by each entry's _tableName. The
' Add, Remove and Contains wrappers turn any exception from the base collection into a False
' result instead of throwing.
Imports OBRIVIA.Utilities.General
#Region "Custom Namespace declarations"
Namespace Security
#End Region

<Serializable()> _
Public Class UserMasterTableSecurityCollection
    Inherits ClassCollection(Of UserMasterTableSecurity)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overloads Function Add(ByVal UserMasterTableSecurity As UserMasterTableSecurity) As Boolean
        Try
            Me.Add(UserMasterTableSecurity._tableName, UserMasterTableSecurity)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes by the entry's current _tableName. The object passed need not be the stored
    ''' instance; it only needs to carry the same table name.
    ''' </summary>
    Public Overloads Function Remove(ByVal UserMasterTableSecurity As UserMasterTableSecurity) As Boolean
        Try
            MyBase.Remove(UserMasterTableSecurity._tableName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Overloads Function Remove(ByVal TableName As String) As Boolean
        Try
            MyBase.Remove(TableName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Overloads Function Contains(ByVal TableName As String) As Boolean
        Try
            Return Me.Keys.Contains(TableName)
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
End Namespace
