''' <summary>The names of the LESS functions that the skins' style sheets call, and the skin used by default.</summary>
Friend NotInheritable Class WEB

    Friend NotInheritable Class [GLOBAL]
        Public Const THEME_COLOR_FUNCTION As String = "theme-color"
        Public Const THEME_SIZE_FUNCTION As String = "theme-size"
        Public Const RESOLVE_URL_FUNCTION As String = "resolve-url"
    End Class

    Friend NotInheritable Class APP
        ''' <summary>The base skin that database/005_environment.sql seeds and 014's Default interface names.</summary>
        Public Const DEFAULT_SKIN As String = "default"
    End Class

End Class

''' <summary>The small texts that the LESS functions build their values with.</summary>
Friend NotInheritable Class OBRIVIA_SHR
    Public Const ELVAVEL_EMPTY As String = ""
    Public Const ELVAVEL_UNDERSCORE_TOKEN As String = "_"
    Public Const CONST_PIXEL As String = "px"
    Public Const CONST_EM As String = "em"
    Public Const CONST_PERCENTAGE As String = "%"
    Public Const CSS_OPEN_URL_FUNCTION As String = "url("
    Public Const CSS_CLOSE_BRACKET As String = ")"
End Class
