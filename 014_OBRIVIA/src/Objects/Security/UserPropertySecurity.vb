' Holds per-user view and update rights for single object properties. The collection keys each
' entry by object name and property name joined with the string-table separator. Every collection
' method wraps the base call and reports any exception as False, or as Nothing for lookups.
Option Explicit On

Imports OBRIVIA.Utilities.General
Imports Resources


Namespace Objects.Security

#Region "User Object Property: UserObjectPropertySecurity"
<Serializable> Public Class UserObjectPropertySecurity
    Friend _objectName As String
    Friend _propertyName As String
    ''' <summary>
    ''' Both rights start True, so an entry restricts only the flags that are cleared.
    ''' </summary>
    Friend _canUpdate As Boolean = True
    Friend _canView As Boolean = True
    ''' <summary>
    ''' Remove, Contains and GetProperty rebuild this key from the two names, so the format has to
    ''' stay the same in all four places.
    ''' </summary>
    Friend Function GetPropertyKey() As String
        Return _objectName + StringTable.GetString14() + _propertyName
    End Function


End Class

<Serializable> Public Class UserObjectPropertySecurityCollection
    Inherits ClassCollection(Of UserObjectPropertySecurity)
    Public Function Add(ByVal UserObjectPropertySecurity As UserObjectPropertySecurity) As Boolean
        Try
            MyBase.Add(UserObjectPropertySecurity.GetPropertyKey, UserObjectPropertySecurity)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function Remove(ByVal UserObjectPropertySecurity As UserObjectPropertySecurity) As Boolean
        Try
            MyBase.Remove(UserObjectPropertySecurity.GetPropertyKey)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function Remove(ObjectName As String, PropertyName As String) As Boolean
        Try
            MyBase.Remove(ObjectName + StringTable.GetString14() + PropertyName)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function Contains(ObjectName As String, PropertyName As String) As Boolean
        Try
            Return Me.Keys.Contains(ObjectName + StringTable.GetString14() + PropertyName)
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Nothing means the key is absent or the lookup threw.
    ''' </summary>
    Public Function GetProperty(ObjectName As String, PropertyName As String) As UserObjectPropertySecurity
        Try
            Return Me(ObjectName + StringTable.GetString14() + PropertyName)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
#End Region


End Namespace
