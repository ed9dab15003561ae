' Keeps UserFilterPropertySecurity entries in a ClassCollection under a composite key of search
' id, object name and property name. The string overloads of Remove and Contains build that key
' themselves, so their joining must stay identical to BuildKey. Every method reports failure as
' False instead of throwing, so callers must check the result.
Imports OBRIVIA.Utilities.General
Imports Resources
#Region "Custom Namespace declarations"
Namespace Security
#End Region

<Serializable()> _
Public Class UserFilterPropertySecurityCollection
    Inherits ClassCollection(Of UserFilterPropertySecurity)
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Any exception raised by the keyed Add is reported as False.
    ''' </summary>
    Public Overloads Function Add(ByVal UserFilterPropertySecurity As UserFilterPropertySecurity) As Boolean
        Try
            Me.Add(UserFilterPropertySecurity.BuildKey, UserFilterPropertySecurity)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Overloads Function Remove(ByVal UserFilterPropertySecurity As UserFilterPropertySecurity) As Boolean
        Try
            MyBase.Remove(UserFilterPropertySecurity.BuildKey)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Overloads Function Remove(ByVal SearchId As String, ByVal ObjectName As String, PropertyName As String) As Boolean
        Try
            MyBase.Remove(SearchId & StringTable.GetString14() & ObjectName & StringTable.GetString14() & PropertyName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Search id S, object O and property P match only an entry added with those same three values,
    ''' because the key is compared whole.
    ''' </summary>
    Public Overloads Function Contains(ByVal SearchId As String, ByVal ObjectName As String, PropertyName As String) As Boolean
        Try
            Return Me.Keys.Contains(SearchId & StringTable.GetString14() & ObjectName & StringTable.GetString14() & PropertyName)
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
End Namespace
