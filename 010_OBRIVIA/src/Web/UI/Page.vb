Imports OBRIVIA.Authentication.Identity
Imports OBRIVIA.Utilities.General
Imports System.Drawing
Imports System.Security.Claims
Imports System.Web
Imports System.Web.Optimization

Namespace Web.UI
''' <summary>
''' This is the main page use for all pages that correspont to the interface and you definition.
''' Also is the main page that load the skings and main configuration of the enterprise
''' </summary>
Public Class Page
    Inherits System.Web.UI.Page

#Region " Variables declarations"

    ''' <summary>
    ''' Json string builder to add plugins
    ''' </summary>
    ''' <remarks></remarks>
    Dim jsStringBuilder As New System.Text.StringBuilder

    ''' <summary>
    ''' Css string builder to add plugins
    ''' </summary>
    ''' <remarks></remarks>
    Dim cssStringBuilder As New System.Text.StringBuilder

    ''' <summary>
    ''' Current skin to read the css and js
    ''' </summary>
    ''' <remarks></remarks>
    Dim skin As Environment.Skin

    ''' <summary>
    ''' Contains the missing files found on the page.
    ''' </summary>
    ''' <remarks></remarks>
    Protected missingfilesError As String

    ''' <summary>
    ''' The style bundles (skin, plugins) and script bundles (plugins, interface) that loadBundles registers, which
    ''' the page renders.
    ''' </summary>
    Protected jscssnocache, jsNotOptimized As LessBundle
    Protected jsplgnnocache, jsnocache As ScriptBundle

#End Region

