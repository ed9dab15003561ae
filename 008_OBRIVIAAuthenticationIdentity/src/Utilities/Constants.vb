Namespace Global.OBRIVIA.Utilities

    ''' <summary>
    ''' Connection, settings and cache names that the identity code reads.
    ''' </summary>
    Friend Class Constants
        Public Const ApplicationServices As String = "ApplicationServices"
        Public Const PasswordValidator As String = "PasswordValidator"
        Public Const PasswordValidator_WebApiSelect As String = "SELECT RuleName, RuleValue FROM PasswordValidator_WebApi"
        Public Const AddinServerSite As String = "AddinServerSite"
        Public Const DefaultCulture As String = "en-US"
        Public Const Application_MultiTenant As String = "Application_MultiTenant"
        Public Const [false] As String = "false"
        Public Const Administrator_Username As String = "admin"
    End Class

End Namespace

Namespace Global.OBRIVIA.Authentication.Identity

    ''' <summary>
    ''' The same names where this part writes Constants unqualified, beside Microsoft.AspNet.Identity.Constants.
    ''' </summary>
    Friend Class Constants
        Inherits Global.OBRIVIA.Utilities.Constants
    End Class

End Namespace
