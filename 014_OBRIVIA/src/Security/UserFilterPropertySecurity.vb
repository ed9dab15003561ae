' Holds whether one property of one object may be viewed under one search id.
Imports Resources
#Region "Custom Namespace declarations"
Namespace Security
#End Region

<Serializable()> _
Public Class UserFilterPropertySecurity
#Region "Variables"
    Friend _searchId As String
    Friend _objectName As String
    Friend _propertyName As String
    Friend _canView As Boolean
#End Region

#Region " Constructor "
    Public Sub New()
    End Sub
#End Region

#Region " Properties "
    Public ReadOnly Property CanView() As Boolean
        Get
            Return _canView
        End Get
    End Property

#End Region

#Region " Methods "
    ''' <summary>
    ''' Joins search id, object name and property name with the same separator string. For example,
    ''' S, O and P give S, separator, O, separator, P. The result is this entry's collection key.
    ''' </summary>
    Friend Function BuildKey() As String
        Return _searchId & StringTable.GetString14() & _objectName & StringTable.GetString14() & _propertyName
    End Function
#End Region

End Class
End Namespace
