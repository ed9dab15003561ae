Imports dotless.Core.Parser.Functions
Imports dotless.Core.Parser.Infrastructure.Nodes
Imports dotless.Core.Parser.Tree
Imports dotless.Core.Plugins
Imports OBRIVIA.Object.Web.Processor


<System.ComponentModel.DisplayName("LessPluginsCollection")>
Public Class LessPluginsCollection
    Implements IFunctionPlugin
    Implements System.Web.SessionState.IReadOnlySessionState

    ''' <summary>
    ''' The keys are the function names called from the .less files, and each maps to the type
    ''' dotless runs for that call.
    ''' </summary>
    Public Function GetFunctions() As System.Collections.Generic.Dictionary(Of String, System.Type) Implements dotless.Core.Plugins.IFunctionPlugin.GetFunctions

        '-- The skin is selected via User.Profile.ActiveInterface.Skin parameter
        '-- Values for color and size of the selected variable are then returned
        '-- Variable selection will factor in the current Mode choice
        '-- TL;DR this functions implement a dynamic theme resource approach to select a skin (_skin-name_) and the variable color/size
        '-- the next function performs the same action, for size
        '-- The last function is to address an issue with css in a dotnet hosted framework in a virtual directory. This updates the url in the background-url css property
        Return New System.Collections.Generic.Dictionary(Of String, System.Type)() From {
        {WEB.GLOBAL.THEME_COLOR_FUNCTION, GetType(dbColorFunction)} _
        , {WEB.GLOBAL.THEME_SIZE_FUNCTION, GetType(dbSizeFunction)} _
        , {WEB.GLOBAL.RESOLVE_URL_FUNCTION, GetType(ResolveUrl)}
        }

    End Function

End Class

Public Class dbColorFunction : Inherits [Function] : Implements System.Web.SessionState.IReadOnlySessionState

    Protected Overrides Function Evaluate(ByVal env As dotless.Core.Parser.Infrastructure.Env) As dotless.Core.Parser.Infrastructure.Nodes.Node

        Dim retNode As Node

        '-- Load the default skin settings
        Dim skinName As String = WEB.APP.DEFAULT_SKIN
        ' An empty Mode skips the Mode-suffixed lookup below.
        Dim skinMode As String = String.Empty

        '-- Override by the current user skin and mode settings (if avalable)
        If Not (OBRIVIA.Web.GlobalVars.ConfToken Is Nothing) AndAlso Not OBRIVIA.Utilities.General.Util.IsBlank(OBRIVIA.Web.GlobalVars.ConfToken.UserSecurity.Profile.ActiveInterface.Skin) Then

            ' Skin and Mode are taken together only when the skin is not blank, so a Mode
            ' without a skin is ignored.
            skinName = OBRIVIA.Web.GlobalVars.ConfToken.UserSecurity.Profile.ActiveInterface.Skin
            skinMode = OBRIVIA.Web.GlobalVars.ConfToken.UserSecurity.Mode

        End If

        '-- Select the skin source
        Dim skinSource As OBRIVIA.Environment.Skin = OBRIVIA.Web.GlobalVars.Skins.Item(skinName)

        '-- Locate the variable name (coming directly from less.css file)
        '-- All lookup variables MUST come from less.css file!
        Dim varName As String = TryCast(Me.Arguments(0), Keyword).Value.ToString

        ' The base variable must exist even when a Mode-specific entry exists. A variable
        ' defined only with a Mode suffix falls through to colour 0.
        If skinSource.Variables.Keys.Contains(varName) Then

            '-- Looks for the entry for the current mode
            '-- if no variable is found for the current mode, then seach in the default variable list
            If skinMode <> String.Empty AndAlso skinSource.Variables.Keys.Contains(varName & OBRIVIA_SHR.ELVAVEL_UNDERSCORE_TOKEN & skinMode) Then

                '-- looking for value in current Mode element
                retNode = New dotless.Core.Parser.Tree.Color(skinSource.Variables(varName & OBRIVIA_SHR.ELVAVEL_UNDERSCORE_TOKEN & skinMode).VarValue)

            Else

                retNode = New dotless.Core.Parser.Tree.Color(skinSource.Variables(varName).VarValue)

            End If

        Else

            '-- no value available in Preferences
            retNode = New dotless.Core.Parser.Tree.Color(0)

        End If

        Return retNode

    End Function

