Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Data
Imports OBRIVIA.Objects.Settings

Namespace Objects

    ''' <summary>What an entity and a collection of a configured object share: what processes receive.</summary>
    Public Interface IEntity
        ''' <summary>
        ''' Appears in the UnauthorizedAccessException message when ProcessManager.run denies a
        ''' process on this entity.
        ''' </summary>
        ReadOnly Property Name As String
        ReadOnly Property ParentName As String
        ReadOnly Property TableName As String
        ReadOnly Property KeyFields As String
        ''' <summary>
        ''' ProcessManager.run passes this, with the process name, to the token's
        ''' UserSecurity.CanRunProcess before it looks up and calls the method.
        ''' </summary>
        ReadOnly Property Configuration As ObjectSettings
        ReadOnly Property ConfToken As ConfToken
        ReadOnly Property DataManager As DataManager
        ReadOnly Property ObjectWhere As String
        ''' <summary>
        ''' This is the only member with a setter, so implementers must keep a writable slot for the
        ''' last failure.
        ''' </summary>
        Property LastException As Exception
        Function GetCrystalReportDocument(reportName As String, cultureUI As String, reportMode As Reporting.eReportModes,
                                          params As List(Of OBRIVIA.Utilities.General.KeyValuePairs)) As Reporting.CrystalReportDocument
        Function NavigationNode(nodeType As OBRIVIA.User.Interface.UserNavigateNodes.eNodeType,
                                defaults As OBRIVIA.Utilities.General.KeyValuePairs()) As OBRIVIA.User.Interface.UserNavigateNodes.NavigationNode
    End Interface

End Namespace
