' Keeps UserPageSecurity entries in a ClassCollection keyed by _pageName. Every wrapper turns any
' base-collection exception into a False result.
Imports OBRIVIA.Utilities.General
#Region "Custom Namespace declarations"
Namespace Security
#End Region

<Serializable()> _
Public Class UserPageSecurityCollection
    Inherits ClassCollection(Of UserPageSecurity)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overloads Function Add(ByVal UserPageSecurity As UserPageSecurity) As Boolean
        Try
            Me.Add(UserPageSecurity._pageName, UserPageSecurity)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Overloads Function Remove(ByVal UserPageSecurity As UserPageSecurity) As Boolean
        Try
            MyBase.Remove(UserPageSecurity._pageName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Removes by page name alone, so callers without the entry object can still drop it; failure
    ''' returns False.
    ''' </summary>
    Public Overloads Function Remove(ByVal PageName As String) As Boolean
        Try
            MyBase.Remove(PageName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Overloads Function Contains(ByVal PageName As String) As Boolean
        Try
            Return Me.Keys.Contains(PageName)
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
End Namespace
