Namespace My.Resources

    ''' <summary>
    ''' Names that UserProfile uses to load a profile: the connection, the stored procedures
    ''' (database/014_security.sql), their parameters, result tables and columns, and the keys of its
    ''' serialized form.
    ''' </summary>
    Friend Module Cls_Facade
        ' Connection string name (Web.config) of the configuration database.
        Public Const ObriviaInternalConnectionString As String = "ApplicationServices"

        ' Procedures and their parameters.
        Public Const spGetCompleteProfile As String = "Profile_GetComplete"
        Public Const spGetInterfaceJS As String = "Profile_GetInterfaceJS"
        Public Const spGetPlugins As String = "Profile_GetPlugins"
        Public Const ProfileName As String = "ProfileName"
        Public Const eInterface As String = "eInterface"

        ' Result tables of Profile_GetComplete, in the order the procedure returns them.
        Public Const spGetCompleteProfileOutput As String = "Default_StartUp_Page,WebInterface,MobileInterface"
        Public Const Default_StartUp_Page As String = "Default_StartUp_Page"
        Public Const WebInterfaceTable As String = "WebInterface"
        Public Const MobileInterfaceTable As String = "MobileInterface"

        ' Columns of the start page and interface rows.
        Public Const pageName As String = "PageName"
        Public Const InterfaceName As String = "InterfaceName"
        Public Const Logo As String = "Logo"
        Public Const Skin As String = "Skin"
        Public Const Script As String = "Script"
        Public Const Style As String = "Style"
        Public Const MainNavigateId As String = "MainNavigateId"
        Public Const NavigateId As String = "NavigateId"
        Public Const StartUpPage As String = "StartUpPage"
        Public Const DefaultPageSize As String = "DefaultPageSize"
        Public Const DefaultDropDownRows As String = "DefaultDropDownRows"

        ' Column of Profile_GetInterfaceJS.
        Public Const JS As String = "JS"

        ' Columns of Profile_GetPlugins.
        Public Const PlugInId As String = "PlugInId"
        Public Const path As String = "Path"
        Public Const type As String = "Type"
        Public Const bundle As String = "Bundle"

        ' Keys of the serialized profile.
        Public Const WebInterface As String = "WebInterface"
        Public Const MobileInterface As String = "MobileInterface"
        Public Const DefaultStartUpPageName As String = "DefaultStartUpPageName"

        ' Lower-case text looked for in the lower-cased user agent of a mobile browser.
        Public Const Android As String = "android"
    End Module

End Namespace
