' Exposes read-only settings that tie a named object to its database table, schema, connection
' identifier, row filter and viewing permission.
Namespace Objects.Settings
    Public Interface IObjectSettings
        ReadOnly Property ObjectName As String

        ReadOnly Property IsCollection As Boolean

        ReadOnly Property Where() As String

        ReadOnly Property TableName() As String
        ReadOnly Property Schema() As String
        ReadOnly Property ConnStringId() As String
        ReadOnly Property CanView() As Boolean
    End Interface
End Namespace
