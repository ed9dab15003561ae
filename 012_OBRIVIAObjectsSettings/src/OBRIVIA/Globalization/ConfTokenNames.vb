Namespace Global.OBRIVIA.Globalization.Localization

    ''' <summary>
    ''' The connection, cache, serialization and settings names of the configuration token.
    ''' </summary>
    Public Module ConfTokenNames
        ''' <summary>
        ''' This value matches ProcessSettings.ProcessConnStringId and constants.OBRIVIA_OBJECTS, so
        ''' all three name one connection string; GlobalVars.Skins and TestConnections read it
        ''' through this key.
        ''' </summary>
        Public Const ConfConnStringKey As String = "ApplicationServices"
        Public Const MainDataConnStringKey As String = "DataConnectionString"
        ''' <summary>
        ''' This key has the same text as ObjectsConfigurationAttr, though one is a cache key and
        ''' the other an attribute name.
        ''' </summary>
        Public Const ObjectsConfigCacheKey As String = "ObjectsConfiguration"
        ''' <summary>
        ''' {0} is the user name.
        ''' </summary>
        Public Const ConfTokenErrMsg As String = "The configuration of user {0} could not be built."
        Public Const CommonIssueErrMsg As String = "The configuration could not be built."
        Public Const UserSecurityConfAttr As String = "UserSecurity"
        Public Const EnvironmentSettingsAttr As String = "EnvironmentSettings"
        Public Const ObjectsConfigurationAttr As String = "ObjectsConfiguration"
        Public Const MailPathAttr As String = "MailPath"
        Public Const ImagePathAttr As String = "ImagePath"
        Public Const DocumentsPathAttr As String = "DocumentsPath"
    End Module

End Namespace
