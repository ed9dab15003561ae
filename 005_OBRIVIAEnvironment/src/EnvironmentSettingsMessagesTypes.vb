''' <summary>
''' Messages and serialization keys of EnvironmentSettings. The messages go to LocalizedException;
''' the ones with placeholders are String.Format patterns (the exception formats them with the
''' arguments the caller passes). The *Par members are the keys that GetObjectData writes and the
''' deserialization constructor reads back (also the property names of ToJSon).
''' </summary>
Friend NotInheritable Class EnvironmentSettingsMessagesTypes

    Private Sub New()
    End Sub

    ' Messages.
    Public Const EnvironmentSettingsNew As String = "Could not create the environment settings."
    ' {0} module name.
    Public Const EnvironmentSettingsGetModule As String = "Could not get the module {0}."
    ' {0} help id.
    Public Const EnvironmentSettingsGetHelpPage As String = "Could not get the help page {0}."
    ' {0} page name.
    Public Const EnvironmentSettingsGetPageDefinition As String = "Could not get the page {0}."
    ' {0} object name, {1} page type, {2} interface name.
    Public Const EnvironmentSettingsFindPage As String = "Could not find a page for the object {0}, the page type {1} and the interface {2}."

    ' Serialization keys.
    Public Const conf_ConnStringPar As String = "ConfConnString"
    Public Const conf_DBTypePar As String = "ConfDBType"
    Public Const user_SecurityPar As String = "UserSecurity"
    Public Const DefaultTemplatesPar As String = "DefaultTemplates"

End Class
