Imports RestSharp
Imports Newtonsoft.Json
Imports System.Net
Imports OBRIVIA.Config
Imports OBRIVIA.Objects
Imports OBRIVIA.Processing
Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.General.Util
Imports OBRIVIA.Web
Imports OBRIVIA.Data
Imports OBRIVIA.OfficeResourceTypes
Imports OBRIVIA.Localization

''' <summary>
''' Wraps calls to an Office web API made with RestSharp, plus the token bookkeeping those calls
''' depend on. ReadToken returns a stored access token for a user and token type, or refreshes it
''' and saves the new one through a stored procedure. The contact and calendar methods call
''' ReadToken first, then send one GET or one batch POST carrying the token in a header, and pass
''' the raw response back through a ByRef parameter. Every public operation reports through the
''' shared ProcessHelper passed ByRef: it sets Success, LastException, JSCode or Data entries there
''' and returns the same Boolean as Success. GetConsent and AddRedirectURIs cover the setup steps
''' that must happen before ReadToken can find stored tokens; all API URLs pass through OfficeUrl,
''' and failed replies are turned into text by GetApiError.
''' </summary>
Public Class Office
    Private Const AppId As String = "00000000-0000-0000-0000-000000000000"
    ''' <summary>
    ''' Makes three calls in order, each run only when the one before returned HTTP 200: a form POST
    ''' whose JSON reply yields an access token, a GET of a resource using that token, and a PATCH
    ''' that writes back an extended list. If the GET body already contains AppFullPath plus the
    ''' shared suffix (compared case-insensitively), nothing is written and Success is True with a
    ''' translated warning. Entity is not read.
    ''' </summary>
    Public Shared Function AddRedirectURIs(ByVal Entity As EntityObject, ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        Dim tnsl As New Translator
        Try
            ' ReadToken reads these same three settings: cftfn is formatted into the token URL,
            ' while cfc and cfsn are sent as form fields.
            Dim cftfn As String = AppSettings(La.le.EL()).Value
            Dim cfc As String = AppSettings(La.le.El_()).Value
            Dim cfsn As String = AppSettings(La.le.EM()).Value
            Dim jd As Dictionary(Of String, Object)
            ' Keeps the default value until the first reply is found to contain the token key.
            Dim accessToken As String = La.le.i()
            Dim rqc As New RestClient(OfficeUrl(String.Format(La.le.Em_(), cftfn)))
            Dim rqar As New RestRequest(Method.POST)
            rqar.AddHeader(La.le.ba(), La.le.bB())
            rqar.AddParameter(La.le.Ci(), cfc)
            rqar.AddParameter(La.le.EN(), La.le.En_())
            rqar.AddParameter(La.le.CK_(), cfsn)
            rqar.AddParameter(La.le.Cj_(), La.le.EO_())
            ' RestSharp's Execute reports HTTP errors through the response instead of throwing, so
            ' the status is tested explicitly and non-200 replies are passed to GetApiError.
            Dim rp As IRestResponse = rqc.Execute(rqar)
            If rp.StatusCode = HttpStatusCode.OK Then
                ' jd is reused: it first holds the token reply and is then overwritten by the
                ' resource reply, whose nested list is changed in place below.
                jd = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(rp.Content)
                If jd.ContainsKey(La.le.Ck()) Then
                    accessToken = jd(La.le.Ck()).ToString()
                    Dim rq As New RestClient(OfficeUrl(String.Format(La.le.Eo(), La.le.EP_())))
                    Dim rqa As New RestRequest(Method.GET)
                    rqa.AddHeader(La.le.bf(), accessToken)
                    Dim rpa As IRestResponse = rq.Execute(rqa)
                    If rpa.StatusCode = HttpStatusCode.OK Then
                        jd = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(rpa.Content)
                        ' The check searches the raw body text, so the path counts as present if
                        ' it appears anywhere in the reply, not only inside the list that gets
                        ' patched.
                        If rpa.Content.IndexOf(Ret.ConfToken.AppFullPath + La.le.Ep(), StringComparison.CurrentCultureIgnoreCase) <> -1 Then
                            Ret.Success = True
                            Ret.WarningMessage = tnsl.Translate(La.le.EQ_())
                            Return True
                        Else
                            ' Newtonsoft turns nested values of a Dictionary(Of String, Object)
                            ' into JSON.NET tokens, so CallByName calls a method by name on that
                            ' nested token to append the path. ToString on the next line then
                            ' serializes the same changed token, which is why the append must come
                            ' first.
                            CallByName(jd(La.le.Eq())(La.le.ER()), La.le.Er_(), CallType.Method, Ret.ConfToken.AppFullPath + La.le.Ep())
                            Dim redirectUris As String = jd(La.le.Eq())(La.le.ER()).ToString()
                            Dim patchClient As New RestClient(OfficeUrl(String.Format(La.le.Eo(), La.le.EP_())))
                            Dim patchRequest As New RestRequest(Method.PATCH)
                            patchRequest.AddHeader(La.le.bf(), accessToken)
                            patchRequest.AddHeader(La.le.ba(), La.le.bk())
                            ' The serialized list is embedded as-is between two fixed fragments to
                            ' form the whole request body.
                            patchRequest.AddParameter(La.le.bk(), La.le.ES() + redirectUris + La.le.Es_(), ParameterType.RequestBody)
                            Dim patchResponse As IRestResponse = patchClient.Execute(patchRequest)
                            ' Both OK and NoContent count as a successful update.
                            If patchResponse.StatusCode = HttpStatusCode.OK OrElse patchResponse.StatusCode = HttpStatusCode.NoContent Then
                                Ret.Success = True
                                Return True
                            Else
                                Ret.Success = False
                                Ret.LastException = New LocalizedException(GetApiError(patchResponse))
                                Return False
                            End If
                        End If
                    Else
                        Ret.Success = False
                        Ret.LastException = New LocalizedException(GetApiError(rpa))
                        Return False
                    End If
                Else
                    ' This branch sets no exception, so Ret.LastException keeps whatever value it
                    ' held before the call.
                    Ret.Success = False
                    Return False
                End If
            Else
                Ret.Success = False
                Ret.LastException = New LocalizedException(GetApiError(rp))
                Return False
            End If
        Catch ex As Exception
            ' Any exception, from the network, JSON parsing or a missing key, is stored unchanged
            ' rather than wrapped in a LocalizedException.
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function
#Region "Contact"
    Public Shared Function GetConsent(ByVal Entity As EntityObject, ByRef Ret As ProcessManager.ProcessHelper, ByVal Service As String) As Boolean
        ' Sends a consent request only when ReadToken leaves accessToken blank; when a token is
        ' already stored, it returns True without any HTTP call. ReadToken's Boolean result is
        ' ignored here, because only the blank test decides. On HTTP 200 the final ResponseUri
        ' (after RestSharp follows redirects) is wrapped into Ret.JSCode for the caller to run.
        ' Entity is not read.
        Try
            Dim cftfn As String = AppSettings(La.le.EL()).Value
            Dim cfc As String = AppSettings(La.le.El_()).Value
            Dim stateID As String = RandomNumber().ToString()
            Dim accessToken As String = La.le.i()
            Dim errMsg As String = La.le.i()
            ReadToken(La.le.ET() + Service, Nothing, errMsg, accessToken, Ret.ConfToken)
            If IsBlank(accessToken) Then
                Dim consentUrl As String = La.le.Et_()
                ' A non-blank setting replaces the default URL, and its placeholder fragment is
                ' swapped for cftfn.
                If Not IsBlank(AppSettings(La.le.EU()).Value) Then
                    consentUrl = AppSettings(La.le.EU()).Value.Replace(La.le.Eu_(), cftfn)
                End If
                Dim rq As New RestClient(consentUrl) 'URL App
                Dim rqa As New RestRequest(Method.GET)
                rqa.AddParameter(La.le.Ci(), cfc)
                rqa.AddParameter(La.le.EV_(), La.le.bC())
                rqa.AddParameter(La.le.Ev(), Ret.ConfToken.AppFullPath + La.le.Ep())
                ' A Service matching neither value sends the request with no scope field at all.
                If Service = La.le.By() Then
                    rqa.AddParameter(La.le.EN(), La.le.EW_())
                ElseIf Service = La.le.Bz() Then
                    rqa.AddParameter(La.le.EN(), La.le.Ew())
                End If
                rqa.AddParameter(La.le.EX(), La.le.Ex_())
                rqa.AddParameter(La.le.EB_(), Service + La.le.EY_() + stateID)
                ' The path is logged before the request is sent; if the log write fails, LogError
                ' is called but the consent request still goes ahead.
                If Not WriteToLog(La.le.Ey(), Ret.ConfToken.AppFullPath + La.le.Ep(), La.le.EZ(), La.le.Ez_(), La.le.eA()) Then
                    LogError(La.le.e_a_(), AppSettings(La.le.e_B()).Value)
                End If
                AppSettings.Reload()
                Dim rp As IRestResponse = rq.Execute(rqa)
                If rp.StatusCode = HttpStatusCode.OK Then
                    Ret.JSCode = La.le.bE() + rp.ResponseUri.ToString() + La.le.b_e_()
                Else
                    Ret.Success = False
                    Ret.LastException = New ArgumentException(rp.ErrorMessage)
                    Return False
                End If
            End If
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function
#End Region
#Region "Contacts"
    'GET https://graph.microsoft.com/beta/me/contacts/$count
    Public Shared Function CountOfficeContacts(ByVal Entity As EntityObject, ByRef Ret As ProcessManager.ProcessHelper, Optional ByRef response As Object = Nothing, Optional ByVal userId As Object = Nothing) As Boolean
        ' Reads the contact-type token for userId (blank means the current user, as decided in
        ' ReadToken) and GETs a count endpoint. The full IRestResponse goes back through response,
        ' typed Object, so GetOfficeContacts reads its content late-bound by name. Entity is not
        ' read.
        Dim AccessToken As String = La.le.i()
        Dim OfficeErrorMessage As String = La.le.i()
        Try
            'Get AccessToken and RefreshToken
            Dim ReadResult As Boolean = ReadToken(La.le.eb(), userId, OfficeErrorMessage, AccessToken, Ret.ConfToken)
            'Read access token
            If ReadResult Then
                'Get Root Information
                Dim rq As New RestClient(OfficeUrl(String.Format(La.le.e_C())))
                Dim rqa As New RestRequest(Method.GET)
                rqa.AddHeader(La.le.bf(), AccessToken)
                ' The response is returned whatever its HTTP status; Success below only means the
                ' request was sent.
                response = rq.Execute(rqa)
                Dim rp As Object = CallByName(response, La.le.bJ(), CallType.Get)
            Else
                Ret.Success = False
                Ret.LastException = New LocalizedException(OfficeErrorMessage)
                Return False
            End If
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function
    Public Shared Function GetOfficeContacts(ByVal Entity As EntityObject, ByRef Ret As ProcessManager.ProcessHelper, Optional ByRef response As Object = Nothing, Optional ByVal userId As Object = Nothing, Optional ByVal skipNumber As Object = Nothing) As Boolean
        ' Asks CountOfficeContacts for the total, then, when the parsed count field is positive,
        ' fetches contacts in one GET with a page size of count + 1. The result goes into
        ' Ret.JSCode. CountOfficeContacts writes to the same Ret, and its return value is ignored
        ' here. When the count content is blank or its count field is zero or blank, JSCode
        ' instead carries the count reply's own content.
        Dim AccessToken As String = La.le.i()
        Dim OfficeErrorMessage As String = La.le.i()
        Dim count As Object = Nothing
        Try
            'Get AccessToken and RefreshToken
            Dim ReadResult As Boolean = ReadToken(La.le.eb(), userId, OfficeErrorMessage, AccessToken, Ret.ConfToken)
            'Read access token
            If ReadResult Then
                'Count Office Contacts
                CountOfficeContacts(Entity, Ret, count, userId)
                ' CallByName reads a property by name, so count changes from the whole response
                ' object into its content string.
                count = CallByName(count, La.le.bJ(), CallType.Get)
                If Not IsBlank(count) Then
                    'Deserialize Json response
                    Dim jsonCount As Object = JsonConvert.DeserializeObject(CStr(count))
                    'Count Page number Max = 999 for default size value which makes page number Max = 99900
                    Dim pageNumber As Object = If(Not IsBlank(jsonCount(La.le.ec())), jsonCount(La.le.ec()), 0)
                    ' pageNumber is an Object, so this comparison and the + 1 below use late
                    ' binding. For example, a count of 150 produces a route formatted with 151.
                    If pageNumber > 0 Then
                        Dim routeCa As String = La.le.i()
                        'First request Max page size value = 999
                        If Not IsBlank(skipNumber) Then
                            ' When skipNumber is given, a second template also formats in the
                            ' skip. For example, 150 contacts with skipNumber 200 formats 151 and
                            ' 200.
                            routeCa = String.Format(La.le.e_D(), pageNumber + 1, skipNumber)
                        Else
                            routeCa = String.Format(La.le.e_d_(), pageNumber + 1)
                        End If
                        Dim rqm As New RestClient(OfficeUrl(routeCa))
                        Dim rqama As New RestRequest(Method.GET)
                        rqama.AddHeader(La.le.bf(), AccessToken)
                        response = rqm.Execute(rqama)
                        count = CallByName(response, La.le.bJ(), CallType.Get)
                    End If
                End If
                ' SerializeObject on a string produces a quoted, escaped JSON string literal, so
                ' JSCode embeds the content as a string value rather than as a raw JSON object.
                Ret.JSCode = La.le.e_E() + JsonConvert.SerializeObject(count) + La.le.b_j_()
            Else
                Ret.Success = False
                Ret.LastException = New LocalizedException(OfficeErrorMessage)
                Return False
            End If
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function
    'Send Contact Collection (office api batch)
    'Note: The contacts collection argument must have less then 20 contacts otherwise Batch API of microsoft will generate an error
    'Paths 
    '=> Create a batch:  POST ----  'https://graph.microsoft.com/beta/$batch'
    '=> Create a contact: POST 'https://graph.microsoft.com/beta/me/contacts'
    '=> Update a contact: PATCH 'https://graph.microsoft.com/beta/me/contacts/id'
    Public Shared Function SendOfficeContacts(ByVal Contacts As List(Of Contact), ByRef Ret As ProcessManager.ProcessHelper, ByRef response As IRestResponse, Optional ByVal userId As Object = Nothing) As Boolean
        ' Turns the list into a single batch POST. Each contact becomes one entry with a 1-based
        ' id, a content-type header and the contact itself as body. A blank contact.id selects the
        ' creation URL and method bl; otherwise the item URL is formatted with the id and method
        ' e_G is used. Success is True once the request is sent, regardless of the HTTP status in
        ' response.
        Dim AccessToken As String = La.le.i()
        Dim OfficeErrorMessage As String = La.le.i()
        'Create contacts 
        Try
            'Get AccessToken and RefreshToken
            Dim ReadResult As Boolean = ReadToken(La.le.eb(), userId, OfficeErrorMessage, AccessToken, Ret.ConfToken)
            'Read access token
            If ReadResult Then
                'Serialize final user contacts collection
                Dim finalContacts As New List(Of OfficeRequestContact)
                Dim jSettings = New JsonSerializerSettings() With {.NullValueHandling = NullValueHandling.Ignore}
                'check contact collection
                If Contacts.Count = 0 Then
                    Throw New ArgumentException(La.le.ee())
                End If
                ' The input, the built entries, the settings, the batch object and the final JSON
                ' are all placed in Ret.Data under fixed keys, so a caller can inspect exactly
                ' what was sent.
                Ret.Data.Add(La.le.Ed(), Contacts)
                For Each contact In Contacts
                    Dim requestContact As New OfficeRequestContact
                    ' Entry ids come from List.IndexOf, which returns the first element equal to
                    ' the contact. So [A, B, C] gives "1", "2", "3", but if the same contact
                    ' appears twice, both entries get the earlier position's id.
                    requestContact.id = (Contacts.IndexOf(contact) + 1).ToString()
                    requestContact.url = CStr(IIf(IsBlank(contact.id), La.le.e_F(), String.Format(La.le.ef(), contact.id)))
                    requestContact.method = CStr(IIf(IsBlank(contact.id), La.le.bl(), La.le.e_G()))
                    requestContact.body = contact
                    requestContact.headers = New OfficeHeader With {.ContentType = La.le.bk()}
                    finalContacts.Add(requestContact)
                Next
                If finalContacts.Count = 0 Then
                    Throw New ArgumentException(La.le.b_K())
                End If
                Ret.Data.Add(La.le.eg(), finalContacts)
                'create request batch
                Dim contactsBatch As New requestBatchContactBody()
                contactsBatch.requests = finalContacts
                Dim rq As New RestClient(OfficeUrl(String.Format(La.le.eH())))
                Dim rqa As New RestRequest(Method.POST)
                rqa.AddHeader(La.le.bf(), AccessToken)
                ' NullValueHandling.Ignore leaves null contact properties out of each body. The
                ' Replace then swaps every occurrence of one fixed fragment across the whole JSON
                ' text, including any inside contact field values.
                Dim sc As String = JsonConvert.SerializeObject(contactsBatch, jSettings).Replace(La.le.cs(), La.le.ba())
                Ret.Data.Add(La.le.e_h_(), jSettings)
                Ret.Data.Add(La.le.eI(), contactsBatch)
                Ret.Data.Add(La.le.e_i_(), sc)
                ' A blank result or one fixed serialized form is treated as an empty batch and
                ' rejected before sending.
                If IsBlank(sc) OrElse sc = La.le.eJ() Then
                    Throw New ArgumentException(La.le.e_j_())
                End If
                rqa.AddParameter(La.le.bk(), sc, ParameterType.RequestBody)
                ' response is only assigned once the request is actually sent; on an earlier
                ' exception it keeps the value the caller passed in.
                response = rq.Execute(rqa)
            Else
                Ret.Success = False
                Ret.LastException = New LocalizedException(OfficeErrorMessage)
                Return False
            End If
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function
    'Delete contacts by collection (delete batch) 
    'Note: The contacts collection argument must have less then 20 contacts otherwise Batch API of microsoft will generate an error
    'Path
    'https://graph.microsoft.com/beta/$batch
    Public Shared Function DeleteOfficeContacts(ByVal Contacts As List(Of Contact), ByRef Ret As ProcessManager.ProcessHelper, ByRef response As IRestResponse, Optional ByVal userId As Object = Nothing) As Boolean
        ' Builds the batch the same way as SendOfficeContacts, but every entry uses the item URL
        ' with contact.id and the fixed method e_K, with no test on the id. A blank id is
        ' formatted into the URL as it is. Each contact is still attached as the entry body.
        Dim AccessToken As String = La.le.i()
        Dim OfficeErrorMessage As String = La.le.i()
        Try
            'Get AccessToken and RefreshToken
            Dim ReadResult As Boolean = ReadToken(La.le.eb(), userId, OfficeErrorMessage, AccessToken, Ret.ConfToken)
            'Read access token
            If ReadResult Then
                'Serialize final user contacts collection
                Dim finalContacts As New List(Of OfficeRequestContact)
                Dim jSettings = New JsonSerializerSettings() With {.NullValueHandling = NullValueHandling.Ignore}
                'check contact collection
                If Contacts.Count = 0 Then
                    Throw New ArgumentException(La.le.ee())
                End If
                Ret.Data.Add(La.le.Ed(), Contacts)
                For Each contact In Contacts
                    Dim requestContact As New OfficeRequestContact
                    requestContact.id = (Contacts.IndexOf(contact) + 1).ToString()
                    requestContact.url = String.Format(La.le.ef(), contact.id)
                    requestContact.method = La.le.e_K()
                    requestContact.body = contact
                    requestContact.headers = New OfficeHeader With {.ContentType = La.le.bk()}
                    finalContacts.Add(requestContact)
                Next
                If finalContacts.Count = 0 Then
                    Throw New ArgumentException(La.le.b_K())
                End If
                Ret.Data.Add(La.le.eg(), finalContacts)
                'create request batch
                Dim contactsBatch As New requestBatchContactBody()
                contactsBatch.requests = finalContacts
                Dim rq As New RestClient(OfficeUrl(String.Format(La.le.eH())))
                Dim rqa As New RestRequest(Method.POST)
                rqa.AddHeader(La.le.bf(), AccessToken)
                Dim sc As String = JsonConvert.SerializeObject(contactsBatch, jSettings).Replace(La.le.cs(), La.le.ba())
                Ret.Data.Add(La.le.e_h_(), jSettings)
                Ret.Data.Add(La.le.eI(), contactsBatch)
                Ret.Data.Add(La.le.e_i_(), sc)
                If IsBlank(sc) OrElse sc = La.le.eJ() Then
                    Throw New ArgumentException(La.le.e_j_())
                End If
                rqa.AddParameter(La.le.bk(), sc, ParameterType.RequestBody)
                response = rq.Execute(rqa)
            Else
                Ret.Success = False
                Ret.LastException = New LocalizedException(OfficeErrorMessage)
                Return False
            End If
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function
#End Region
#Region "Calendar"
    'GET https://graph.microsoft.com/beta/me/calendar/events
    Public Shared Function GetOfficeCalendar(ByVal Entity As EntityObject, ByRef Ret As ProcessManager.ProcessHelper, Optional ByRef response As Object = Nothing, Optional ByVal userId As Object = Nothing) As Boolean
        ' Uses token type ek rather than the eb type used by the contact methods. It returns the
        ' raw response through response and places its content, serialized as a JSON string
        ' literal, between fixed fragments in Ret.JSCode. Entity is not read.
        Dim AccessToken As String = La.le.i()
        Dim OfficeErrorMessage As String = La.le.i()
        Try
            'Get AccessToken and RefreshToken
            Dim ReadResult As Boolean = ReadToken(La.le.ek(), userId, OfficeErrorMessage, AccessToken, Ret.ConfToken)
            'Read access token
            If ReadResult Then
                'Get Calendar
                Dim rq As New RestClient(OfficeUrl(String.Format(La.le.e_L())))
                Dim rqa As New RestRequest(Method.GET)
                rqa.AddHeader(La.le.bf(), AccessToken)
                response = rq.Execute(rqa)
                Ret.JSCode = La.le.e_l_() + JsonConvert.SerializeObject(CallByName(response, La.le.bJ(), CallType.Get)) + La.le.b_j_()
            Else
                Ret.Success = False
                Ret.LastException = New LocalizedException(OfficeErrorMessage)
                Return False
            End If
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function
    Public Shared Function SendOfficeEvents(ByVal Events As List(Of OfficeEvent), ByRef Ret As ProcessManager.ProcessHelper, ByRef response As IRestResponse, Optional ByVal userId As Object = Nothing) As Boolean
        ' Mirrors SendOfficeContacts for OfficeEvent items, using the event creation and item URLs
        ' and the ek token type. There is no up-front check for an empty list, so an empty Events
        ' list is only caught by the finalEvents.Count test, with message bt. The JSON settings
        ' are stored under key e_N rather than e_h_.
        Dim AccessToken As String = La.le.i()
        Dim OfficeErrorMessage As String = La.le.i()
        Try
            'Get AccessToken and RefreshToken
            Dim ReadResult As Boolean = ReadToken(La.le.ek(), userId, OfficeErrorMessage, AccessToken, Ret.ConfToken)
            'Read access token
            If ReadResult Then
                'Serialize final user events collection
                Dim finalEvents As New List(Of OfficeRequestEvent)
                Dim jSettings = New JsonSerializerSettings() With {.NullValueHandling = NullValueHandling.Ignore}
                For Each evt In Events
                    Dim rEvent As New OfficeRequestEvent
                    ' Ids come from IndexOf here too, so an event that appears twice gets the
                    ' earlier position's id in both entries.
                    rEvent.id = (Events.IndexOf(evt) + 1).ToString()
                    rEvent.url = CStr(IIf(IsBlank(evt.id), La.le.e_M(), String.Format(La.le.e_m_(), evt.id)))
                    rEvent.method = CStr(IIf(IsBlank(evt.id), La.le.bl(), La.le.e_G()))
                    rEvent.body = evt
                    rEvent.headers = New OfficeHeader With {.ContentType = La.le.bk()}
                    finalEvents.Add(rEvent)
                Next
                ' For events this test is the only guard against an empty list, since every input
                ' item produces exactly one entry.
                If finalEvents.Count = 0 Then
                    Throw New ArgumentException(La.le.bt())
                End If
                Ret.Data.Add(La.le.eg(), finalEvents)
                'create request batch
                Dim eventsBatch As New requestBatchEventBody()
                eventsBatch.requests = finalEvents
                Dim rq As New RestClient(OfficeUrl(String.Format(La.le.eH())))
                Dim rqa As New RestRequest(Method.POST)
                rqa.AddHeader(La.le.bf(), AccessToken)
                Dim sc As String = JsonConvert.SerializeObject(eventsBatch, jSettings).Replace(La.le.cs(), La.le.ba())
                Ret.Data.Add(La.le.eI(), eventsBatch)
                Ret.Data.Add(La.le.e_i_(), sc)
                Ret.Data.Add(La.le.e_N(), jSettings)
                If IsBlank(sc) OrElse sc = La.le.eJ() Then
                    Throw New ArgumentException(La.le.e_j_())
                End If
                rqa.AddParameter(La.le.bk(), sc, ParameterType.RequestBody)
                response = rq.Execute(rqa)
            Else
                Ret.Success = False
                Ret.LastException = New LocalizedException(OfficeErrorMessage)
                Return False
            End If
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function
    'Path
    'https://graph.microsoft.com/beta/$batch
    Public Shared Function DeleteOfficeEvents(ByVal Events As List(Of OfficeEvent), ByRef Ret As ProcessManager.ProcessHelper, ByRef response As IRestResponse, Optional ByVal userId As Object = Nothing) As Boolean
        ' Builds the batch like SendOfficeEvents, but every entry uses the item URL with evt.id
        ' and the fixed method e_K, whatever the id holds. Success is True once the POST is sent;
        ' callers must inspect response for per-entry results.
        Dim AccessToken As String = La.le.i()
        Dim OfficeErrorMessage As String = La.le.i()
        Try
            'Get AccessToken and RefreshToken
            Dim ReadResult As Boolean = ReadToken(La.le.ek(), userId, OfficeErrorMessage, AccessToken, Ret.ConfToken)
            'Read access token
            If ReadResult Then
                'Serialize final user events collection
                Dim finalEvents As New List(Of OfficeRequestEvent)
                Dim jSettings = New JsonSerializerSettings() With {.NullValueHandling = NullValueHandling.Ignore}
                For Each evt In Events
                    Dim rEvent As New OfficeRequestEvent
                    rEvent.id = (Events.IndexOf(evt) + 1).ToString()
                    rEvent.url = String.Format(La.le.e_m_(), evt.id)
                    rEvent.method = La.le.e_K()
                    rEvent.body = evt
                    rEvent.headers = New OfficeHeader With {.ContentType = La.le.bk()}
                    finalEvents.Add(rEvent)
                Next
                If finalEvents.Count = 0 Then
                    Throw New ArgumentException(La.le.bt())
                End If
                Ret.Data.Add(La.le.eg(), finalEvents)
                'create request batch
                Dim eventsBatch As New requestBatchEventBody()
                eventsBatch.requests = finalEvents
                Dim rq As New RestClient(OfficeUrl(String.Format(La.le.eH())))
                Dim rqa As New RestRequest(Method.POST)
                rqa.AddHeader(La.le.bf(), AccessToken)
                Dim sc As String = JsonConvert.SerializeObject(eventsBatch, jSettings).Replace(La.le.cs(), La.le.ba())
                Ret.Data.Add(La.le.eI(), eventsBatch)
                Ret.Data.Add(La.le.e_i_(), sc)
                Ret.Data.Add(La.le.e_N(), jSettings)
                If IsBlank(sc) OrElse sc = La.le.eJ() Then
                    Throw New ArgumentException(La.le.e_j_())
                End If
                rqa.AddParameter(La.le.bk(), sc, ParameterType.RequestBody)
                response = rq.Execute(rqa)
            Else
                Ret.Success = False
                Ret.LastException = New LocalizedException(OfficeErrorMessage)
                Return False
            End If
            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function
#End Region
#Region "Support functions"
    ''' <summary>
    ''' Produces message text for a failed response. A non-blank body is parsed as a JSON dictionary
    ''' and the nested message field under the error key is returned, or a fixed fallback if that
    ''' key is absent. With no body, the transport ErrorMessage is used, or the same fallback. Any
    ''' parsing failure returns ex.ToString(), which includes the stack trace.
    ''' </summary>
    Private Shared Function GetApiError(ByVal rp As IRestResponse) As String
        Try
            If Not IsBlank(rp.Content) Then
                Dim jd As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(rp.Content)
                If jd.ContainsKey(La.le.e_n_()) Then
                    ' The outer value is a JSON.NET object indexed by the inner key. If that inner
                    ' key is missing, ToString throws on Nothing and the catch returns the
                    ' exception text.
                    Return jd(La.le.e_n_())(La.le.e_O()).ToString()
                Else
                    Return La.le.e_o_()
                End If
            Else
                If Not IsBlank(rp.ErrorMessage) Then
                    Return rp.ErrorMessage
                Else
                    Return La.le.e_o_()
                End If
            End If
        Catch ex As Exception
            Return ex.ToString()
        End Try
    End Function
    '-. Read access and Refresh tokens from database if does not exist request new (refresh) access token from office api
    '-. validate office api permisions for room
    Public Shared Function ReadToken(ByVal tokenType As String, ByVal userId As Object, ByRef errorMsg As String, ByRef token As String, ByVal aConfToken As ConfToken) As Boolean
        ' Returns through token the stored access token for userId and tokenType. Three separate
        ' queries read the token, its expiry and the refresh token for the same pair. While the
        ' expiry is still ahead, the stored token is returned as-is. Once it has passed, a refresh
        ' request is posted, and the new tokens and expiry are saved through the stored procedure
        ' Co_. Every failure returns False with a translated errorMsg instead of throwing.
        Dim dm As New Data.DataManager(La.le.C(), False)
        Dim tnsl As New Translator
        Try
            Dim cftfn As String = AppSettings(La.le.EL()).Value
            Dim cfc As String = AppSettings(La.le.El_()).Value
            Dim cfsn As String = AppSettings(La.le.EM()).Value
            ' A blank userId means the current user, so that user's own tokens are read.
            If IsBlank(userId) Then
                userId = aConfToken.UserSecurity.UserId
            End If
            ' Tokens for another user are only read when the caller's RoleId equals Cf; any other
            ' mismatch returns the Cq_ message.
            If userId = aConfToken.UserSecurity.UserId OrElse aConfToken.UserSecurity.RoleId = La.le.Cf() Then
                'Check if Access token and refresh tokens already exists in database
                token = dm.GetValue(La.le.e_P(), New List(Of Global.System.Data.Common.DbParameter) From {dm.Parameter(La.le.F(), userId), dm.Parameter(La.le.CL(), tokenType)})
                Dim expiresAt As Date = dm.GetValue(La.le.e_p_(), New List(Of Global.System.Data.Common.DbParameter) From {dm.Parameter(La.le.F(), userId), dm.Parameter(La.le.CL(), tokenType)})
                Dim jsnd As Dictionary(Of String, Object)
                Dim refreshToken As Object = dm.GetValue(La.le.e_Q(), New List(Of Global.System.Data.Common.DbParameter) From {dm.Parameter(La.le.F(), userId), dm.Parameter(La.le.CL(), tokenType)})
                'Exist?
                If Not IsBlank(token) AndAlso Not IsBlank(refreshToken) Then
                    'Not expired?
                    '-. Get refresh token
                    If expiresAt >= Date.Now Then
                        ' A token still valid at this moment is returned even if it expires a
                        ' second later; nothing refreshes it early.
                        Return True
                    Else
                        Dim tokenUrl As String = La.le.e_q_()
                        If Not IsBlank(AppSettings(La.le.e_R()).Value) Then
                            tokenUrl = AppSettings(La.le.e_R()).Value.Replace(La.le.Eu_(), cftfn)
                        End If
                        'Expired?
                        '-. Get new access and refresh tokens 
                        Dim rq As New RestClient(tokenUrl) 'URL App
                        Dim rqr As New RestRequest(Method.POST) 'Get consent response

                        rqr.AddHeader(La.le.ba(), La.le.bB())
                        rqr.AddParameter(La.le.Ci(), cfc)

                        ' A tokenType other than eb or ek sends the refresh request with no scope
                        ' field.
                        If tokenType = La.le.eb() Then
                            rqr.AddParameter(La.le.EN(), La.le.EW_())
                        ElseIf tokenType = La.le.ek() Then
                            rqr.AddParameter(La.le.EN(), La.le.Ew())
                        End If

                        rqr.AddParameter(La.le.CJ(), refreshToken)

                        ' GetOfficePath lets this request build its redirect value even in a batch
                        ' run with no HTTP context.
                        rqr.AddParameter(La.le.Ev(), GetOfficePath())
                        rqr.AddParameter(La.le.Cj_(), La.le.CJ())
                        rqr.AddParameter(La.le.CK_(), cfsn)
                        Dim rp As IRestResponse = rq.Execute(rqr) 'Get RestResponse
                        ' The reply is parsed whatever its status code; an error reply lacks the
                        ' token key and falls to the Cp_ branch.
                        jsnd = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(rp.Content)
                        If jsnd.ContainsKey(La.le.Ck()) Then
                            '-. Get new access token
                            token = jsnd(La.le.Ck()).ToString()
                            'Save AccessToken and RefreshToken in database
                            Dim Params As New BaseCollection
                            Params.Add(La.le.F(), userId)
                            Params.Add(La.le.CL(), tokenType)
                            Params.Add(La.le.Cl_(), jsnd(La.le.Ck()).ToString())
                            ' The reply must also contain the refresh-token field; if it is
                            ' missing, the Dictionary indexer throws KeyNotFoundException, which
                            ' ends in the catch with message CR.
                            Params.Add(La.le.CM_(), jsnd(La.le.CJ()).ToString())
                            If tokenType = La.le.eb() Then
                                Params.Add(La.le.Cm(), La.le.e_r_())
                            ElseIf tokenType = La.le.ek() Then
                                Params.Add(La.le.Cm(), La.le.Ew())
                            End If

                            Params.Add(La.le.CN(), DateAdd(DateInterval.Second, CDbl(jsnd(La.le.Cn_())), Date.Now))
                            Params.Add(La.le.CO(), DBNull.Value)
                            ' token already holds the new access token at this point, even when
                            ' saving fails and False is returned.
                            If dm.ExecuteStored(La.le.Co_(), Params) Then
                                Return True
                            Else
                                errorMsg = tnsl.Translate(La.le.CP())
                                Return False
                            End If
                        Else
                            errorMsg = tnsl.Translate(La.le.Cp_())
                            token = La.le.i()
                            Return False
                        End If
                    End If
                Else
                    errorMsg = tnsl.Translate(La.le.CQ())
                    token = La.le.i()
                    Return False
                End If
            Else
                errorMsg = tnsl.Translate(La.le.Cq_())
                token = La.le.i()
                Return False
            End If
        Catch ex As Exception
            ' The catch does not reset token, so it keeps whatever value it had when the exception
            ' was thrown.
            errorMsg = tnsl.Translate(La.le.CR())
            Return False
        Finally
            ' Finally closes the DataManager on every path, including each early Return above.
            If Not dm Is Nothing Then
                dm.Close()
            End If
        End Try
    End Function
    Public Shared Function GetOfficePath() As String
        If HttpContextManager.Current Is Nothing Then
            'Batch process send mail process (empty http context)
            Return AppSettings(La.le.Ey()).Value
        Else
            Return HttpContextManager.Current.Request.Url.GetLeftPart(UriPartial.Authority) + IIf(HttpContextManager.Current.Request.ApplicationPath = La.le.aI(), La.le.i(), HttpContextManager.Current.Request.ApplicationPath).ToString() + La.le.Ep()
        End If
    End Function
    'The Graph and login hosts, or the ones the settings point them at
    Private Shared Function OfficeUrl(ByVal url As String) As String
        ' Each optional setting replaces every occurrence of one fixed host fragment; absent
        ' settings leave the URL unchanged. The FA replacement runs first, so its inserted value
        ' is also searched by the second Replace.
        If AppSettings.Contains(La.le.FA()) Then url = url.Replace(La.le.FB(), AppSettings(La.le.FA()).Value)
        If AppSettings.Contains(La.le.FC()) Then url = url.Replace(La.le.FD(), AppSettings(La.le.FC()).Value)
        Return url
    End Function
    Private Shared Function WriteToLog(ByVal logType As String, ByVal logValue As String, ByVal process As String, ByVal message As String, ByVal source As String) As Boolean
        ' Sends the five values to stored procedure e_u_. True means no exception was thrown; the
        ' result of ExecuteStored itself is not checked. The DataManager is closed in Finally on
        ' both paths.
        Dim dm As New Data.DataManager(La.le.C(), False)
        Try
            Dim bc As New BaseCollection
            bc.Add(La.le.e_S(), logType)
            bc.Add(La.le.e_s_(), logValue)
            bc.Add(La.le.e_T(), process)
            bc.Add(La.le.e_t_(), message)
            bc.Add(La.le.e_U(), source)
            dm.ExecuteStored(La.le.e_u_(), bc)
            Return True
        Catch ex As Exception
            Return False
        Finally
            dm.Close()
        End Try
    End Function
#End Region
End Class
