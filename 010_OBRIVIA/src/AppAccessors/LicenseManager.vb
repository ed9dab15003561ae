Option Compare Text
Imports OBRIVIA
Imports OBRIVIA.Data
Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Config
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.ComponentModel
Imports System.Net
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports Resources

Namespace Global.AppAccessors
''' <summary>
''' Keeps one stored license record in memory and answers permission queries about it, and talks to
''' a licensing REST API to create, refresh and replace that record. The constructor loads the first
''' row through a DataManager into the key, filter, protected payload and local-version fields, then
''' refreshes from the server when a key was read. GetLicenseValue unprotects and parses the payload
''' JSON again on every call, and most of its branches first call itself with a validation
''' permission and return a fallback when that fails. Shared members build protected activation
''' payloads from machine, domain, database and setting values and post them. Administrator-only
''' instance methods write the record through stored procedures and then call Licensing again so the
''' fields match what was stored.
''' </summary>
Public NotInheritable Class LicenseManager
#Region "Enumerations"
    ''' <summary>
    ''' Client type
    ''' </summary>
    Public Enum ClientType
        Standard = 0
        ''' <summary>
        ''' Each payload that BuildActivationPayload builds carries this member.
        ''' </summary>
        Alternate = 1
    End Enum
    ''' <summary>
    ''' License model
    ''' </summary>
    Public Enum LicenseModel
        ''' <summary>
        ''' Values start at 2. The user-link checks in GetLicenseValue compare the stored model with
        ''' 2 (Evaluation) to decide which count to query, and the description branch returns these
        ''' attribute texts.
        ''' </summary>
        <Description("Evaluation")>
        Evaluation = 2
        <Description("Per users")>
        PerUsers = 3
        <Description("Per objects")>
        PerObjects = 4
        <Description("Per fee")>
        PerFee = 5
    End Enum
    ''' <summary>
    ''' Product edition.
    ''' </summary>
    Public Enum ProductEdition
        ''' <summary>
        ''' Newtonsoft serializes enums as integers by default, so payloads carry these numbers
        ''' rather than the names. Renumbering a member therefore changes what is sent. Unknown is
        ''' what GetLicenseTrace returns when no marker file matches.
        ''' </summary>
        Unknown = 0
        Variant1 = 1
        Variant2 = 2
        Variant3 = 3
        Variant4 = 4
        Variant5 = 5
        Variant6 = 6
        Variant7 = 7
        Variant8 = 8
        Variant9 = 9
        Variant10 = 10
        Variant11 = 11
        Variant12 = 12
        Variant13 = 13
        Variant14 = 14
        ''' <summary>
        ''' The numbering jumps from 14 to 17, so no member has the value 15 or 16.
        ''' </summary>
        Variant15 = 17
        Variant16 = 18
        Variant17 = 19
    End Enum
    ''' <summary>
    ''' License plans
    ''' </summary>
    Public Enum LicensePlan
        ''' <summary>
        ''' Each description holds three comma-separated fields, and GetLicenseValue returns only
        ''' the second one. A display name must therefore contain no comma. The first fields, 2 to
        ''' 5, fall in the LicenseModel range.
        ''' </summary>
        <Description("2,Evaluation,1")>
        Evaluation = 1 'The client uses the Evaluation version
        <Description("3,Launch,1")>
        Launch = 2 'The client uses the Launch version
        <Description("3,Basic,1")>
        Basic = 3 'The client uses the Basic version
        <Description("3,Premium,1")>
        Premium = 4 'The client uses the Premium version
        <Description("4,Lite,1")>
        Lite = 5 'The client uses the Lite version
        <Description("4,Lite Plus,1")>
        LitePlus = 6 'The client uses the Lite Plus version
        ''' <summary>
        ''' This is the only member whose third description field is 0. GetLicenseValue reads only
        ''' the second field.
        ''' </summary>
        <Description("5,Enterprise,0")>
        Enterprise = 7 'The client uses the Enterprise version
        <Description("5,Enterprise Plus,1")>
        EnterprisePlus = 8 'The client uses the Enterprise Plus version
        <Description("3,CRM,1")>
        Crm = 9 'The client uses the CRM version
        <Description("3,Brasafen 50,1")>
        Brasafen50 = 10 'The client uses the Brasafen 50 version
        <Description("3,Brasafen 100,1")>
        Brasafen100 = 11 'The client uses the Brasafen 100 version
        <Description("3,Obsalin 2,1")>
        Obsalin2 = 12 'The client uses the Obsalin 2 version
        <Description("3,MelleVo 4,1")>
        MelleVo4 = 13 'The client uses the MelleVo 4 version
        <Description("3,MelleVo 12,1")>
        MelleVo12 = 14 'The client uses the MelleVo 12 version
        <Description("3,MelleVo 30,1")>
        MelleVo30 = 15 'The client uses the MelleVo 30 version
        <Description("3,MelleVo 50,1")>
        MelleVo50 = 16 'The client uses the MelleVo 50 version
        <Description("3,MelleVo Unlimited,1")>
        MelleVoUnlimited = 17 'The client uses the MelleVo Unlimited version
        <Description("5,Welvarel,1")>
        Welvarel = 18 'The client uses the Welvarel version
        ''' <summary>
        ''' This member has the same display text as Launch, so the plan-name query gives the same
        ''' result for both. The same holds for BasicSecond, PremiumSecond and BasicThird.
        ''' </summary>
        <Description("3,Launch,1")>
        LaunchSecond = 19 'The client uses the Launch version
        <Description("3,Basic,1")>
        BasicSecond = 20 'The client uses the Basic version
        <Description("3,Premium,1")>
        PremiumSecond = 21 'The client uses the Premium version
        <Description("3,Galrinor 2,1")>
        Galrinor2 = 22 'The client uses the Galrinor 2 version
        <Description("3,Galrinor 5,1")>
        Galrinor5 = 23 'The client uses the Galrinor 5 version
        <Description("3,Galrinor 10,1")>
        Galrinor10 = 24 'The client uses the Galrinor 10 version
        <Description("3,Galrinor 15,1")>
        Galrinor15 = 25 'The client uses the Galrinor 15 version
        <Description("3,Galrinor 20,1")>
        Galrinor20 = 26 'The client uses the Galrinor 20 version
        <Description("3,Brasafen 200,1")>
        Brasafen200 = 27 'The client uses the Brasafen 200 version
        <Description("3,Brasafen HR 50,1")>
        BrasafenHr50 = 28 'The client uses the Brasafen HR 50 version
        <Description("3,Brasafen HR 100,1")>
        BrasafenHr100 = 29 'The client uses the Brasafen HR 100 version
        <Description("3,Brasafen HR 200,1")>
        BrasafenHr200 = 30 'The client uses the Brasafen HR 200 version
        <Description("3,Brasafen HR 500,1")>
        BrasafenHr500 = 31 'The client uses the Brasafen HR 500 version
        <Description("3,Brasafen HR Unlimited,1")>
        BrasafenHrUnlimited = 32 'The client uses the Brasafen HR Unlimited version
        <Description("3,Basic,1")>
        BasicThird = 33 'The client uses the Basic version
        <Description("3,Galvodex Chófers 5,1")>
        GalvodexChofers5 = 34 'The client uses the Galvodex Chófers 5 version
        <Description("3,Galvodex Chófers 10,1")>
        GalvodexChofers10 = 35 'The client uses the Galvodex Chófers 10 version
        <Description("3,Galvodex Chófers 15,1")>
        GalvodexChofers15 = 36 'The client uses the Galvodex Chófers 15 version
        <Description("3,Galvodex Chófers 20,1")>
        GalvodexChofers20 = 37 'The client uses the Galvodex Chófers 20 version
        <Description("3,Galvodex Chófers 50,1")>
        GalvodexChofers50 = 38 'The client uses the Galvodex Chófers 50 version
        <Description("3,Galvodex Chófers 100,1")>
        GalvodexChofers100 = 39 'The client uses the Galvodex Chófers 100 version
        <Description("3,Galvodex Chófers 250,1")>
        GalvodexChofers250 = 40 'The client uses the Galvodex Chófers 250 version
        <Description("5,Galvodex Portal Cliente,1")>
        GalvodexPortalClient = 41 'The client uses the Galvodex Portal Cliente version
        ''' <summary>
        ''' The numbering jumps from 41 to 47. A stored plan number between 42 and 46 therefore maps
        ''' to no member.
        ''' </summary>
        <Description("4,AxPortal,1")>
        AxPortal = 47 'The client uses the AxPortal version
        <Description("3,Courier 15,1")>
        Courier15 = 48 'The client uses the Courier 15 version
        <Description("3,Courier 30,1")>
        Courier30 = 49 'The client uses the Courier 30 version
        <Description("3,Courier 50,1")>
        Courier50 = 50 'The client uses the Courier 50 version
        <Description("3,Courier 100,1")>
        Courier100 = 51 'The client uses the Courier 100 version
        <Description("5,Calvalor GMAO 5,1")>
        CalvalorGmao5 = 52 'The client uses the Calvalor GMAO 5 version
        <Description("5,Calvalor GMAO 10,1")>
        CalvalorGmao10 = 53 'The client uses the Calvalor GMAO 10 version
        <Description("5,Calvalor GMAO 20,1")>
        CalvalorGmao20 = 54 'The client uses the Calvalor GMAO 20 version
        <Description("5,Calvalor GMAO 30,1")>
        CalvalorGmao30 = 55 'The client uses the Calvalor GMAO 30 version
        <Description("3,Calvalor GMAO Unlimited,1")>
        CalvalorGmaoUnlimited = 56 'The client uses the Calvalor GMAO Unlimited version
    End Enum
