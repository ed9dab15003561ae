' Builds a per-request text response from fixed string-table fragments joined with application
' settings, license values, the active skin's variables and details of the signed-in user.
' Settings are read first, with fallbacks for missing keys, and then written in a fixed order.
' User-specific output appears only when the shared configuration token exists, and database
' values only for designer users. Every value reaches the output by concatenation or String.Format
' around table fragments, so fragment order gives the response its shape. Any exception is
' rewrapped as a high-severity localized exception, and three headers are appended last.
Imports System.Web
Imports Newtonsoft.Json
Imports Resources
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Authentication.Identity

Public Class context : Implements System.Web.IHttpHandler
   Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
      Try
         With context.Response
            .ContentType = StringTable.GetString507()

            ' When the application path equals one table value, it is swapped for another table
            ' value before being written further down.
            Dim spath As String = System.Web.HttpContext.Current.Request.ApplicationPath
            If spath = StringTable.CachedText238() Then spath = StringTable.CachedText56()

            ' Localization stays on unless the setting exists. If it does, CBool needs convertible
            ' text such as True or False; otherwise the exception reaches the Catch below.
            Dim IsEnabledLocalization As Boolean = True
            If Config.AppSettings.Contains(StringTable.GetString508()) Then
               IsEnabledLocalization = CBool(Config.AppSettings(StringTable.GetString508()).Value)
            End If

            Dim DefaultLanguage As String = StringTable.CachedText56()
            If Config.AppSettings.Contains(StringTable.GetString509()) Then
               DefaultLanguage = Config.AppSettings(StringTable.GetString509()).Value
            End If

            ' The theme defaults to 0. A present but non-numeric setting makes Convert.ToInt32
            ' throw, which the Catch below rewraps.
            Dim DefaultTheme As Integer = 0
            If Config.AppSettings.Contains(StringTable.GetString510()) Then
               DefaultTheme = Convert.ToInt32(Config.AppSettings(StringTable.GetString510()).Value)
            End If

            ' These settings stay Nothing when absent. VB's & turns Nothing into empty text, so
            ' their fragments are still written, just with nothing between them.
            Dim defaultFont As String = Nothing
            If Config.AppSettings.Contains(StringTable.GetString511()) Then
               defaultFont = Config.AppSettings(StringTable.GetString511()).Value
            End If

            Dim defaultMap As String = Nothing
            If Config.AppSettings.Contains(StringTable.GetString512()) Then
               defaultMap = Config.AppSettings(StringTable.GetString512()).Value
            End If

            ' Unlike the theme, the marker is guarded by IsNumeric, so a non-numeric value keeps
            ' the -1 default instead of failing the request.
            Dim defaultMarker As Integer = -1
            If Config.AppSettings.Contains(StringTable.GetString513()) Then
               If IsNumeric(Config.AppSettings(StringTable.GetString513()).Value) Then
                  defaultMarker = Convert.ToInt32(Config.AppSettings(StringTable.GetString513()).Value.ToString())
               End If
            End If

            Dim logo As String = Nothing
            If Config.AppSettings.Contains(StringTable.GetString514()) Then
               logo = Config.AppSettings(StringTable.GetString514()).Value
            End If

            Dim icon As String = Nothing
            If Config.AppSettings.Contains(StringTable.GetString515()) Then
               icon = Config.AppSettings(StringTable.GetString515()).Value
            End If

            .Write(StringTable.GetString516())
            .Write(StringTable.GetString517())
            .Write(StringTable.GetString518())
            .Write(StringTable.GetString519())
            .Write(StringTable.GetString520())
            .Write(StringTable.GetString521())
            .Write(StringTable.GetString522())
            .Write(StringTable.GetString523())
            ' Boolean ToString gives True or False, lowered here, so True is written as true.
            .Write(String.Format(StringTable.GetString524(), IsEnabledLocalization.ToString().ToLower()) & StringTable.CachedText158())

            .Write(StringTable.GetString525() & spath & StringTable.GetString526())
            .Write(StringTable.GetString527() & DefaultLanguage & StringTable.GetString526())
            ' & converts the integer to its decimal text, for example 0 when the theme setting is
            ' missing.
            .Write(StringTable.GetString528() & DefaultTheme & StringTable.GetString526())
            .Write(StringTable.GetString529() & defaultFont & StringTable.GetString526())
            .Write(StringTable.GetString530() & defaultMap & StringTable.GetString526())
            .Write(StringTable.GetString531() & logo & StringTable.GetString526())
            .Write(StringTable.GetString532() & icon & StringTable.GetString526())

            ' The running application instance must be Global_asax, or DirectCast throws. The
            ' license manager comes from that instance's shared cache.
            Dim licenseManager As AppAccessors.LicenseManager = DirectCast(HttpContext.Current.ApplicationInstance, Global_asax).GetSharedCache(Nothing)
            Dim key As String = StringTable.CachedText385()
            Dim errorText As String = Nothing
            ' errorText is handed to the manager, but only the returned value decides what is
            ' written below.
            Dim result As Object = licenseManager.GetLicenseValue(key, errorText)

            ' A result of any type other than List(Of String) makes DirectCast throw. A Nothing or
            ' empty result writes the fallback fragment instead of JSON.
            If result IsNot Nothing AndAlso DirectCast(result, List(Of String)).Count > 0 Then
               ' Json.NET writes the list as a JSON array, so a list holding a and b becomes
               ' ["a","b"].
               Dim json As String = JsonConvert.SerializeObject(result)
               .Write(StringTable.GetString533() & json & StringTable.GetString534())
            Else
               .Write(StringTable.GetString535())
            End If

            ' Everything up to the matching End If needs the configuration token. Without it, the
            ' response carries only the settings written above and the final entry below.
            Dim Conf = Web.GlobalVars.ConfToken
            If Conf IsNot Nothing Then
               ' The active interface's skin id selects the skin. Each variable below is written
               ' only when that skin defines it, so a skin may omit any of them.
               Dim idSkin = Conf.UserSecurity.Profile.ActiveInterface.Skin
               Dim skin = Web.GlobalVars.Skins(idSkin)
               If skin.Variables.Keys.Contains(StringTable.GetString536()) Then
                  ' The first three skin variables have one table substring replaced before
                  ' formatting, while the later ones are written as their raw values.
                  .Write(String.Format(StringTable.GetString537(), skin.Variables(StringTable.GetString536()).VarValue.ToString().Replace(StringTable.GetString539(), StringTable.CachedText56())) & StringTable.CachedText158())
               End If
               If skin.Variables.Keys.Contains(StringTable.GetString540()) Then
                  .Write(String.Format(StringTable.GetString541(), skin.Variables(StringTable.GetString540()).VarValue.ToString().Replace(StringTable.GetString539(), StringTable.CachedText56())) & StringTable.CachedText158())
               End If
               If skin.Variables.Keys.Contains(StringTable.GetString538()) Then
                  .Write(String.Format(StringTable.GetString542(), skin.Variables(StringTable.GetString538()).VarValue.ToString().Replace(StringTable.GetString539(), StringTable.CachedText56())) & StringTable.CachedText158())
               End If
               ' Written whenever the token exists, independent of the skin. The value is -1 when
               ' the marker setting was absent or non-numeric.
               .Write(String.Format(StringTable.GetString543(), defaultMarker) & StringTable.CachedText158())
               If skin.Variables.Keys.Contains(StringTable.GetString544()) Then
                  .Write(String.Format(StringTable.GetString545(), skin.Variables(StringTable.GetString544()).VarValue) & StringTable.CachedText158())
               End If
               If skin.Variables.Keys.Contains(StringTable.GetString546()) Then
                  .Write(String.Format(StringTable.GetString547(), skin.Variables(StringTable.GetString546()).VarValue) & StringTable.CachedText158())
               End If
               If skin.Variables.Keys.Contains(StringTable.GetString548()) Then
                  .Write(String.Format(StringTable.GetString549(), skin.Variables(StringTable.GetString548()).VarValue) & StringTable.CachedText158())
               End If
               If skin.Variables.Keys.Contains(StringTable.GetString550()) Then
                  .Write(String.Format(StringTable.GetString551(), skin.Variables(StringTable.GetString550()).VarValue) & StringTable.CachedText158())
               End If
               If skin.Variables.Keys.Contains(StringTable.GetString552()) Then
                  .Write(String.Format(StringTable.GetString553(), skin.Variables(StringTable.GetString552()).VarValue) & StringTable.CachedText158())
               End If
               If skin.Variables.Keys.Contains(StringTable.GetString554()) Then
                  .Write(String.Format(StringTable.GetString555(), skin.Variables(StringTable.GetString554()).VarValue) & StringTable.CachedText158())
               End If
               If skin.Variables.Keys.Contains(StringTable.GetString556()) Then
                  .Write(String.Format(StringTable.GetString557(), skin.Variables(StringTable.GetString556()).VarValue) & StringTable.CachedText158())
               End If

               ' The identity is fetched again for each call. The avatar falls back to a table
               ' value when blank, and these four lines are written only when an identity exists.
               If Utilities.General.Security.getIdentity(context.User) IsNot Nothing Then
                  .Write(String.Format(StringTable.GetString558(), If(Not Util.IsBlank(Utilities.General.Security.getIdentity(context.User).GetAvatar()), Utilities.General.Security.getIdentity(context.User).GetAvatar(), StringTable.CachedText205())) & StringTable.CachedText158())
                  .Write(String.Format(StringTable.GetString559(), Utilities.General.Security.getIdentity(context.User).GetEmail()) & StringTable.CachedText158())
                  .Write(String.Format(StringTable.GetString560(), Utilities.General.Security.getIdentity(context.User).GetReference()) & StringTable.CachedText158())
                  .Write(String.Format(StringTable.GetString561(), Utilities.General.Security.getIdentity(context.User).GetSubReference()) & StringTable.CachedText158())
               End If

               ' The user name gets the same first replacement that the default variable values
               ' receive below.
               .Write(String.Format(StringTable.GetString562(), Conf.UserSecurity.UserName.ToString().Replace(StringTable.CachedText196(), StringTable.GetString563())) & StringTable.CachedText158())
               .Write(String.Format(StringTable.GetString564(), Conf.UserSecurity.UserId) & StringTable.CachedText158())
               .Write(String.Format(StringTable.GetString565(), Conf.UserSecurity.Profile.DefaultStartUpPageName) & StringTable.CachedText158())
               .Write(String.Format(StringTable.GetString566(), Utilities.General.Security.getIdentity(context.User).GetCultureId()) & StringTable.CachedText158())
               .Write(String.Format(StringTable.GetString567(), Utilities.General.Security.getIdentity(context.User).GetCleanCultureId()) & StringTable.CachedText158())
               .Write(String.Format(StringTable.GetString568(), Config.AppSettings(StringTable.CachedText178()).Value) & StringTable.CachedText158())
               .Write(String.Format(StringTable.GetString569(), Conf.UserSecurity.Profile.ActiveInterface.DefaultDropDownRows) & StringTable.CachedText158())

               'LOADING USER VARIABLES DEFAULT
               Dim vars = Web.GlobalVars.ConfToken.UserSecurity.DefaultVars
               ' Keys and Values are indexed separately by position, so each pair depends on both
               ' collections listing entries in the same order. Each ElementAtOrDefault call walks
               ' from the start of its collection.
               For i As Integer = 0 To vars.Count - 1
                  ' The three replacements run in sequence, each on the previous result, so text
                  ' produced by an earlier replacement is seen by the later ones.
                  Dim escapedValue = vars.Values.ElementAtOrDefault(i).ToString().Replace(StringTable.CachedText196(), StringTable.GetString563()).Replace(StringTable.CachedText165(), StringTable.GetString570()).Replace(StringTable.CachedText158(), StringTable.GetString571())
                  ' The key also has one table substring replaced before it is placed between its
                  ' fragments.
                  .Write(StringTable.GetString572() & vars.Keys.ElementAtOrDefault(i).Replace(StringTable.GetString573(), StringTable.CachedText56()) & StringTable.GetString574() & escapedValue & StringTable.GetString526())
               Next

               ' Designer users get two extra values from the first row of a query on the named
               ' connection. An empty result makes Rows(0) throw, and the request fails through
               ' the Catch.
               If Conf.UserSecurity.IsDesigner Then
                  Dim dt = (New Data.DataManager(Conf.UserSecurity.ConnectionStrings(StringTable.CachedText23()))).DataTable(StringTable.GetString575())
                  .Write(StringTable.GetString576() & dt.Rows(0)(StringTable.GetString577()).ToString() & StringTable.GetString526())
                  .Write(StringTable.GetString578() & dt.Rows(0)(StringTable.CachedText112()).ToString() & StringTable.GetString526())
               End If

            End If

            ' Written only when the setting exists and is not blank; otherwise a fixed fragment
            ' stands in, so one of the two always appears.
            If Config.AppSettings.ContainsKey(StringTable.GetString579()) AndAlso Not Util.IsBlank(Config.AppSettings(StringTable.GetString579()).Value) Then
               .Write(String.Format(StringTable.GetString580(), Config.AppSettings(StringTable.GetString579()).Value) & StringTable.CachedText158())
            Else
               .Write(StringTable.GetString581())
            End If

            ' Headers are added after the body. This works because ASP.NET buffers the response by
            ' default and nothing has been flushed yet.
            .AppendHeader(StringTable.GetString403(), StringTable.GetString404())
            .AppendHeader(StringTable.GetString405(), StringTable.GetString406())
            .AppendHeader(StringTable.GetString407(), StringTable.CachedText349())
         End With
      Catch ex As Exception
         ' The original exception is kept as the inner exception and rethrown with High severity
         ' and a table message, so callers see one exception type for any failure here.
         Throw New Exceptions.LocalizedException(ex, StringTable.GetString582(), Exceptions.LocalizedException.SeverityTypes.High, Nothing)
      End Try
   End Sub

   ''' <summary>
   ''' False makes ASP.NET create a new handler for each request instead of reusing one instance.
   ''' </summary>
   Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
      Get
         Return False
      End Get
   End Property
End Class