#Region " Main Page "

    ''' <summary>
    ''' When the Page is initialized
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init

        ' These headers are added before the security check, so they are also sent with the login
        ' redirect.
        Context.Response.AppendHeader(StringTable.GetString403(), StringTable.GetString404())
        Context.Response.AppendHeader(StringTable.GetString405(), StringTable.GetString406())
        Context.Response.AppendHeader(StringTable.GetString407(), StringTable.CachedText349())

        'Check database connection
        GlobalVars.TestConnections()

        Dim Landing As String

        'Check Security
        If Not Config.AppSettings.Contains(StringTable.CachedText344()) OrElse Config.AppSettings(StringTable.CachedText344()).Value.ToString().ToLower <> StringTable.CachedText1() Then 'If config doesnt have Landing mark as yes, we use the authentication from application and not from the login page
            'Get the identity of the current user.
            If Global.OBRIVIA.Utilities.General.Security.getIdentity(Context.User) Is Nothing Then
                'Redirect to the Login page with the original URL.
                Landing = Nothing
                ' A request for the application root goes to login with no return address. Any
                ' other URL is encoded so its own query string survives as one parameter value.
                If Request.ApplicationPath <> Request.RawUrl Then
                    Landing = StringTable.CachedText140() & HttpUtility.UrlEncode(Request.RawUrl)
                End If

                'Redirect to the Login page
                Response.Redirect(StringTable.CachedText108() & Landing)
                ' Response.Redirect with one argument ends the response. In either case
                ' loadBundles is never reached for a redirected request.
                Exit Sub
            End If
        End If

        'If the user is authenticated and a token is provided, sign in with the token
        If TypeOf Context.User Is ClaimsPrincipal AndAlso DirectCast(Context.User, ClaimsPrincipal).Identities.Count > 0 AndAlso DirectCast(Context.User, ClaimsPrincipal).Identities(0).Name <> StringTable.CachedText56() And Not Util.IsBlank(Request.QueryString(StringTable.CachedText27())) Then

            ' Token sign-in runs only for a claims principal whose first identity has a name other
            ' than CachedText56, and only when the token query value is not blank.
            Dim Message As String = Nothing
            Dim SignInStatus As Microsoft.AspNet.Identity.Owin.SignInStatus
            Dim Identity As String = DirectCast(Context.User, ClaimsPrincipal).Identities(0).Name
            Dim signInService As New Authentication.LoginService()
            SignInStatus = signInService.AccessTokenSignIn(Identity, Request.QueryString(StringTable.CachedText27()), True, False, Message, True)
            'Update user state
            login1.Log_User(SignInStatus, Identity)
        End If

        ' Bundles are built only for requests that were not redirected to login.
        loadBundles()

    End Sub

    ''' <summary>
    ''' Loads all the plugins CSS and JS files
    ''' </summary>
    Public Sub loadBundles()
        ' The path includes the version and the user mode, with GetString409 when the mode is
        ' blank. This gives each version and mode its own CSS bundle URL. The skin and the scripts
        ' come from the active interface, and the culture script from the user's culture, so both
        ' are in the paths of those bundles: the BundleTable is shared by every user.
        Dim bundleKey As String = StringTable.CachedText238() + GlobalVars.ConfToken.UserSecurity.Profile.ActiveInterface.InterfaceName
        ' Each read of the culture looks the user up, so it is read once here.
        Dim cultureId As String = Global.OBRIVIA.Utilities.General.Security.getIdentity(HttpContextManager.Current.User).GetCleanCultureId
        jscssnocache = New LessBundle(StringTable.GetString408() + GlobalVars.VersionStr + bundleKey + StringTable.CachedText238() + IIf(Util.IsBlank(GlobalVars.ConfToken.UserSecurity.Mode), StringTable.GetString409(), GlobalVars.ConfToken.UserSecurity.Mode).ToString + StringTable.GetString410())
        jsnocache = New ScriptBundle(StringTable.GetString408() + GlobalVars.VersionStr + bundleKey + StringTable.CachedText238() + cultureId + IIf(GlobalVars.ConfToken.UserSecurity.IsDesigner, StringTable.GetString411(), StringTable.CachedText56()).ToString + StringTable.GetString412())
        jsNotOptimized = New LessBundle(StringTable.GetString408() + GlobalVars.VersionStr + StringTable.GetString413())
        jsplgnnocache = New ScriptBundle(StringTable.GetString408() + GlobalVars.VersionStr + StringTable.GetString414())

        'Check current user interface
        Dim activeInterface = GlobalVars.ConfToken.UserSecurity.Profile.ActiveInterface 'If interface is null, gets default interface

        'Get interface skin
        Dim currentSkinName As String = activeInterface.Skin

        'Add reference to the skin css so we can use the css path and intellisense also.
        skin = GlobalVars.Skins(currentSkinName)

        Dim missingFiles As New System.Text.StringBuilder

        'Bundle Plugins (JS,CSS)
        For Each plugin As OBRIVIA.User.Interface.UserNavigateNodes.plugin In activeInterface.Plugins

            If IO.File.Exists(MapPath(plugin.Path)) Then

                'Add files to bundle or standalone
                If plugin.Bundle Then

                    ' Plugins that are neither Css nor Script are never included and never
                    ' reported missing.
                    If plugin.type = OBRIVIA.User.Interface.UserNavigateNodes.ePluginType.Css Then
                        jsNotOptimized.Include(plugin.Path)
                    End If

                    If plugin.type = OBRIVIA.User.Interface.UserNavigateNodes.ePluginType.Script Then
                        jsplgnnocache.Include(plugin.Path)
                    End If

                Else
                    If plugin.type = OBRIVIA.User.Interface.UserNavigateNodes.ePluginType.Css Then
                        ' The version is appended so the standalone URL changes with each version,
                        ' as the bundle paths do.
                        cssStringBuilder.AppendLine(String.Format(StringTable.GetString415(), ResolveUrl(plugin.Path & StringTable.GetString416() & GlobalVars.VersionStr)))
                    ElseIf plugin.type = OBRIVIA.User.Interface.UserNavigateNodes.ePluginType.Script Then
                        jsStringBuilder.AppendLine(String.Format(StringTable.GetString417(), ResolveUrl(plugin.Path & StringTable.GetString416() & GlobalVars.VersionStr)))
                    End If

                End If

                'File does not exists
            Else
                'Add missing file
                Dim TranLoc As New Localization.Translator
                ' The translated text must hold a placeholder for the path. Each missing file adds
                ' one entry.
                missingFiles.AppendFormat(TranLoc.Translate(StringTable.GetString418(), Localization.eTranslation_Areas.Web), plugin.Path)

            End If
        Next

        For Each cssfile In skin.CssFiles

            'Check if file exists
            If IO.File.Exists(MapPath(cssfile.FileName)) Then

                ' InBundle skin files go into the mode-specific CSS bundle. The others become
                ' separate versioned links.
                If cssfile.InBundle Then
                    jscssnocache.Include(cssfile.FileName)
                Else
                    cssStringBuilder.AppendLine(String.Format(StringTable.GetString415(), ResolveUrl(cssfile.FileName & StringTable.GetString416() & GlobalVars.VersionStr)))
                End If

                'File does not exists
            Else
                'Add missing file
                Dim TranLoc As New Localization.Translator
                missingFiles.AppendFormat(TranLoc.Translate(StringTable.GetString419(), Localization.eTranslation_Areas.Web), cssfile.FileName)

            End If

        Next


        'Add JS files
        For Each JsItem As String In activeInterface.JSCollection

            If IO.File.Exists(MapPath(JsItem)) Then
                'Set if file is designer or runtime
                If JsItem = StringTable.GetString420() Then
                    If GlobalVars.ConfToken.UserSecurity.IsDesigner Then
                        jsnocache.Include(JsItem) 'ignore to include flexydesignerjs from bundling, as this file is required file for non-loggerdin user too.
                    End If
                Else
                    ' The remaining interface scripts go into jsnocache in collection order.
                    jsnocache.Include(JsItem)
                End If

            Else
                'File does not exists
                'Add missing file
                Dim TranLoc As New Localization.Translator
                missingFiles.AppendFormat(TranLoc.Translate(StringTable.GetString421(), Localization.eTranslation_Areas.Web), JsItem)

            End If

        Next


        ' Included without an existence check, so it is never reported as missing.
        jsnocache.Include(StringTable.GetString422())

        ' The culture script is added only when the clean culture id differs from GetString423 and
        ' its file exists. A missing culture file is skipped silently.
        If Not Util.IsBlank(Global.OBRIVIA.Utilities.General.Security.getIdentity(HttpContextManager.Current.User).GetCultureId) AndAlso cultureId <> StringTable.GetString423() Then
            If IO.File.Exists(MapPath(String.Format(StringTable.GetString424(), cultureId))) Then
                jsnocache.Include(String.Format(StringTable.GetString424(), cultureId))
            End If
        End If


        'Ensure all elements of bundles are being used
        ' Bundles are registered in the application-wide BundleTable, not on this page, so every
        ' request adds them there, one request at a time.
        SyncLock BundleTable.Bundles
            BundleTable.Bundles.Add(jsNotOptimized)
            BundleTable.Bundles.Add(jsplgnnocache)
            BundleTable.Bundles.Add(jscssnocache)
            BundleTable.Bundles.Add(jsnocache)
        End SyncLock

        'Disable some transform
        jsnocache.Transforms.Clear()
        ' Clearing the transforms after Add still affects the registered bundles because they are
        ' the same objects. The two script bundles are then concatenated but not minified. The
        ' LessBundle ones keep their transforms.
        jsplgnnocache.Transforms.Clear()

        'Enable or disable optimizations 
        BundleTable.EnableOptimizations = CType(Config.AppSettings(StringTable.GetString425()).Value, Boolean)

        ' getMissingFiles treats a blank value as nothing to report.
        If missingFiles.Length > 0 Then
            'Add missing files
            missingfilesError = missingFiles.ToString()
        Else
            missingfilesError = StringTable.CachedText56()
        End If

    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Get the js plugins
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getJsScripts() As String
        ' loadBundles appends to the tag builders without clearing them, so calling it twice on
        ' one page repeats every tag.
        Return jsStringBuilder.ToString()
    End Function

    ''' <summary>
    ''' Get the css plugins
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getCssScripts() As String
        Return cssStringBuilder.ToString()
    End Function

    ''' <summary>
    ''' Gets the project Name
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getProjectName() As String

        Return Config.AppSettings(StringTable.CachedText178()).Value

    End Function
    ''' <summary>
    ''' Gets the user mode
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getUserMode() As String
        Return GlobalVars.ConfToken.UserSecurity.Mode
    End Function

    ''' <summary>
    ''' Get the javascripts from the skin
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getSkinScripts() As String
        ' skin is set only by loadBundles. Calling this before it throws NullReferenceException.
        Return StringTable.GetString426() + skin.ScriptOverrides.ToString + StringTable.GetString427()
    End Function

    ''' <summary>
    ''' Get the css from the skin
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getSkinCss() As String
        Return StringTable.GetString428() + skin.CssOverrides.ToString + StringTable.GetString429()
    End Function

    ''' <summary>
    ''' Get the js overridden by the interface
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getInterfaceScripts() As String
        Return StringTable.GetString426() + GlobalVars.ConfToken.UserSecurity.Profile.ActiveInterface.Script.ToString + StringTable.GetString427()
    End Function

    ''' <summary>
    ''' Get the css overridden by the interface
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getInterfaceCss() As String
        Return StringTable.GetString428() + GlobalVars.ConfToken.UserSecurity.Profile.ActiveInterface.Style.ToString + StringTable.GetString429()
    End Function

    ''' <summary>
    ''' Gets the logo
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getLogo() As String
        Dim LinkTmp As String = StringTable.CachedText56()
        'Get logo
        If Util.IsBlank(GlobalVars.ConfToken.UserSecurity.Profile.ActiveInterface.Logo) Then
            LinkTmp = StringTable.GetString430()
        Else
            LinkTmp = StringTable.GetString431() + ResolveUrl(GlobalVars.ConfToken.UserSecurity.Profile.ActiveInterface.Logo) + StringTable.GetString432()
        End If
        ' The application instance must expose a public parameterless method named by
        ' GetString433. Its result is then scanned by reflection rather than called through a
        ' known type.
        Dim hardcoded As Object = Context.ApplicationInstance.GetType().GetMethod(StringTable.GetString433()).Invoke(Context.ApplicationInstance, New Object(0) {})
        Dim WatermarkMethodName As Reflection.MethodInfo = Nothing


        ' The first method found with two parameters and a non-array return type named
        ' GetString434 is used. GetMethods returns methods in no set order, so only one such
        ' method should exist. If none matches, WatermarkMethodName stays Nothing and the Invoke
        ' calls below fail for logged-in users.
        For Each M In hardcoded.GetType().GetMethods()
            If M.GetParameters().Count = 2 AndAlso M.ReturnParameter IsNot Nothing AndAlso M.ReturnParameter.ParameterType.Name = StringTable.GetString434() AndAlso M.ReturnParameter.ParameterType.IsArray = False Then
                WatermarkMethodName = M
                Exit For
            End If
        Next

        ' Anonymous users always get the plain logo markup, so the checks only run after login.
        If GlobalVars.IsLoggedIn Then ' Watermark                      ' code applies only for logged in users

            Dim ColorWatermark As Color = Color.FromArgb(255, 180, 4, 4)

            ' The checks run in this order and the first hit wins. The first three draw a
            ' watermark when the call returns False, the fourth when it returns True. Each call
            ' gets the same two arguments shape, and its result must convert to Boolean.
            If Not CBool(WatermarkMethodName.Invoke(hardcoded, New Object() {StringTable.CachedText154(), StringTable.CachedText56()})) Then
                Return CreateWaterMarkImage({StringTable.GetString435()}, Color.White)
            ElseIf Not CBool(WatermarkMethodName.Invoke(hardcoded, New Object() {StringTable.CachedText155(), StringTable.CachedText56()})) Then
                Return CreateWaterMarkImage({StringTable.GetString436(), StringTable.GetString437()}, Color.White)
            ElseIf Not CBool(WatermarkMethodName.Invoke(hardcoded, New Object() {StringTable.CachedText366(), StringTable.CachedText56()})) Then
                Return CreateWaterMarkImage({StringTable.GetString438(), StringTable.GetString439()}, Color.White)
            ElseIf CBool(WatermarkMethodName.Invoke(hardcoded, New Object() {StringTable.GetString440(), StringTable.CachedText56()})) Then
                Return CreateWaterMarkImage({StringTable.GetString441(), StringTable.GetString437()}, Color.White)
            Else
                Return LinkTmp

            End If

        Else
            Return LinkTmp
        End If

    End Function

    ''' <summary>
    ''' Create water mark
    ''' </summary>
    ''' <param name="Watermark"></param>
    ''' <param name="ColorWatermark"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateWaterMarkImage(Watermark As String(), ColorWatermark As Color) As String
        Dim LinkTmp As String = StringTable.CachedText56()
        Dim OptionalSetting As String = StringTable.CachedText56()
        ' Administrators get GetString442 in front of the template. {0} receives the extension and
        ' {1} the Base64 image data.
        If GlobalVars.ConfToken.UserSecurity.IsAdministrator Then
            OptionalSetting = StringTable.GetString442()
        End If

        Dim WatermarkTemplate As String = OptionalSetting + StringTable.GetString443()
        Dim LinkExtension As String = StringTable.CachedText56()
        Dim content As String = StringTable.CachedText56()

        'Get logo
        If Util.IsBlank(GlobalVars.ConfToken.UserSecurity.Profile.ActiveInterface.Logo) Then
            LinkTmp = ResolveUrl(StringTable.GetString444())
            LinkExtension = StringTable.GetString445()
        Else
            LinkTmp = ResolveUrl(GlobalVars.ConfToken.UserSecurity.Profile.ActiveInterface.Logo) ' UI Logo
            ' The extension is taken as the last three characters, e.g. "/img/logo.png" gives
            ' "png", whatever the real extension length.
            LinkExtension = LinkTmp.Substring(LinkTmp.Length - 3)
        End If

        'Original image
        Dim BaseImage As String = MapPath(LinkTmp)
        ' The logo is loaded from disk each time a watermark is built.
        Dim MyImage As Image = Nothing
        If IO.File.Exists(BaseImage) Then
            MyImage = Image.FromFile(BaseImage)
        Else
            ' With no logo file, a blank 400 by 128 image still gives the watermark something to
            ' draw on.
            Dim MyBitmap As New Bitmap(400, 128)
            MyImage = Image.FromHbitmap(MyBitmap.GetHbitmap)
        End If

        ' Graphics.FromImage throws for images with an indexed pixel format, so the logo must not
        ' use one.
        Using newImage As Graphics = Graphics.FromImage(MyImage)

            'Validations
            Dim CurrentInterval As Double = Watermark.Length

            'Create font for the text:
            Dim BigFont As New Font(StringTable.GetString446(), 20)
            Dim BackColor As Color = Color.FromArgb(128, Color.Black)

            Dim myBrush As New SolidBrush(BackColor)

            For i As Integer = 0 To Watermark.Length - 1

                ' Each line gets an equal horizontal band. For a height of 128 and two lines, the
                ' bands are 64 high and the second starts at 64.
                Dim MyTop As Double = (CType(MyImage.Height, Double) / CType(Watermark.Length, Double)) * i

                Dim recToDrawIn As New SizeF(MyImage.Width, MyImage.Height / CurrentInterval)
                'center align:
                Dim ft As Font = AutoSizeText(newImage, Watermark(i), recToDrawIn, BigFont)

                ' The text is centred in its band. For a band 400 wide and text 300 wide, x = (400
                ' - 300) / 2 = 50.
                Dim PointCenter As New PointF((CType(recToDrawIn.Width, Double) - newImage.MeasureString(Watermark(i), ft).Width) / 2, MyTop + (CType(recToDrawIn.Height, Double) - newImage.MeasureString(Watermark(i), ft).Height) / 2)

                ' A half-transparent black box (alpha 128) exactly the size of the text sits
                ' behind it for contrast.
                newImage.FillRectangle(myBrush, PointCenter.X, PointCenter.Y, newImage.MeasureString(Watermark(i), ft).Width, newImage.MeasureString(Watermark(i), ft).Height)

                HighContrastBorder(newImage, Watermark(i), ft, ColorWatermark, Color.Black, 50, PointCenter)

            Next

        End Using


        'Save to string
        Dim cloned As Image = MyImage.Clone()

        ' The image is returned inline as Base64 data instead of as a link to a file.
        Using ms As New IO.MemoryStream()
            Try
                ' If saving in the image's own format fails, for example for a memory bitmap that
                ' has no encoder, the image is written as PNG instead.
                MyImage.Save(ms, MyImage.RawFormat)
            Catch ex As Exception
                MyImage.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            End Try
            content = Convert.ToBase64String(ms.ToArray())
        End Using

        Return String.Format(WatermarkTemplate, LinkExtension, content)

    End Function

    ''' <summary>
    ''' Border effect
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="text"></param>
    ''' <param name="textFont"></param>
    ''' <param name="frontColor"></param>
    ''' <param name="backColor"></param>
    ''' <param name="backAlpha"></param>
    ''' <param name="pointorigin"></param>
    ''' <remarks></remarks>
    Private Sub HighContrastBorder(g As Graphics,
                                   text As String,
                                   textFont As Font,
                                   frontColor As Color,
                                   backColor As Color,
                                   backAlpha As Integer,
                                   pointorigin As PointF)
        ' Offset 1 runs first and draws the shadow 2 pixels right and down in backColor at
        ' backAlpha. Offset 0 then draws frontColor at the origin, on top of the shadow.
        For offset As Integer = 1 To 0 Step -1
            Dim actualColor As Color = If(offset < 1, frontColor, Color.FromArgb(backAlpha, backColor))
            Using textBrush As New SolidBrush(actualColor)
                Dim mypoint As New PointF With {
                    .X = pointorigin.X + (offset * 2),
                    .Y = pointorigin.Y + (offset * 2)
                }

                g.DrawString(text, textFont, textBrush, mypoint)
            End Using
        Next
    End Sub

    ''' <summary>
    ''' if the object fits, returns back the font object, smaller one if needed
    ''' </summary>
    ''' <param name="graphicsObject"></param>
    ''' <param name="text"></param>
    ''' <param name="containerSize"></param>
    ''' <param name="textFont"></param>
    ''' <returns></returns>
    Private Function AutoSizeText(graphicsObject As Graphics,
                                   text As String,
                                   containerSize As SizeF,
                                   textFont As Font) As Font

        Dim requiredSize As SizeF = graphicsObject.MeasureString(text, textFont)

        Dim heightScaleRatio As Double = containerSize.Height / requiredSize.Height
        Dim widthScaleRatio As Double = containerSize.Width / requiredSize.Width
        Dim minScaleRatio As Double

        If heightScaleRatio < widthScaleRatio Then
            minScaleRatio = heightScaleRatio
        Else
            minScaleRatio = widthScaleRatio
        End If

        ' The smaller ratio keeps the text inside both dimensions, and a ratio above 1 enlarges
        ' short text. For a 400 by 64 band and text measuring 500 by 30 at size 20, the ratios are
        ' 2.13 and 0.8, giving size 16.
        Dim fontSize As Single = textFont.Size * minScaleRatio

        Return New Font(textFont.FontFamily, fontSize)
    End Function

    ''' <summary>
    ''' Gets the favicon
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getFavIcon() As String

        Dim favicoTags As New System.Text.StringBuilder

        ' Any error while probing the files is swallowed. The tags appended so far are returned,
        ' possibly none.
        Try

            'Get the physicall path
            Dim pathDirectory As String = Hosting.HostingEnvironment.ApplicationPhysicalPath

            'First try find an ico
            If IO.File.Exists(pathDirectory + StringTable.CachedText96()) Then
                'If exists make it the favicon
                favicoTags.Append(StringTable.GetString447())
                ' The first icon file found wins: CachedText96, then CachedText87, else the
                ' default tags.
                favicoTags.Append(StringTable.GetString448())
            ElseIf IO.File.Exists(pathDirectory + StringTable.CachedText87()) Then
                favicoTags.Append(StringTable.GetString449())
                favicoTags.Append(StringTable.GetString450())
            Else
                favicoTags.Append(StringTable.GetString451())
                favicoTags.Append(StringTable.GetString452())
            End If


        Catch ex As Exception
        End Try

        Return favicoTags.ToString
    End Function


    ''' <summary>
    ''' Checks if there is main nav
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getMainNavPanel() As String
        Dim mainNav As String

        ' A blank main navigate id means the page gets no main navigation panel.
        If Util.IsBlank(GlobalVars.ConfToken.UserSecurity.Profile.ActiveInterface.MainNavigateId) Then
            mainNav = StringTable.CachedText56()
        Else
            mainNav = StringTable.GetString453()
        End If

        Return mainNav
    End Function


    ''' <summary>
    ''' Gets the main menu
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getMainMenu() As String
        Dim mainMenu As String
        'since app is not initiating..

        If Util.IsBlank(GlobalVars.ConfToken.UserSecurity.Profile.ActiveInterface.NavigateId) Then
            ' Both branches call getLogo, so building the menu also runs the checks and may render
            ' a watermark.
            mainMenu = StringTable.GetString454() & getLogo() & StringTable.GetString455()
        Else 'we are initiating the app
            mainMenu = StringTable.GetString454() & getLogo() & StringTable.GetString456()
        End If

        Return mainMenu
    End Function

    ''' <summary>
    ''' Gets the init method that checks if the client needs to log in automatically.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getInitScripts() As String
        Dim initScript As String

        'When session data is reset, we need to load initial client component. So remove the session and init the client component.
        If Context.Session(StringTable.CachedText161()) IsNot Nothing Then
            'after init client  component, remove session state.
            Context.Session.Remove(StringTable.CachedText161())
            ' The session flag is removed when read, so the init script is emitted once for each
            ' time the flag is set.
            initScript = StringTable.GetString457()
        Else
            initScript = StringTable.CachedText56()
        End If

        Return initScript
    End Function

    ''' <summary>
    ''' Gets the missing files
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getMissingFiles() As String
        Dim missingFileScript As String

        'Check if there are some files missing
        If Util.IsBlank(missingfilesError) Then
            missingFileScript = StringTable.CachedText56()
        Else
            ' Both values are JavaScript-encoded so quotes or line breaks in file paths cannot
            ' break the script.
            missingFileScript = String.Format(StringTable.GetString458(), HttpUtility.JavaScriptStringEncode(missingfilesError), HttpUtility.JavaScriptStringEncode(StringTable.GetString459()))
        End If

        Return missingFileScript
    End Function

    ''' <summary>
    ''' If they are errors on the databaseScript errors we need to shout it
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getDatabaseScriptJobErrors() As String

        Dim scriptErrors As String = StringTable.GetString460()

        Dim scriptWarning As String = StringTable.CachedText56()

        Dim ScriptJS As String = StringTable.CachedText56()

        'If desingmode let's find if there was any error
        If GlobalVars.ConfToken.UserSecurity.IsDesigner Then

            ' Only designers run this query, and each call opens a new DataManager.
            scriptWarning = CStr((New Data.DataManager(GlobalVars.ConfToken.ConfConnString, GlobalVars.ConfToken.ConfDBType)).GetValue(scriptErrors))

            If Not Util.IsBlank(scriptWarning) Then
                'Builds the error message
                scriptWarning = StringTable.GetString461() + scriptWarning


                ScriptJS = String.Format(StringTable.GetString462(), HttpUtility.JavaScriptStringEncode(scriptWarning), HttpUtility.JavaScriptStringEncode(StringTable.GetString459()))

            End If


        End If

        Return ScriptJS

    End Function