#End Region
#Region "Attributes"
    ''' <summary>
    ''' Supplies the connection string that the full access check parses, and the UserSecurity that
    ''' every administrator-only method consults.
    ''' </summary>
    Private _conf As ConfToken
    ''' <summary>
    ''' Created once in the constructor. It reads the license row, runs the stored procedures that
    ''' write it, and returns the live counts compared with the license limits.
    ''' </summary>
    Private _lm As DataManager
    ''' <summary>
    ''' An empty key counts as no license in every validation branch. An empty key is distinct from
    ''' Nothing only for the constructor's refresh decision.
    ''' </summary>
    Private _key As String
    ''' <summary>
    ''' Holds the payload saved by the no-key path of SubmitLicenseReport and ReplaceLicense,
    ''' because the same column name is written there and read back here.
    ''' </summary>
    Private _filter As String
    ''' <summary>
    ''' Protected JSON text. Every GetLicenseValue branch that needs payload data unprotects and
    ''' parses it again, so a change to this field takes effect on the next query.
    ''' </summary>
    Private _licensing As String
    ''' <summary>
    ''' SetAssignedUser stores its argument here. Both version checks in GetLicenseValue compare
    ''' this value with one payload entry.
    ''' </summary>
    Private _localversion As String
    ''' <summary>
    ''' The date at which the license expires.
    ''' </summary>
    Private _expirationdate As Date
    ''' <summary>
    ''' URL of the REST Api
    ''' </summary>
    Private Shared restApiUrl As String = StringTable.CachedText365()