End Class

Public Class dbSizeFunction : Inherits [Function] : Implements System.Web.SessionState.IReadOnlySessionState

    Protected Overrides Function Evaluate(ByVal env As dotless.Core.Parser.Infrastructure.Env) As dotless.Core.Parser.Infrastructure.Nodes.Node

        Dim retNode As Node

        '-- Load the default skin settings
        Dim skinName As String = WEB.APP.DEFAULT_SKIN
        ' Size always comes from the default skin; the user's skin and Mode are never
        ' consulted, unlike the colour function.
        Dim skinSource As OBRIVIA.Environment.Skin = OBRIVIA.Web.GlobalVars.Skins.Item(skinName)

        '-- Locate the variable name (coming directly from less.css file)
        '-- All lookup variables MUST come from less.css file!
        Dim varName As String = TryCast(Me.Arguments(0), Keyword).Value.ToString

        If skinSource.Variables.Keys.Contains(varName) Then

            '-- no avail mode here. default system only
            Dim aNum As String = skinSource.Variables(varName).VarValue
            Dim uom As String = OBRIVIA_SHR.CONST_PIXEL

            ' Units are tested in the order pixel, em, percentage, and only the first match is
            ' stripped. A value with none of them keeps the pixel unit set above, so "12"
            ' becomes 12 in pixels.
            If aNum.Contains(OBRIVIA_SHR.CONST_PIXEL) Then
                aNum = aNum.Replace(OBRIVIA_SHR.CONST_PIXEL, OBRIVIA_SHR.ELVAVEL_EMPTY)
                uom = OBRIVIA_SHR.CONST_PIXEL
            ElseIf aNum.Contains(OBRIVIA_SHR.CONST_EM) Then
                aNum = aNum.Replace(OBRIVIA_SHR.CONST_EM, OBRIVIA_SHR.ELVAVEL_EMPTY)
                uom = OBRIVIA_SHR.CONST_EM
            ElseIf aNum.Contains(OBRIVIA_SHR.CONST_PERCENTAGE) Then
                aNum = aNum.Replace(OBRIVIA_SHR.CONST_PERCENTAGE, OBRIVIA_SHR.ELVAVEL_EMPTY)
                uom = OBRIVIA_SHR.CONST_PERCENTAGE
            End If

            ' Whatever text is left after stripping the unit is what the number node is built
            ' from.
            retNode = New dotless.Core.Parser.Tree.Number(aNum, uom)

        Else

            '-- no value available in Preferences
            retNode = New dotless.Core.Parser.Tree.Number(0)

        End If

        Return retNode

    End Function

End Class

Public Class ResolveUrl : Inherits [Function] : Implements System.Web.SessionState.IReadOnlySessionState

    Protected Overrides Function Evaluate(ByVal env As dotless.Core.Parser.Infrastructure.Env) As dotless.Core.Parser.Infrastructure.Nodes.Node

        ' The argument must be a text node, not a keyword as in the skin functions.
        Dim retText As String = TryCast(Me.Arguments(0), TextNode).Value.ToString

        ' VirtualPathUtility.ToAbsolute expects an app-relative ("~/img/a.png") or rooted
        ' path. Under virtual directory "/app" that example becomes "/app/img/a.png".
        retText = OBRIVIA_SHR.CSS_OPEN_URL_FUNCTION & System.Web.VirtualPathUtility.ToAbsolute(retText) & OBRIVIA_SHR.CSS_CLOSE_BRACKET

        Return New TextNode(retText)

    End Function

End Class