#End Region

#Region " Static Methods "

    ''' <summary>
    ''' Displays Error Message
    ''' </summary>
    ''' <param name="aPage"></param>
    ''' <param name="key">Set a key for the block to be distinc from other scripts</param>
    ''' <param name="Message"></param>
    ''' <remarks></remarks>
    Public Shared Sub DisplayErrorMessage(ByVal aPage As System.Web.UI.Page, ByVal key As String, ByVal Message As String)

        ' The message is lower-cased before the test, so CachedText156 only matches if it is lower
        ' case. A Nothing message throws here.
        If Message.ToString().ToLower.Contains(StringTable.CachedText156()) Then
            ' ASP.NET keeps only the first block registered for the same type and key, so each
            ' message needs its own key.
            aPage.ClientScript.RegisterClientScriptBlock(aPage.GetType(), key, String.Format(StringTable.GetString463(), HttpUtility.JavaScriptStringEncode(Message)))
        Else
            aPage.ClientScript.RegisterClientScriptBlock(aPage.GetType(), key, String.Format(StringTable.GetString464(), HttpUtility.JavaScriptStringEncode(Message)))
        End If

    End Sub

    ''' <summary>
    ''' Displays Warning Message
    ''' </summary>
    ''' <param name="aPage"></param>
    ''' <param name="key">Set a key for the block to be distinc from other scripts</param>
    ''' <param name="Message"></param>
    ''' <remarks></remarks>
    Public Shared Sub DisplayWarningMessage(ByVal aPage As System.Web.UI.Page, ByVal key As String, ByVal Message As String, ByVal Title As String)

        ' Message and title are encoded separately and fill two placeholders in the template.
        aPage.ClientScript.RegisterClientScriptBlock(aPage.GetType(), key, String.Format(StringTable.GetString465(), HttpUtility.JavaScriptStringEncode(Message), HttpUtility.JavaScriptStringEncode(Title)))

    End Sub

    ''' <summary>
    ''' Displays Confirm Message
    ''' </summary>
    ''' <param name="aPage"></param>
    ''' <param name="key">Set a key for the block to be distinc from other scripts</param>
    ''' <param name="Message"></param>
    ''' <remarks></remarks>
    Public Shared Sub DisplayConfirmMessage(ByVal aPage As System.Web.UI.Page, ByVal key As String, ByVal Message As String)

        ' Registration is keyed by the page type and key, so repeated keys are dropped.
        aPage.ClientScript.RegisterClientScriptBlock(aPage.GetType(), key, String.Format(StringTable.GetString466(), HttpUtility.JavaScriptStringEncode(Message)))

    End Sub

#End Region

End Class

End Namespace