#End Region
#Region "Methods"
    ''' <summary>
    ''' Initializes the class.
    ''' </summary>
    Public Sub New(ByVal c As ConfToken)
        ' Clearing the fields first means that an empty table leaves them Nothing, which the
        ' validation branches treat as having no license.
        _key = Nothing
        _filter = Nothing
        _licensing = Nothing
        _localversion = Nothing
        ' Nothing assigned to a Date gives its default value, the minimum date, not a null.
        _expirationdate = Nothing

        _conf = c
        _lm = New DataManager(StringTable.CachedText23(), False, Nothing)
        ' This must run before the key test below, because Licensing is what fills _key.
        Me.Licensing()

        ' Once a row exists, _key comes from ToString and a DBNull turns into an empty string. The
        ' key is then not Nothing, so the refresh runs even for an empty key.
        If _key IsNot Nothing Then
            Me.RefreshLicense()
        End If
    End Sub

    ''' <summary>
    ''' Reads the current license.
    ''' </summary>
    Private Sub Licensing()
        ' Only the first row is used. No row, or a Nothing table, leaves every field as it was.
        Dim table As DataTable = _lm.DataTable(StringTable.GetString666())
        If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
            Dim row As DataRow = table.Rows(0)
            ' ToString turns a DBNull column into an empty string, so after a successful read
            ' these fields are empty strings rather than Nothing.
            _key = row(StringTable.CachedText362()).ToString
            _filter = row(StringTable.GetString667()).ToString
            _licensing = row(StringTable.GetString668()).ToString
            _localversion = row(StringTable.GetString669()).ToString

            ' With an empty payload the date is not updated and keeps its previous value, which
            ' matters when this is called again after activation.
            If _licensing IsNot Nothing AndAlso _licensing.Length > 0 Then
                ' This method catches no exception from unprotecting or parsing. Such a failure
                ' propagates to the constructor or to whichever method reloaded the record.
                Dim dic As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringProtector.Unprotect(_licensing))
                If dic.ContainsKey(StringTable.GetString670()) Then
                    ' Newtonsoft turns ISO date strings in an untyped dictionary into Date values.
                    ' CDate accepts either that Date or a plain date string.
                    _expirationdate = CDate(dic.Item(StringTable.GetString670()))
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Recheck licensing.
    ''' </summary>
    Public Sub RefreshLicense()
        Try
            ' _download catches its own exceptions and returns False, and the result is ignored
            ' here. A failed refresh therefore leaves the fields unchanged without any log entry.
            ' The Catch covers only exceptions raised outside _download.
            Me._download()
        Catch ex As Exception
            Util.LogError(StringTable.GetString671() & ex.Message, StringTable.CachedText177())
        End Try
    End Sub
    ''' <summary>
    ''' Returns a value of the license.
    ''' </summary>
    ''' <param name="permission">value to return.</param>
    ''' <param name="resultCause">reason of the result.</param>
    Public Function GetLicenseValue(ByVal permission As String, Optional ByRef resultCause As String = Nothing) As Object
        ' Any uncaught exception, including a Nothing permission failing at ToLower, makes the
        ' whole call return Nothing. Callers that wrap the result in CBool get False in that case.
        Try
            ' Under Option Compare Text the = tests below already ignore case. An unmatched
            ' permission falls through every branch to the final Return Nothing.
            Dim p As String = permission.ToLower
            If (p = StringTable.GetString672()) Then
                'Has license?
                Dim result As Boolean = _key IsNot Nothing AndAlso _key.Length > 0
                ' resultCause is written only on failure. On success the caller's variable keeps
                ' whatever it held.
                If Not result Then resultCause = StringTable.CachedText56()
                Return result
            End If
            If (p = StringTable.GetString673()) Then 'Returns the license key.
                Return _key
            End If
            ' Returns whatever SetAssignedUser last stored, or the value loaded by Licensing.
            If (p = StringTable.GetString674()) Then 'Returns the name of the corresponding version.
                Return _localversion
            End If
            ' This is True in the state that the no-key server path produces: a payload saved in
            ' the filter column and no key.
            If (p = StringTable.GetString675()) Then
                'It has a filter but no key.
                Return (_key Is Nothing OrElse _key.Length = 0) AndAlso (_filter IsNot Nothing AndAlso _filter.Length > 0)
            End If
            If p = StringTable.GetString676() Then
                'The name of the license plan.
                Dim validation As String = StringTable.CachedText154()
                Dim afterValidation As String = Nothing
                ' The recursive validation result decides the outcome. The cause it reports is
                ' collected in afterValidation and then dropped. This pattern repeats in each
                ' branch below.
                If Not CBool(Me.GetLicenseValue(validation, afterValidation)) Then
                    Return StringTable.CachedText56()
                End If

                ' The stored number is cast without a range check. A number with no member, such
                ' as 44, makes Enum.GetName return Nothing, GetField then throws, and the outer
                ' Catch returns Nothing. A missing plan entry also throws, with the same result.
                Dim [cType] As LicensePlan = CType(CInt(JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringProtector.Unprotect(_licensing))(StringTable.GetString677())), LicensePlan)
                ' Relies on the DescriptionAttribute being the first custom attribute on the
                ' field. For example, a stored 4 gives Premium, whose description "3,Premium,1"
                ' splits so that element 1 is "Premium".
                Return CType([cType].GetType.GetField([Enum].GetName(GetType(LicensePlan), [cType])).GetCustomAttributes(False)(0), DescriptionAttribute).Description.Split(","c)(1)
            End If
            ' Three results are possible: 0 when validation fails, -1 when the payload has no
            ' limit entry, and otherwise the stored limit. The next two branches follow the same
            ' pattern for their own entries.
            If p = StringTable.GetString678() Then
                'The number of user links.
                Dim validation As String = StringTable.CachedText154()
                Dim afterValidation As String = Nothing
                If Not CBool(Me.GetLicenseValue(validation, afterValidation)) Then
                    Return 0
                End If

                ' The payload is decoded again rather than cached. A Nothing _licensing makes
                ' Unprotect or the parse fail, which the outer Catch turns into Nothing.
                Dim dic As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringProtector.Unprotect(_licensing))
                If dic.ContainsKey(StringTable.CachedText370()) Then
                    Return CInt(dic.Item(StringTable.CachedText370()))
                Else
                    Return -1
                End If
            End If
            If p = StringTable.GetString679() Then
                'The number of pseudo users.
                Dim validation As String = StringTable.CachedText154()
                Dim afterValidation As String = Nothing
                If Not CBool(Me.GetLicenseValue(validation, afterValidation)) Then
                    Return 0
                End If

                Dim dic As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringProtector.Unprotect(_licensing))
                If dic.ContainsKey(StringTable.GetString680()) Then
                    Return CInt(dic.Item(StringTable.GetString680()))
                Else
                    Return -1
                End If
            End If
            If p = StringTable.GetString681() Then
                'The number of links to objects.
                Dim validation As String = StringTable.CachedText154()
                Dim afterValidation As String = Nothing
                If Not CBool(Me.GetLicenseValue(validation, afterValidation)) Then
                    Return 0
                End If

                Dim dic As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringProtector.Unprotect(_licensing))
                If dic.ContainsKey(StringTable.GetString682()) Then
                    Return CInt(dic.Item(StringTable.GetString682()))
                Else
                    Return -1
                End If
            End If
            ' Falls back to Evaluation when validation fails. A payload without the model entry
            ' makes the indexer throw KeyNotFoundException, and the call returns Nothing.
            If p = StringTable.GetString683() Then
                'License model
                Dim validation As String = StringTable.CachedText154()
                Dim afterValidation As String = Nothing
                If Not CBool(Me.GetLicenseValue(validation, afterValidation)) Then
                    Return LicenseModel.Evaluation
                End If

                ' The integer is cast directly, so a value outside 2 to 5 yields an undefined
                ' LicenseModel instead of an error.
                Return CType(CInt(JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringProtector.Unprotect(_licensing))(StringTable.CachedText371())), LicenseModel)
            End If
            If p = StringTable.GetString684() Then
                'License model description
                Dim validation As String = StringTable.CachedText154()
                Dim afterValidation As String = Nothing
                If Not CBool(Me.GetLicenseValue(validation, afterValidation)) Then
                    Return StringTable.CachedText56()
                End If

                ' A missing model entry still escapes to the outer Catch. Only the reflection
                ' lookup below has its own fallback.
                Dim dd As LicenseModel = CType(CInt(JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringProtector.Unprotect(_licensing))(StringTable.CachedText371())), LicenseModel)
                Dim v As String = StringTable.CachedText56()
                Try
                    ' For example, a stored 3 gives PerUsers and the text "Per users". An
                    ' undefined number makes GetField fail, and the Catch substitutes the fallback
                    ' text.
                    v = CType(dd.GetType.GetField([Enum].GetName(GetType(LicenseModel), dd)).GetCustomAttributes(False)(0), DescriptionAttribute).Description
                Catch ex As Exception
                    v = StringTable.CachedText56()
                End Try

                Return v
            End If
            If p = StringTable.GetString685() Then
                'The expiration date.
                Dim validation As String = StringTable.CachedText154()
                Dim afterValidation As String = Nothing
                If Not CBool(Me.GetLicenseValue(validation, afterValidation)) Then
                    ' Nothing is returned both for a failed validation and for a payload without
                    ' the date. Callers cannot tell the two apart from the result.
                    Return Nothing
                End If

                Dim dic As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringProtector.Unprotect(_licensing))
                If dic.ContainsKey(StringTable.CachedText373()) Then
                    Return CDate(dic.Item(StringTable.CachedText373()))
                Else
                    Return Nothing
                End If
            End If
            ' Returns True only when today falls after the CachedText373 date and on or before the
            ' GetString670 date. For example, with the first date ten days ago and the second five
            ' days ahead, the result is True. If the first date is still ahead, the final Return
            ' False applies.
            If p = StringTable.GetString686() Then
                Dim validation As String = StringTable.CachedText154()
                Dim afterValidation As String = Nothing
                If Not CBool(Me.GetLicenseValue(validation, afterValidation)) Then
                    Return False
                End If

                Dim dic As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringProtector.Unprotect(_licensing))
                ' Both dates are required. A payload that lacks either of them gives False before
                ' any comparison.
                If Not dic.ContainsKey(StringTable.GetString670()) OrElse Not dic.ContainsKey(StringTable.CachedText373()) Then
                    Return False
                End If

                'NOTA: "Hoy" debe estar dentro del intérvalo de validez de la solicitud
                If dic.ContainsKey(StringTable.CachedText373()) Then
                    ' Date.Now.Date is midnight today, so a CachedText373 date equal to today has
                    ' not yet passed and the branch returns False.
                    If Date.Now.Date > CDate(dic.Item(StringTable.CachedText373())) Then
                        If dic.ContainsKey(StringTable.GetString670()) AndAlso CDate(dic.Item(StringTable.CachedText373())) > CDate(dic.Item(StringTable.GetString670())) Then Return False
                        If dic.ContainsKey(StringTable.GetString670()) Then
                            If Date.Now.Date <= CDate(dic.Item(StringTable.GetString670())) Then Return True
                        End If
                        Return False
                    End If
                End If
                Return False
            End If
            If p = StringTable.GetString687() Then
                Try
                    'If the selected version is the same.
                    If _localversion Is Nothing OrElse _localversion.Length = 0 Then Return False
                    ' Any decode failure or missing entry is caught here and gives False rather
                    ' than Nothing.
                    Dim dic2 As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringProtector.Unprotect(_licensing))
                    ' Object.Equals on the parsed string compares ordinally and is case-sensitive.
                    ' The version check in the full access branch uses <>, which ignores case
                    ' under Option Compare Text.
                    Return dic2.Item(StringTable.CachedText368()) IsNot Nothing AndAlso dic2.Item(StringTable.CachedText368()).Equals(_localversion)
                Catch ex As Exception
                    Return False
                End Try
            End If
            ' Fails closed: a failed validation or any exception returns True, meaning the limit
            ' counts as reached.
            If p = StringTable.GetString688() Then
                'True if the number of user links is reached.
                Try
                    Dim validation As String = StringTable.CachedText154()
                    Dim afterValidation As String = Nothing
                    If Not CBool(Me.GetLicenseValue(validation, afterValidation)) Then
                        Return True 'Not validation = not access
                    End If

                    Dim dic2 As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringProtector.Unprotect(_licensing))
                    ' A missing limit, or a limit of 0 or less, counts as unlimited and returns
                    ' False.
                    If dic2.ContainsKey(StringTable.CachedText370()) Then
                        If CInt(dic2.Item(StringTable.CachedText370())) > 0 Then
                            Dim numberreal As Integer = Integer.MaxValue
                            ' Model 2 (Evaluation) takes its count from one DataManager value and
                            ' every other model from a different one. A missing model entry
                            ' throws, which the Catch turns into True.
                            If CInt(dic2.Item(StringTable.CachedText371())) = 2 Then
                                numberreal = CInt(_lm.GetValue(StringTable.GetString689()))
                            Else
                                numberreal = CInt(_lm.GetValue(StringTable.GetString690()))
                            End If
                            ' Uses >=, so reaching the limit counts. With a limit of 5 and a count
                            ' of 5 this returns True. The full access check uses > and still
                            ' passes at 5.
                            Return numberreal >= CInt(dic2.Item(StringTable.CachedText370()))
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Catch ex As Exception
                    Return True
                End Try
            End If
            ' Like the branch above, this fails closed. Here the comparison is strict: with a
            ' limit of 3, a count of 3 gives False and a count of 4 gives True.
            If p = StringTable.GetString691() Then
                'True if the number of pseudo users is exceeded.
                Try
                    Dim validation As String = StringTable.CachedText154()
                    Dim afterValidation As String = Nothing
                    If Not CBool(Me.GetLicenseValue(validation, afterValidation)) Then
                        Return True 'Not validation = not access
                    End If

                    Dim dic2 As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringProtector.Unprotect(_licensing))
                    If dic2.ContainsKey(StringTable.GetString680()) Then
                        ' The count is read before the limit is tested, so a failing count query
                        ' gives True even when the limit is 0.
                        Dim numberreal As Integer = CInt(_lm.GetValue(StringTable.GetString692()))
                        Return CInt(dic2.Item(StringTable.GetString680())) > 0 AndAlso numberreal > CInt(dic2.Item(StringTable.GetString680()))
                    Else
                        Return False
                    End If

                Catch ex As Exception
                    Return True
                End Try
            End If
            ' Same rules as the pseudo-user branch, applied to the object-link entry and its own
            ' count.
            If p = StringTable.GetString693() Then
                'True if the number of object links is exceeded.
                Try
                    Dim validation As String = StringTable.CachedText154()
                    Dim afterValidation As String = Nothing
                    If Not CBool(Me.GetLicenseValue(validation, afterValidation)) Then
                        Return True 'Not validation = not access
                    End If

                    Dim dic2 As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringProtector.Unprotect(_licensing))
                    If dic2.ContainsKey(StringTable.GetString682()) Then
                        Dim numberreal As Integer = CInt(_lm.GetValue(StringTable.GetString694()))
                        Return CInt(dic2.Item(StringTable.GetString682())) > 0 AndAlso numberreal > CInt(dic2.Item(StringTable.GetString682()))
                    Else
                        Return False
                    End If

                Catch ex As Exception
                    Return True
                End Try
            End If
            ' Runs the checks in a fixed order. The validation result, a blank payload, an
            ' unreadable payload and the payload's GetString701 flag each return False at once.
            ' The date window stops the check only when it is exceeded. The machine, domain,
            ' server, database, setting, limit and version checks never return early: each one
            ' clears validMachine and overwrites resultCause, so every check runs and the last
            ' failing one supplies the cause.
            If p = StringTable.GetString695() Then
                'Checks access for the current version and environment.
                Try
                    Dim validation As String = StringTable.CachedText154()
                    Dim afterValidation As String = Nothing
                    If Not CBool(Me.GetLicenseValue(validation, afterValidation)) Then
                        resultCause = StringTable.GetString696()
                        Return False
                    End If

                    If Util.IsBlank(_licensing) Then
                        resultCause = StringTable.GetString697()
                        Return False
                    End If

                    Dim dic As Dictionary(Of String, Object)

                    Try
                        dic = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringProtector.Unprotect(_licensing))
                    Catch ex As Exception
                        ' Each stage wraps its failure in an exception with its own message. The
                        ' outer handler then logs and reports which stage failed.
                        Throw New Exception(StringTable.GetString698(), ex)
                    End Try

                    Dim server As SqlClient.SqlConnectionStringBuilder

                    Try
                        ' DeserializeObject returns Nothing for a payload whose JSON is the
                        ' literal null.
                        If dic Is Nothing Then
                            resultCause = StringTable.GetString699()
                            Return False
                        End If
                        ' DataSource and InitialCatalog from this builder are compared below with
                        ' the server and database entries of the payload.
                        server = New SqlClient.SqlConnectionStringBuilder(_conf.ConfConnString)
                    Catch ex As Exception
                        Throw New Exception(StringTable.GetString700(), ex)
                    End Try

                    Try
                        ' The payload must contain this entry. A missing entry throws and makes
                        ' the whole check False, and a True value rejects it before any machine
                        ' comparison.
                        If CBool(dic(StringTable.GetString701())) Then
                            resultCause = StringTable.GetString702()
                            Return False
                        End If
                    Catch ex As Exception
                        Throw New Exception(StringTable.GetString703(), ex)
                    End Try


                    Try
                        If dic.ContainsKey(StringTable.CachedText373()) Then
                            ' Rejection needs both conditions: today is after the CachedText373
                            ' date, and there is either no GetString670 date or Date.Now is past
                            ' it. Date.Now includes the time of day, so a GetString670 date stored
                            ' at midnight is passed from the start of that day, whereas the branch
                            ' at 360 still returns True on that day.
                            If Date.Now.Date > CDate(dic(StringTable.CachedText373())) Then
                                If Not dic.ContainsKey(StringTable.GetString670()) OrElse (dic.ContainsKey(StringTable.GetString670()) AndAlso Date.Now > CDate(dic(StringTable.GetString670()))) Then
                                    resultCause = StringTable.GetString441()
                                    Return False
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        Throw New Exception(StringTable.GetString704(), ex)
                    End Try


                    ' Accumulates the result of every check below. A True result needs every check
                    ' to pass.
                    Dim validMachine As Boolean = True

                    Try
                        ' The entry must exist, otherwise the indexer throws and the check fails.
                        ' An empty value skips the comparison. The <> comparison ignores case
                        ' under Option Compare Text.
                        If dic.Item(StringTable.GetString705()) IsNot Nothing AndAlso dic.Item(StringTable.GetString705()).ToString.Length > 0 AndAlso dic.Item(StringTable.GetString705()).ToString <> System.Environment.MachineName Then
                            resultCause = StringTable.GetString706()
                            validMachine = False
                        End If
                    Catch ex As Exception
                        Throw New Exception(StringTable.GetString707(), ex)
                    End Try


                    Try
                        ' GetDomainName returns its fallback text on a machine outside a domain. A
                        ' payload built on such a machine matches only where the lookup also
                        ' fails.
                        If dic.Item(StringTable.GetString708()) IsNot Nothing AndAlso dic.Item(StringTable.GetString708()).ToString.Length > 0 AndAlso dic.Item(StringTable.GetString708()).ToString <> GetDomainName() Then
                            resultCause = StringTable.GetString709()
                            validMachine = False
                        End If
                    Catch ex As Exception
                        Throw New Exception(StringTable.GetString710(), ex)
                    End Try


                    Try
                        ' The comparison is plain text, so the same server written another way,
                        ' apart from case, counts as a mismatch with the value recorded from the
                        ' DataManager's connection string when the payload was built.
                        If dic.Item(StringTable.GetString711()) IsNot Nothing AndAlso dic.Item(StringTable.GetString711()).ToString.Length > 0 AndAlso dic.Item(StringTable.GetString711()).ToString <> server.DataSource Then
                            resultCause = StringTable.GetString712()
                            validMachine = False
                        End If
                    Catch ex As Exception
                        Throw New Exception(StringTable.GetString713(), ex)
                    End Try

                    Try
                        If dic.Item(StringTable.GetString590()) IsNot Nothing AndAlso dic.Item(StringTable.GetString590()).ToString.Length > 0 AndAlso dic.Item(StringTable.GetString590()).ToString <> server.InitialCatalog Then
                            resultCause = StringTable.GetString714()
                            validMachine = False
                        End If
                    Catch ex As Exception
                        Throw New Exception(StringTable.GetString715(), ex)
                    End Try

                    Try
                        ' Applies only when the payload carries a non-empty setting value. A
                        ' missing setting and a different value both produce the same cause.
                        If dic.Item(StringTable.CachedText178()) IsNot Nothing AndAlso dic.Item(StringTable.CachedText178()).ToString.Length > 0 Then
                            If AppSettings(StringTable.CachedText178()) Is Nothing OrElse AppSettings(StringTable.CachedText178()).Value Is Nothing Then
                                resultCause = StringTable.GetString716()
                                validMachine = False
                            ElseIf CStr(dic.Item(StringTable.CachedText178())) <> AppSettings(StringTable.CachedText178()).Value Then
                                resultCause = StringTable.GetString716()
                                validMachine = False
                            End If
                        End If
                    Catch ex As Exception
                        Throw New Exception(StringTable.GetString717(), ex)
                    End Try


                    Try
                        ' Unlike the limit branch at 394, this comparison is strict. A count equal
                        ' to the limit passes here.
                        If dic.ContainsKey(StringTable.CachedText370()) AndAlso CInt(dic.Item(StringTable.CachedText370())) > 0 Then
                            Dim numberreal As Integer = Integer.MaxValue
                            If CInt(dic.Item(StringTable.CachedText371())) = 2 Then
                                numberreal = CInt(_lm.GetValue(StringTable.GetString689()))
                            Else
                                numberreal = CInt(_lm.GetValue(StringTable.GetString690()))

                            End If
                            If numberreal > CInt(dic.Item(StringTable.CachedText370())) Then
                                resultCause = StringTable.GetString718()
                                validMachine = False
                            End If
                        End If

                    Catch ex As Exception
                        Throw New Exception(StringTable.GetString719(), ex)
                    End Try


                    Try
                        ' Same strict rule as the pseudo-user branch at 423. A limit of 0 or less
                        ' means no limit.
                        If dic.ContainsKey(StringTable.GetString680()) Then
                            Dim numberreal As Integer = CInt(_lm.GetValue(StringTable.GetString692()))
                            If CInt(dic.Item(StringTable.GetString680())) > 0 AndAlso numberreal > CInt(dic.Item(StringTable.GetString680())) Then
                                resultCause = StringTable.GetString720()
                                validMachine = False
                            End If
                        End If
                    Catch ex As Exception
                        Throw New Exception(StringTable.GetString721(), ex)
                    End Try


                    Try
                        ' Same strict rule for object links, with its own count.
                        If dic.ContainsKey(StringTable.GetString682()) Then
                            Dim numberreal As Integer = CInt(_lm.GetValue(StringTable.GetString694()))
                            If CInt(dic.Item(StringTable.GetString682())) > 0 AndAlso numberreal > CInt(dic.Item(StringTable.GetString682())) Then
                                resultCause = StringTable.GetString722()
                                validMachine = False
                            End If
                        End If
                    Catch ex As Exception
                        Throw New Exception(StringTable.GetString723(), ex)
                    End Try


                    Try
                        ' An empty _localversion skips this check, while the payload entry must
                        ' exist or the indexer throws. This comparison ignores case, unlike the
                        ' Equals test at 389.
                        If _localversion IsNot Nothing AndAlso _localversion.Length > 0 AndAlso _localversion <> dic(StringTable.CachedText368()).ToString Then
                            resultCause = StringTable.GetString724()
                            validMachine = False
                        End If
                    Catch ex As Exception
                        Throw New Exception(StringTable.GetString725(), ex)
                    End Try


                    Return validMachine
                Catch ex As Exception
                    Try
                        ' Starts from a default log context and uses the application setting in
                        ' its place when the setting can be read. Logging errors are swallowed so
                        ' that a result is still returned.
                        Dim helpString As String = StringTable.CachedText177()
                        Try
                            helpString = AppSettings(StringTable.CachedText178()).Value
                        Catch ex2 As Exception
                        End Try
                        Util.LogError(StringTable.GetString726() & ex.Message, helpString)
                    Catch

                    End Try

                    'BdD problem
                    If ex.Message.ToString.ToLower.Contains(StringTable.GetString727()) Then
                        resultCause = StringTable.CachedText56()
                        Return True
                    End If

                    resultCause = StringTable.GetString726() & ex.Message
                    ' When a payload exists, the cause also carries the protected payload text
                    ' between two fixed strings.
                    If Not Util.IsBlank(_licensing) Then resultCause = resultCause & StringTable.GetString728() & _licensing & StringTable.GetString729()
                    Return False
                End Try
            End If
            ' Unlike most branches, this one skips validation and returns the raw entry. For a
            ' JSON array that entry is the JArray that Newtonsoft produces for untyped values.
            If p = StringTable.GetString730() Then
                Dim dic As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringProtector.Unprotect(_licensing))
                If dic.ContainsKey(StringTable.GetString731()) Then
                    Return dic.Item(StringTable.GetString731())
                Else
                    Return Nothing
                End If
            End If

            ' Each element must be a JObject. An element is included only when its GetString701
            ' flag is false, its GetString732 date is not after midnight today, and its
            ' CachedText373 date is today or later. Not binds more loosely than the comparisons,
            ' and And binds before AndAlso, so the tests group accordingly.
            If p = StringTable.CachedText385() Then
                Dim dic As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringProtector.Unprotect(_licensing))
                If dic.ContainsKey(StringTable.GetString731()) AndAlso dic.Item(StringTable.GetString731()) IsNot Nothing Then
                    Dim r As New List(Of String)
                    For Each item As JObject In CType(dic.Item(StringTable.GetString731()), JArray)
                        ' A start date later today than midnight counts as being after today and
                        ' excludes the element. A missing field in any element makes the call
                        ' return Nothing.
                        If Not CBool(item.Item(StringTable.GetString701())) AndAlso Not CDate(item.Item(StringTable.GetString732())) > Now.Date And CDate(item.Item(StringTable.CachedText373())) >= Now.Date Then
                            r.Add(item.Item(StringTable.GetString733()).ToString)
                        End If
                    Next
                    ' Returns an empty list when no element qualifies. Nothing is returned when
                    ' the entry is absent or null.
                    Return r
                Else
                    Return Nothing
                End If
            End If
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Creates a new license request.
    ''' </summary>
    ''' <param name="datamanager">active datamanager.</param>
    ''' <param name="license">license model.</param>
    ''' <param name="version">license plan.</param>
    ''' <param name="numberreal">number of users associated.</param>
    ''' <param name="incaseoftradial">additional flag of the request.</param>
    ''' <param name="additionalInformation">additional information.</param>
    ''' <param name="source">path used to detect the product edition.</param>
    Public Shared Function BuildActivationPayload(ByVal datamanager As DataManager, ByVal license As LicenseModel, ByVal version As LicensePlan, ByVal numberreal As Integer, ByVal incaseoftradial As Boolean, ByVal additionalInformation As Dictionary(Of String, Object), ByVal source As String) As String
        ' Any failure, such as an unparsable connection string or a missing application setting,
        ' returns the fallback string instead of throwing. Callers then send that string on as if
        ' it were a payload.
        Try
            Dim server As New SqlClient.SqlConnectionStringBuilder(datamanager.ConnectString)
            ' The machine, domain, server, database and setting entries are stored under the same
            ' keys that the full access check in GetLicenseValue compares with the running
            ' environment. Now records the creation time, with time of day, under the key that the
            ' list query treats as a start date.
            Dim newfile As String = StringProtector.Protect(JsonConvert.SerializeObject(New Dictionary(Of String, Object) From {{StringTable.CachedText371(), license}, {StringTable.GetString734(), GetLicenseTrace(source)}, {StringTable.GetString735(), ClientType.Alternate}, {StringTable.GetString677(), version}, {StringTable.GetString732(), Now}, {StringTable.GetString705(), System.Environment.MachineName}, {StringTable.GetString708(), GetDomainName()}, {StringTable.GetString711(), server.DataSource}, {StringTable.GetString590(), server.InitialCatalog}, {StringTable.CachedText178(), AppSettings(StringTable.CachedText178()).Value}, {StringTable.GetString736(), System.Reflection.Assembly.GetExecutingAssembly().GetName.Version.ToString}, {StringTable.CachedText370(), numberreal}, {StringTable.GetString737(), incaseoftradial}, {StringTable.GetString738(), additionalInformation}}))
            Return newfile
        Catch ex As Exception
            Return StringTable.CachedText56()
        End Try
    End Function

    ''' <summary>
    ''' Tests the marker files in this order and returns the first match, so reordering the checks
    ''' changes the result when several files exist. The path is joined by plain concatenation with
    ''' no separator added. Unknown is returned when none of the files exists.
    ''' </summary>
    Private Shared Function GetLicenseTrace(ByVal path As String) As ProductEdition
        If System.IO.File.Exists(path & StringTable.GetString739()) Then
            Return ProductEdition.Variant3
        ElseIf System.IO.File.Exists(path & StringTable.GetString740()) Then
            Return ProductEdition.Variant2
        ElseIf System.IO.File.Exists(path & StringTable.GetString741()) Then
            Return ProductEdition.Variant12
        ElseIf System.IO.File.Exists(path & StringTable.GetString742()) Then
            Return ProductEdition.Variant9
        ElseIf System.IO.File.Exists(path & StringTable.GetString743()) Then
            Return ProductEdition.Variant11
        ElseIf System.IO.File.Exists(path & StringTable.GetString744()) Then
            Return ProductEdition.Variant17
        ElseIf System.IO.File.Exists(path & StringTable.GetString745()) Then
            Return ProductEdition.Variant5
        ElseIf System.IO.File.Exists(path & StringTable.GetString746()) Then
            Return ProductEdition.Variant4
        ElseIf System.IO.File.Exists(path & StringTable.GetString747()) Then
            Return ProductEdition.Variant6
        ElseIf System.IO.File.Exists(path & StringTable.GetString748()) Then
            Return ProductEdition.Variant7
        ElseIf System.IO.File.Exists(path & StringTable.GetString749()) OrElse System.IO.File.Exists(path & StringTable.GetString750()) OrElse System.IO.File.Exists(path & StringTable.GetString751()) Then
            Return ProductEdition.Variant8
        ElseIf System.IO.File.Exists(path & StringTable.GetString752()) Then
            Return ProductEdition.Variant16
        ElseIf System.IO.File.Exists(path & StringTable.GetString753()) Then
            Return ProductEdition.Variant10
        ElseIf System.IO.File.Exists(path & StringTable.GetString754()) Then
            Return ProductEdition.Variant15
        ElseIf System.IO.File.Exists(path & StringTable.GetString755()) Then
            Return ProductEdition.Variant13
        ElseIf System.IO.File.Exists(path & StringTable.GetString756()) Then
            Return ProductEdition.Variant14
        ElseIf System.IO.File.Exists(path & StringTable.GetString757()) Then
            Return ProductEdition.Variant1
        End If
        Return ProductEdition.Unknown
    End Function
    ''' <summary>
    ''' Returns the domain name of the domain to which the computer belongs.
    ''' </summary>
    Private Shared Function GetDomainName() As String
        Try
            ' Domain.GetComputerDomain throws when the computer is not joined to a domain, and
            ' that case returns the fallback text below.
            Return System.DirectoryServices.ActiveDirectory.Domain.GetComputerDomain.Name
        Catch ex As Exception
            Return StringTable.GetString758()
        End Try
    End Function
    ''' <summary>
    ''' Sends an evaluation request and stores the result.
    ''' </summary>
    ''' <param name="DM">active datamanager.</param>
    ''' <param name="licensing">path used to detect the product edition.</param>
    Public Shared Sub SubmitLicenseReport(ByVal DM As DataManager, ByVal licensing As String)
        Try
            Dim a As New Dictionary(Of String, Object)
            ' Builds an Evaluation request with a count of 3, the flag off and empty additional
            ' information. The licensing argument is the path used only for edition detection.
            Dim l As String = BuildActivationPayload(DM, LicenseModel.Evaluation, LicensePlan.Evaluation, 3, False, a, licensing)
            ' The payload is passed ByRef, and SendClientRequestToValidate replaces it with the
            ' server's protected reply. The string saved below is therefore the server's version,
            ' not the one built above.
            Dim dic As Dictionary(Of String, Object) = SendClientRequestToValidate(l)
            If dic IsNot Nothing Then
                Dim b As New BaseCollection

                ' The indexer throws when the reply lacks this entry, and the error is logged
                ' below. A present key stores the reply as the license. Otherwise the reply goes
                ' into the filter column, which Licensing reads into _filter.
                If dic(StringTable.CachedText362()) IsNot Nothing Then
                    b.Add(StringTable.GetString759(), dic.Item(StringTable.GetString759()))
                    b.Add(StringTable.CachedText362(), dic.Item(StringTable.CachedText362()))
                    b.Add(StringTable.GetString668(), l)
                    DM.ExecuteStored(StringTable.GetString760(), b)
                Else
                    b.Add(StringTable.GetString759(), dic.Item(StringTable.GetString759()))
                    b.Add(StringTable.GetString667(), l)
                    DM.ExecuteStored(StringTable.GetString761(), b)
                End If
            End If
        Catch ex As Exception
            ' Errors are logged and not rethrown, so callers get no signal that the report failed.
            Util.LogError(StringTable.GetString762() & ex.Message, StringTable.CachedText177())
        End Try
    End Sub
    ''' <summary>
    ''' Activates a license. Only an administrator can modify it.
    ''' </summary>
    ''' <param name="l">license to activate.</param>
    Public Function ActivateLicense(ByVal l As String) As Boolean
        Try
            ' A non-administrator gets False without an exception.
            If Not _conf.UserSecurity.IsAdministrator Then Return False

            Dim json As Dictionary(Of String, Object) = Nothing

            Try
                json = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringProtector.Unprotect(l))
            Catch ex As Exception
                ' The outer Catch wraps this again, so the caller sees the GetString764 prefix
                ' followed by this message, and the original exception is lost.
                Throw New InvalidOperationException(StringTable.GetString392())
            End Try

            _key = json.Item(StringTable.CachedText362()).ToString
            ' The fields are set before the check because the full access branch reads the payload
            ' from them.
            _licensing = l
            Dim r As String = Nothing
            If Not CBool(Me.GetLicenseValue(StringTable.CachedText155(), r)) Then
                ' A rejected payload leaves both fields Nothing rather than their earlier values,
                ' until Licensing runs again.
                _key = Nothing
                _licensing = Nothing
                Throw New InvalidOperationException(StringTable.GetString763() & r)
            End If

            Dim b As New BaseCollection
            b.Add(StringTable.GetString759(), json.Item(StringTable.GetString759()))
            b.Add(StringTable.CachedText362(), json.Item(StringTable.CachedText362()))
            b.Add(StringTable.GetString668(), l)
            ' Licensing reloads only on success. When the stored procedure returns False, the
            ' fields keep the new payload while the stored row keeps the old one.
            Dim result As Boolean = _lm.ExecuteStored(StringTable.GetString760(), b)
            If result Then
                Licensing()
            End If
            Return result
        Catch ex As Exception
            ' Every failure, including the intentional ones above, reaches the caller as an
            ' InvalidOperationException that carries only the message text.
            Throw New InvalidOperationException(StringTable.GetString764() & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Validates and replaces the current license. Only an administrator can modify it.
    ''' </summary>
    ''' <param name="l">license to update.</param>
    ''' <param name="e">error that could occur when updating.</param>
    Public Function ReplaceLicense(ByVal l As String, ByRef e As String) As Boolean
        Try
            If Not _conf.UserSecurity.IsAdministrator Then
                ' Unlike the other administrator checks, this one reports its cause through e.
                e = StringTable.GetString765()
                Return False
            End If

            ' The local l is replaced with the server's reply through the ByRef parameter, so the
            ' reply is what gets stored. No local access check runs before storing.
            Dim dic As Dictionary(Of String, Object) = SendClientRequestToValidate(l)
            If dic IsNot Nothing Then
                Dim b As New BaseCollection

                If dic(StringTable.CachedText362()) IsNot Nothing Then
                    b.Add(StringTable.GetString759(), dic.Item(StringTable.GetString759()))
                    b.Add(StringTable.CachedText362(), dic.Item(StringTable.CachedText362()))
                    b.Add(StringTable.GetString668(), l)
                    Dim result As Boolean = _lm.ExecuteStored(StringTable.GetString760(), b)
                    ' The record is reloaded whatever the stored procedure returned, unlike in
                    ' ActivateLicense.
                    Licensing()
                    Return result
                Else
                    b.Add(StringTable.GetString759(), dic.Item(StringTable.GetString759()))
                    b.Add(StringTable.GetString667(), l)
                    Dim result As Boolean = _lm.ExecuteStored(StringTable.GetString761(), b)
                    Licensing()
                    Return result
                End If
            Else
                ' A reply that decodes to Nothing gives False and leaves e unchanged.
                Return False
            End If
        Catch ex As Exception
            ' For a server rejection, e holds the response body that SendClientRequestToValidate
            ' put into its exception.
            e = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Updates the assigned user. Only an administrator can modify it.
    ''' </summary>
    ''' <param name="assignedUser">value to assign.</param>
    ''' <param name="e">error that could occur when updating.</param>
    Public Function SetAssignedUser(ByVal assignedUser As String, ByRef e As String) As Boolean
        Try
            If Not _conf.UserSecurity.IsAdministrator Then Return False
            ' The new value is applied tentatively because the full access check compares
            ' _localversion with the payload's version entry. It is restored if that check fails.
            Dim old As String = _localversion
            _localversion = assignedUser
            Dim error0 As String = Nothing
            If Not CBool(Me.GetLicenseValue(StringTable.CachedText155(), error0)) Then
                _localversion = old
                Throw New InvalidOperationException(error0)
            End If

            Dim b As New BaseCollection
            b.Add(StringTable.CachedText362(), _key)
            b.Add(StringTable.CachedText368(), assignedUser)
            _lm.ExecuteStored(StringTable.GetString766(), b)
            ' Failure is detected through _lm.LastException, not the return value of
            ' ExecuteStored. When it is set, the error ends up in e and _localversion keeps the
            ' new value.
            If _lm.LastException IsNot Nothing Then
                Throw _lm.LastException
            End If

            _localversion = assignedUser
            Try
                ' RefreshLicense already catches its own errors. Once the row is written, this
                ' method returns True whatever the refresh does.
                Me.RefreshLicense()
            Catch ex As Exception
            End Try

            Return True
        Catch ex As Exception
            e = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Registers a contact.
    ''' </summary>
    Public Function RegisterContact(ByVal companytin As String, ByVal companyname As String, ByVal clientname As String, ByVal profilelink As String, ByRef e As String) As Boolean
        Try
            ' A non-administrator gets False and e is left unchanged.
            If Not _conf.UserSecurity.IsAdministrator Then Return False
            Dim dic As New Dictionary(Of String, Object)
            dic.Item(StringTable.CachedText171()) = companytin
            dic.Item(StringTable.CachedText63()) = companyname
            dic.Item(StringTable.CachedText382()) = clientname
            dic.Item(StringTable.CachedText186()) = profilelink

            Dim b As New Dictionary(Of String, Object)
            ' The nested contact data goes under the same key that BuildActivationPayload uses for
            ' additional information.
            b.Item(StringTable.GetString738()) = dic
            Dim result As Object = _lm.GetValue(StringTable.GetString767())
            If result IsNot Nothing AndAlso result.ToString.Length > 0 Then
                ' This value is added only when the DataManager returns non-empty text.
                ' ActivateLicense and the server replies store a value under the same key.
                b.Item(StringTable.GetString759()) = result.ToString
            End If
            ' PostContact throws for any status other than OK, and the message ends up in e.
            Return PostContact(b)
        Catch ex As Exception
            e = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Registers a user of the license.
    ''' </summary>
    ''' <param name="companyName">Name of the company assigned to the user to add.</param>
    ''' <param name="clientName">user name to add.</param>
    Public Function SubmitRegistration(ByVal companyName As String, ByVal clientName As String) As Boolean
        Try
            If Not _conf.UserSecurity.IsAdministrator Then Return False
            Dim dic As New Dictionary(Of String, Object)
            Dim init As New Dictionary(Of String, Object)
            init.Add(StringTable.CachedText171(), companyName)
            init.Add(StringTable.CachedText63(), clientName)
            dic.Item(StringTable.GetString738()) = init
            ' _key may be Nothing or empty. No check prevents a registration without a license
            ' key.
            dic.Item(StringTable.CachedText362()) = _key
            Return Me.PostRegistration(dic)
        Catch ex As Exception
            ' Unlike RegisterContact, this method passes exceptions on to the caller.
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Sends a registration to the licensing server.
    ''' </summary>
    ''' <param name="dic">Registration to send.</param>
    Private Function PostRegistration(ByVal dic As Dictionary(Of String, Object)) As Boolean
        Try
            ' A new client is created for each call, with restApiUrl as the base address. The
            ' request blocks on .Result until the response arrives.
            Dim client As New HttpClient() With {.BaseAddress = New Uri(restApiUrl)}
            client.DefaultRequestHeaders.Accept.Clear()
            client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue(StringTable.CachedText248()))

            Dim b As New Dictionary(Of String, Object)
            ' The registration is serialized, protected and placed under a single key in an outer
            ' JSON object. This is the same envelope used by the other requests here.
            b.Add(StringTable.GetString768(), StringProtector.Protect(JsonConvert.SerializeObject(dic)))

            Dim result As HttpResponseMessage = client.PostAsync(StringTable.GetString769(), New StringContent(JsonConvert.SerializeObject(b), Encoding.UTF8, StringTable.CachedText248())).Result
            ' Only 200 counts as success. Another 2xx status such as 201 or 204 throws with the
            ' response body as its message.
            If result.StatusCode <> HttpStatusCode.OK Then
                Throw New InvalidOperationException(result.Content.ReadAsStringAsync().Result)
            End If
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Sends a contact to the licensing server.
    ''' </summary>
    ''' <param name="dic">Contact to send.</param>
    Private Shared Function PostContact(ByVal dic As Dictionary(Of String, Object)) As Boolean
        Try
            Dim client As New HttpClient() With {.BaseAddress = New Uri(restApiUrl)}
            client.DefaultRequestHeaders.Accept.Clear()
            client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue(StringTable.CachedText248()))

            Dim b As New Dictionary(Of String, Object)
            b.Add(StringTable.GetString768(), StringProtector.Protect(JsonConvert.SerializeObject(dic)))

            ' Same envelope and rules as PostRegistration, posted to a different path. Only 200
            ' counts as success.
            Dim result As HttpResponseMessage = client.PostAsync(StringTable.GetString770(), New StringContent(JsonConvert.SerializeObject(b), Encoding.UTF8, StringTable.CachedText248())).Result
            If result.StatusCode <> HttpStatusCode.OK Then
                Throw New InvalidOperationException(result.Content.ReadAsStringAsync().Result)
            End If
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Sends and validates a request to the licensing server
    ''' </summary>
    ''' <param name="encoded">request to send.</param>
    Private Shared Function SendClientRequestToValidate(ByRef encoded As String) As Dictionary(Of String, Object)
        Try
            Dim client As New HttpClient() With {.BaseAddress = New Uri(restApiUrl)}
            client.DefaultRequestHeaders.Accept.Clear()
            client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue(StringTable.CachedText248()))

            Dim dic As New Dictionary(Of String, Object)
            ' Unlike PostRegistration and PostContact, the string is sent as is, so the caller
            ' must already have protected it.
            dic.Add(StringTable.GetString768(), encoded)
            Dim result As HttpResponseMessage = client.PostAsync(StringTable.GetString771(), New StringContent(JsonConvert.SerializeObject(dic), Encoding.UTF8, StringTable.CachedText248())).Result

            ' Any 2xx status counts as success here, unlike the contact and registration posts.
            ' The failure message is the response body.
            If Not result.IsSuccessStatusCode Then
                Throw New InvalidOperationException(result.Content.ReadAsStringAsync().Result)
            End If
            result.EnsureSuccessStatusCode()
            Dim json As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(result.Content.ReadAsStringAsync().Result)
            ' The server's protected reply is written back to the caller's variable before
            ' decoding. A reply without this key throws KeyNotFoundException to the caller.
            encoded = CStr(json.Item(StringTable.GetString768()))
            Return JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringProtector.Unprotect(encoded))
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Update the license from the current version of the client
    ''' </summary>
    Private Function _download() As Boolean
        Try
            Dim client As New HttpClient() With {.BaseAddress = New Uri(restApiUrl)}
            client.DefaultRequestHeaders.Accept.Clear()
            client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue(StringTable.CachedText248()))

            Dim dic As New Dictionary(Of String, Object)
            ' The current payload is sent unchanged, even when it is empty.
            dic.Add(StringTable.GetString768(), _licensing)

            Dim result As HttpResponseMessage = client.PostAsync(StringTable.CachedString772(), New StringContent(JsonConvert.SerializeObject(dic), Encoding.UTF8, StringTable.CachedText248())).Result
            ' A non-2xx status throws HttpRequestException, which the Catch turns into False.
            result.EnsureSuccessStatusCode()
            Dim json As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(result.Content.ReadAsStringAsync().Result)
            Dim decoded As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(StringProtector.Unprotect(CStr(json.Item(StringTable.GetString768()))))

            Dim b As New BaseCollection
            b.Add(StringTable.GetString759(), decoded(StringTable.GetString759()))
            b.Add(StringTable.CachedText362(), decoded(StringTable.CachedText362()))
            ' The server's protected string, not the decoded dictionary, becomes the stored
            ' payload. The key and the GetString759 value are taken from the decoded reply.
            b.Add(StringTable.GetString668(), CStr(json.Item(StringTable.GetString768())))
            If _lm.ExecuteStored(StringTable.GetString760(), b) Then
                Licensing()
            End If
            ' Returns True even when the stored procedure reports failure. In that case Licensing
            ' is not called and the fields keep their old values.
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region
End Class
End Namespace
