#Region "Custom Namespace declarations"
Namespace Security
#End Region

''' <summary>
''' Per-table permissions. Every flag starts False, and only code in this assembly can set them
''' because the fields are Friend.
''' </summary>
<Serializable()> _
Public Class UserMasterTableSecurity
#Region "Variables"
    ''' <summary>
    ''' The table name has no public property, so only code in this assembly can read it; it stays
    ''' Nothing until that code assigns it, and it is serialized with the flags because the class is
    ''' Serializable.
    ''' </summary>
    Friend _tableName As String
    Friend _canView As Boolean
    Friend _canInsert As Boolean
    Friend _canUpdate As Boolean
    Friend _canDelete As Boolean
    Friend _canPrint As Boolean
#End Region

#Region " Constructor "
    Public Sub New()

    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' Each Can property only returns its Friend field, so outside this assembly the permissions
    ''' are read-only and show whatever the assembly last assigned.
    ''' </summary>
    Public ReadOnly Property CanView() As Boolean
        Get
            Return _canView
        End Get
    End Property

    Public ReadOnly Property CanInsert() As Boolean
        Get
            Return _canInsert
        End Get
    End Property

    Public ReadOnly Property CanUpdate() As Boolean
        Get
            Return _canUpdate
        End Get
    End Property

    Public ReadOnly Property CanDelete() As Boolean
        Get
            Return _canDelete
        End Get
    End Property

    Public ReadOnly Property CanPrint() As Boolean
        Get
            Return _canPrint
        End Get
    End Property
#End Region

End Class
End Namespace
