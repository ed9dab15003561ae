' Wraps calls to Google's token, contacts and calendar REST endpoints on behalf of the
' application's users. Every data call first goes through ReadToken, which reads a per-user,
' per-service access token from the database and, when it has expired, refreshes it against
' Google_Token_Url and stores the new one. The token then goes into an Authorization header. Each
' request is assembled as lists of HeaderApi and ParamApi, and every call except the token refresh
' is sent by APIActions through RestSharp. The methods that take the ByRef ProcessHelper set its
' Success on every return path, and hand results back either through a ByRef response or as
' JavaScript text in JSCode.
Imports Newtonsoft.Json
Imports OBRIVIA.Configuration
Imports OBRIVIA.Utilities

Public Class Google

  ''' <summary>
  ''' A name/value pair that APIActions adds to the request as an HTTP header, in list order.
  ''' </summary>
  Public Class HeaderApi

    Public Property Name As String
    Public Property Value As String

  End Class

  ''' <summary>
  ''' A name/value pair for APIActions; the Name decides how it is sent, because three reserved
  ''' names make the Value the raw request body instead of a query or form field.
  ''' </summary>
  Public Class ParamApi

    Public Property Name As String
    Public Property Value As String

  End Class

  ''' <summary>
  ''' Returns True with no JSCode when a token for the service can already be read. Otherwise it
  ''' builds the consent URL, checks that it answers, and puts JavaScript into Ret.JSCode that opens
  ''' that URL for the user.
  ''' </summary>
  Public Shared Function GetConsent(Entity As Objects.EntityObject, ByRef Ret As Processing.ProcessManager.ProcessHelper,
                                    Service As String) As Boolean
    Dim ClientId As String = Config.AppSettings(ConstGoogle.Google_ClientID).Value
    Dim ClientSecret As String = Config.AppSettings(ConstGoogle.Google_ClientSecret).Value
    ' Passed to the auth URL format as its second argument, after the client id.
    Dim Path As String = Ret.ConfToken.AppFullPath & ConstGoogle.GoogleTokenEndPointPath
    Dim access_token As String = String.Empty
    Try
      '====================================================================================================================
      '=== Get the code
      '====================================================================================================================
      Dim Headers As New List(Of HeaderApi)
      Dim header As HeaderApi
      Dim Params As New List(Of ParamApi)
      Dim response As RestSharp.IRestResponse
      Dim errorMsg As String = ConstGoogle.EmptyText
      Dim scopeString As String = ConstGoogle.EmptyText

      ' Passing Nothing as the user reads the logged-in user's token. Only whether access_token comes back
      ' non-blank is used, not the return value.
      ReadToken(ConstGoogle.BaseToken & Service, Nothing, errorMsg, access_token, Ret.ConfToken)

      ' A blank token is the only trigger for the consent flow. ReadToken blanks the token on each
      ' of its own failure paths, so a missing, unrefreshable or unauthorised token all lead here.
      If General.Util.IsBlank(access_token) Then

        ' Only these two service names pick a scope; any other value leaves scopeString as
        ' EmptyText in the URL.
        If Service = "googlecontacts" Then
          scopeString = ConstGoogle.GoogleContactsScope
        ElseIf Service = "googlecalendar" Then
          scopeString = ConstGoogle.GoogleCalendarScope
        End If


        header = New HeaderApi With {.Name = ConstGoogle.ContentType, .Value = ConstGoogle.UrlEncoded}
        Headers.Add(header)
        ' The format receives, in order: client id, redirect path, response type, scope, access
        ' type and prompt.
        Dim callUrl As String = String.Format(ConstGoogle.Google_Auth_Url_Format, ClientId, Path, ConstGoogle.CodeText, scopeString, ConstGoogle.Access_type_online, ConstGoogle.Consent)

        ' This GET only checks that the consent URL answers. Its body is not read, and the user is
        ' sent to the same URL through JSCode.
        response = APIActions(callUrl, Headers, Params, ConstGoogle.GetText)


        If response.StatusCode = System.Net.HttpStatusCode.OK Then

          ' Ret.JSCode carries script text for the client to run, here wrapping the consent URL
          ' between two fixed fragments.
          Ret.JSCode = ConstGoogle.WindowOpen & callUrl & ConstGoogle.Authentication_google

        Else

          Ret.Success = False
          Ret.LastException = New ArgumentException(response.ErrorMessage)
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


  ''' <summary>
  ''' Reads one contact given by resourceName for userId, or for the logged-in user when userId is
  ''' blank. The raw RestSharp response comes back through the ByRef response. Success is True
  ''' whenever the call is made, even if Google answers with an HTTP error, so callers must check
  ''' response.StatusCode themselves.
  ''' </summary>
  Public Shared Function GetGoogleContact(ByRef Ret As Processing.ProcessManager.ProcessHelper, userId As String, ByRef response As RestSharp.IRestResponse, resourceName As String, Optional readFields As String = Nothing) As Boolean

    '====================================================================================================================
    '=== Calculate authorization header string
    '====================================================================================================================
    Dim errorMsg As String = ConstGoogle.EmptyText
    Dim access_token As String = ConstGoogle.EmptyText
    Dim Headers As New List(Of HeaderApi)
    Dim header As HeaderApi
    Dim Params As New List(Of ParamApi)
    Dim param As ParamApi

    Try


      ' ReadToken would also fall back to the logged-in user. Doing it here keeps the caller's own
      ' userId argument unchanged, because the parameter is ByVal.
      If General.Util.IsBlank(userId) Then userId = Ret.ConfToken.UserSecurity.UserId
      '==========================
      'Obtenemos el token de la persona
      If ReadToken(ConstGoogle.GoogleContactToken, userId, errorMsg, access_token, Ret.ConfToken) Then
        ' FormatAccesToken turns the raw token into the Authorization header value; every
        ' authorised call in this class builds it the same way.
        header = New HeaderApi With {.Name = ConstGoogle.Authorization, .Value = String.Format(ConstGoogle.FormatAccesToken, access_token)}
        Headers.Add(header)

        Dim fieldsToRead As String = ConstGoogle.EmptyText
        ' A blank readFields falls back to DefaultPersonFields, so callers may pass Nothing or an
        ' empty string.
        If General.Util.IsBlank(readFields) Then
          fieldsToRead = ConstGoogle.DefaultPersonFields
        Else
          fieldsToRead = readFields
        End If
        param = New ParamApi With {.Name = ConstGoogle.personFields, .Value = fieldsToRead}
        Params.Add(param)

        ' resourceName is appended directly to the base URL, so it must carry whatever path form
        ' the API expects.
        response = APIActions(ConstGoogle.GoogleContactApi & resourceName, Headers, Params)

      Else
        Ret.Success = False
        Ret.LastException = New Exceptions.LocalizedException(errorMsg)
        Return False

      End If
      ''/==========================


      Ret.Success = True
      Return True
    Catch ex As Exception
      Ret.Success = False
      Ret.LastException = ex
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Works like GetGoogleContact but lists contacts. It takes loosely typed Object arguments and
  ''' also passes the result to the client through Ret.JSCode.
  ''' </summary>
  Public Shared Function GetGoogleContacts(Entity As Objects.EntityObject, ByRef Ret As Processing.ProcessManager.ProcessHelper, Optional ByRef response As Object = Nothing,
                                           Optional userId As Object = Nothing, Optional readFields As Object = Nothing) As Boolean

    '====================================================================================================================
    '=== Calculate authorization header string
    '====================================================================================================================
    Dim errorMsg As String = ConstGoogle.EmptyText
    Dim access_token As String = ConstGoogle.EmptyText
    Dim Headers As New List(Of HeaderApi)
    Dim header As HeaderApi
    Dim Params As New List(Of ParamApi)
    Dim param As ParamApi
    Try

      If General.Util.IsBlank(userId) Then userId = Ret.ConfToken.UserSecurity.UserId
      '==========================
      'Obtenemos el token de la persona
      If ReadToken(ConstGoogle.GoogleContactToken, userId, errorMsg, access_token, Ret.ConfToken) Then
        header = New HeaderApi With {.Name = ConstGoogle.Authorization, .Value = String.Format(ConstGoogle.FormatAccesToken, access_token)}
        Headers.Add(header)

        Dim fieldsToRead As String = ConstGoogle.EmptyText
        If General.Util.IsBlank(readFields) Then
          fieldsToRead = ConstGoogle.DefaultPersonFields
        Else
          ' CStr requires readFields to be convertible to String; a value that is not throws, and
          ' the Catch turns that into a failed result.
          fieldsToRead = CStr(readFields)
        End If
        param = New ParamApi With {.Name = ConstGoogle.personFields, .Value = fieldsToRead}
        Params.Add(param)

        response = APIActions(ConstGoogle.ContactGetUrl, Headers, Params)
        ' Parsing and serialising again rewrites the response as compact JSON before it is placed
        ' between the two fixed script fragments. If the body cannot be parsed, the exception is
        ' caught below and Success becomes False, even though response is already set.
        Ret.JSCode = ConstGoogle.elvavelFentaVo_Contactos & JsonConvert.SerializeObject(JsonConvert.DeserializeObject(response.Content)) & ConstGoogle.clouseFentaVo

      Else
        Ret.Success = False
        Ret.LastException = New Exceptions.LocalizedException(errorMsg)
        Return False

      End If
      ''/==========================


      Ret.Success = True
      Return True
    Catch ex As Exception
      Ret.Success = False
      Ret.LastException = ex
      Return False
    End Try

  End Function


  ''' <summary>
  ''' Sends one batch-create request for every contact in ContactsRequest. A Nothing or blank
  ''' request skips all work and still returns True, leaving response untouched.
  ''' </summary>
  Public Shared Function CreateContactsToGoogleApi(ContactsRequest As GoogleResourceTypes.GoogleContactCreateRequest, ByRef Ret As Processing.ProcessManager.ProcessHelper, userId As String, ByRef response As RestSharp.IRestResponse) As Boolean

    Dim errorMsg As String = ConstGoogle.EmptyText
    Dim access_token As String = ConstGoogle.EmptyText
    Dim Headers As New List(Of HeaderApi)
    Dim header As HeaderApi
    Dim Params As New List(Of ParamApi)
    Dim param As ParamApi
    ' Ignoring nulls keeps unset optional members out of the JSON body instead of sending them as
    ' null.
    Dim tmpContactsSer As Newtonsoft.Json.JsonSerializerSettings = New Newtonsoft.Json.JsonSerializerSettings With {.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore}
    Try
      If Not General.Util.IsBlank(ContactsRequest) Then
        ' An empty contact list throws here; the Catch stores this ArgumentException in
        ' Ret.LastException and returns False before any token is read.
        If ContactsRequest.contacts.Count = 0 Then Throw New ArgumentException(ConstGoogle.AtLeastOneMessage)

        '==========================
        'Obtenemos el token de la persona
        If ReadToken(ConstGoogle.GoogleContactToken, userId, errorMsg, access_token, Ret.ConfToken) Then
          header = New HeaderApi With {.Name = ConstGoogle.ContentType, .Value = ConstGoogle.application}
          Headers.Add(header)

          header = New HeaderApi With {.Name = ConstGoogle.Authorization, .Value = String.Format(ConstGoogle.FormatAccesToken, access_token)}
          Headers.Add(header)
          Dim ContactsReqStr As String = Newtonsoft.Json.JsonConvert.SerializeObject(ContactsRequest, tmpContactsSer)
          ' Naming the param ConstGoogle.application makes APIActions send ContactsReqStr as the
          ' raw request body rather than as a field.
          param = New ParamApi With {.Name = ConstGoogle.application, .Value = ContactsReqStr}
          Params.Add(param)


          ' The HTTP outcome is left in response; Success below only means the request was sent.
          response = APIActions(ConstGoogle.UrlCreateListConnextCreateContactsBatchApi, Headers, Params, ConstGoogle.Post)


        Else
          Ret.Success = False
          Ret.LastException = New Exceptions.LocalizedException(errorMsg)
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


  ''' <summary>
  ''' Same flow as CreateContactsToGoogleApi, but it serialises an update request and posts it to
  ''' the batch-update URL.
  ''' </summary>
  Public Shared Function UpdateContactsToGoogleApi(ContactsRequest As GoogleResourceTypes.GoogleContactUpdateRequest, ByRef Ret As Processing.ProcessManager.ProcessHelper, userId As String, ByRef response As RestSharp.IRestResponse) As Boolean

    Dim errorMsg As String = ConstGoogle.EmptyText
    Dim access_token As String = ConstGoogle.EmptyText
    Dim Headers As New List(Of HeaderApi)
    Dim header As HeaderApi
    Dim Params As New List(Of ParamApi)
    Dim param As ParamApi
    Dim tmpContactsSer As Newtonsoft.Json.JsonSerializerSettings = New Newtonsoft.Json.JsonSerializerSettings With {.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore}
    Try
      If Not General.Util.IsBlank(ContactsRequest) Then
        If ContactsRequest.contacts.Count = 0 Then Throw New ArgumentException(ConstGoogle.AtLeastOneMessage)

        '==========================
        'Obtenemos el token de la persona
        If ReadToken(ConstGoogle.GoogleContactToken, userId, errorMsg, access_token, Ret.ConfToken) Then
          header = New HeaderApi With {.Name = ConstGoogle.ContentType, .Value = ConstGoogle.application}
          Headers.Add(header)

          header = New HeaderApi With {.Name = ConstGoogle.Authorization, .Value = String.Format(ConstGoogle.FormatAccesToken, access_token)}
          Headers.Add(header)
          Dim ContactsReqStr As String = Newtonsoft.Json.JsonConvert.SerializeObject(ContactsRequest, tmpContactsSer)
          param = New ParamApi With {.Name = ConstGoogle.application, .Value = ContactsReqStr}
          Params.Add(param)


          response = APIActions(ConstGoogle.UrlCreateUpdateBatchApi, Headers, Params, ConstGoogle.Post)

        Else
          Ret.Success = False
          Ret.LastException = New Exceptions.LocalizedException(errorMsg)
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


  ''' <summary>
  ''' Same flow as CreateContactsToGoogleApi for deletion: the resource names to remove are
  ''' serialised and posted as the body, and an empty resourceNames list is rejected before any
  ''' token is read.
  ''' </summary>
  Public Shared Function DeleteContactsToGoogleApi(ContactsToDelete As GoogleResourceTypes.ContactsResource, ByRef Ret As Processing.ProcessManager.ProcessHelper, userId As String, ByRef response As RestSharp.IRestResponse) As Boolean

    Dim errorMsg As String = ConstGoogle.EmptyText
    Dim access_token As String = ConstGoogle.EmptyText
    Dim Headers As New List(Of HeaderApi)
    Dim header As HeaderApi
    Dim Params As New List(Of ParamApi)
    Dim param As ParamApi
    Dim tmpContactsSer As Newtonsoft.Json.JsonSerializerSettings = New Newtonsoft.Json.JsonSerializerSettings With {.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore}
    Try
      If Not General.Util.IsBlank(ContactsToDelete) Then
        If ContactsToDelete.resourceNames.Count = 0 Then Throw New ArgumentException(ConstGoogle.AtLeastOneMessage)

        '==========================
        'Obtenemos el token de la persona
        If ReadToken(ConstGoogle.GoogleContactToken, userId, errorMsg, access_token, Ret.ConfToken) Then
          header = New HeaderApi With {.Name = ConstGoogle.ContentType, .Value = ConstGoogle.application}
          Headers.Add(header)

          header = New HeaderApi With {.Name = ConstGoogle.Authorization, .Value = String.Format(ConstGoogle.FormatAccesToken, access_token)}
          Headers.Add(header)
          Dim ContactsReqStr As String = Newtonsoft.Json.JsonConvert.SerializeObject(ContactsToDelete, tmpContactsSer)
          param = New ParamApi With {.Name = ConstGoogle.application, .Value = ContactsReqStr}
          Params.Add(param)


          response = APIActions(ConstGoogle.UrlCreateDeleteBatchApi, Headers, Params, ConstGoogle.Post)

        Else
          Ret.Success = False
          Ret.LastException = New Exceptions.LocalizedException(errorMsg)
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



  ''' <summary>
  ''' Reads events from the user's calendar and returns them both through the ByRef response and,
  ''' wrapped as script, in Ret.JSCode.
  ''' </summary>
  Public Shared Function GetGoogleCalendar(Entity As Objects.EntityObject, ByRef Ret As Processing.ProcessManager.ProcessHelper, Optional ByRef response As Object = Nothing, Optional userId As Object = Nothing) As Boolean

    '====================================================================================================================
    '=== Calculate authorization header string
    '====================================================================================================================
    Dim errorMsg As String = ConstGoogle.EmptyText
    Dim access_token As String = ConstGoogle.EmptyText
    Dim Headers As New List(Of HeaderApi)
    Dim header As HeaderApi
    Dim Params As New List(Of ParamApi)
    Try
      '==========================
      'Obtenemos el token de la persona
      If ReadToken(ConstGoogle.GoogleCalendarToken, userId, errorMsg, access_token, Ret.ConfToken) Then
        ' ReadToken above resolved a blank userId on its own, but that did not change this
        ' parameter, so GetCalendarId needs it resolved here.
        If General.Util.IsBlank(userId) Then userId = Ret.ConfToken.UserSecurity.UserId

        Dim calendarID As String = ConstGoogle.EmptyText
        ' GetCalendarId reads the calendar id, or looks it up and stores it, and it also writes
        ' Ret itself. Its token check repeats the one just made.
        GetCalendarId(CStr(userId), Ret, calendarID)
        header = New HeaderApi With {.Name = ConstGoogle.Authorization, .Value = String.Format(ConstGoogle.FormatAccesToken, access_token)}
        Headers.Add(header)

        ' The calendar id is substituted into the URL format as its only argument.
        response = APIActions(String.Format(ConstGoogle.UrlGetGoogleCalendar, calendarID), Headers, Params)
        Ret.JSCode = ConstGoogle.elvavelFentaVo_Calendar & JsonConvert.SerializeObject(JsonConvert.DeserializeObject(response.Content)) & ConstGoogle.clouseFentaVo

      Else
        Ret.Success = False
        Ret.LastException = New Exceptions.LocalizedException(errorMsg)
        Return False

      End If
      ''/==========================
      Ret.Success = True
      Return True
    Catch ex As Exception
      Ret.Success = False
      Ret.LastException = ex
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Resolves the user's calendar id, caching it in the database. The first call for a user reads
  ''' the calendar list from Google, picks the entry marked primary and writes its id back; later
  ''' calls return the stored value without calling Google.
  ''' </summary>
  Public Shared Function GetCalendarId(userId As String, ByRef Ret As Processing.ProcessManager.ProcessHelper, ByRef calendarId As String) As Boolean
    Dim dm = New Data.DataManager(ConstGoogle.ConnectionString)
    Dim dmTicket = New Data.DataManager(ConstGoogle.ConnectionStringFentaVo)
    Dim DeserialCalendars As Object
    Dim Headers As New List(Of HeaderApi)
    Dim header As HeaderApi
    Dim Params As New List(Of ParamApi)
    Dim access_token As String = ConstGoogle.EmptyText
    Dim errorMsg As String = ConstGoogle.EmptyText
    Try
      If General.Util.IsBlank(userId) Then userId = Ret.ConfToken.UserSecurity.UserId
      If ReadToken(ConstGoogle.GoogleCalendarToken, userId, errorMsg, access_token, Ret.ConfToken) Then

        ' A token is needed only to call Google, but it is checked first, so a user without a
        ' token fails even when a calendar id is already stored.
        Dim DbParams = New List(Of System.Data.Common.DbParameter) From {dm.Parameter(ConstGoogle.UserId, userId)}
        Dim storedCalendarId As Object = dm.GetValue(ConstGoogle.ValueCalendarId, DbParams)

        If Not General.Util.IsBlank(storedCalendarId) Then
          calendarId = CStr(storedCalendarId)
        Else
          header = New HeaderApi With {.Name = ConstGoogle.Authorization, .Value = String.Format(ConstGoogle.FormatAccesToken, access_token)}
          Headers.Add(header)
          ' The response content is parsed into a dynamic JSON object, and the items list and its
          ' fields are then reached late-bound by name.
          DeserialCalendars = JsonConvert.DeserializeObject(APIActions(ConstGoogle.GoogleCalendarApi, Headers, Params).Content)
          ' The loop stops at the first item whose primary field equals ConstGoogle.[true]. If
          ' none matches, calendarId keeps the value it came in with, and that value is what gets
          ' stored below.
          For Each item In DeserialCalendars(ConstGoogle.itemsList)
            If item(ConstGoogle.primaryvalue) = ConstGoogle.[true] Then
              calendarId = item(ConstGoogle.idvalue).ToString
              Exit For
            End If
          Next

          ' The calendar id is written back so that the next call takes the cached branch above.
          Dim paramsWriteCalendar As New List(Of System.Data.Common.DbParameter) From {
               dm.Parameter(ConstGoogle.calendarIdimp, calendarId),
              dm.Parameter(ConstGoogle.UserId, userId)}
          dm.ExecuteSql(ConstGoogle.WriteCalendarId, paramsWriteCalendar)


        End If
      Else
        Ret.Success = False
        Ret.LastException = New Exceptions.LocalizedException(errorMsg)
        Return False
      End If
      Ret.Success = True
      Return True
    Catch ex As Exception
      Ret.Success = False
      Ret.LastException = ex
      Return False
    Finally
      ' Both DataManager instances are closed on every path, including the early return when the
      ' token cannot be read.
      dm.Close()
      dmTicket.Close()
    End Try
  End Function

  ''' <summary>
  ''' Creates, updates or deletes all of Events on the user's primary calendar in one multipart
  ''' batch POST. Only the body text of the reply is returned through response; GetJsonResponseEvent
  ''' can extract the JSON from it.
  ''' </summary>
  Public Shared Function SendEventsToGoogleApi(Events As List(Of GoogleResourceTypes.GoogleEvent), ByRef Ret As Processing.ProcessManager.ProcessHelper, userId As String, ByRef response As Object, Optional isdelete As Boolean = False) As Boolean

    Dim errorMsg As String = ConstGoogle.EmptyText
    Dim access_token As String = ConstGoogle.EmptyText
    Dim Headers As New List(Of HeaderApi)
    Dim header As HeaderApi
    Dim Params As New List(Of ParamApi)
    Dim param As ParamApi
    Dim responseEventsObj As Object
    Try
      ' An empty list throws here, and the Catch turns that into Success = False with this
      ' exception.
      If Events.Count = 0 Then Throw New ArgumentException(ConstGoogle.AtLeastMessage)
      '==========================
      'Obtenemos el token de la persona
      If ReadToken(ConstGoogle.GoogleCalendarToken, userId, errorMsg, access_token, Ret.ConfToken) Then

        Dim calendarID As String = ConstGoogle.EmptyText

        ' On failure GetCalendarId has already set Ret.Success and Ret.LastException, so this path
        ' only returns.
        If Not GetCalendarId(userId, Ret, calendarID) Then Return False
        header = New HeaderApi With {.Name = ConstGoogle.ContentType, .Value = ConstGoogle.UrlEncodedBatch}
        Headers.Add(header)

        header = New HeaderApi With {.Name = ConstGoogle.Authorization, .Value = String.Format(ConstGoogle.FormatAccesToken, access_token)}
        Headers.Add(header)
        ' Together with the batch content type above, this header marks the body as a multipart
        ' batch of separate calendar requests.
        header = New HeaderApi With {.Name = ConstGoogle.XGoog, .Value = ConstGoogle.MultipartMixed}
        Headers.Add(header)

        ' Param name UrlEncodedBatch is one of the names APIActions sends as the raw body.
        ' GetEventBody returns the full multipart text, and the id from GetCalendarId goes into
        ' each part and into the URL.
        param = New ParamApi With {.Name = ConstGoogle.UrlEncodedBatch, .Value = CStr(GetEventBody(Events, calendarID, isdelete))}
        Params.Add(param)
        responseEventsObj = APIActions(String.Format(ConstGoogle.UrlGoogleEventsSend, calendarID), Headers, Params, ConstGoogle.Post)

        ' response is late-bound here; it receives only the reply's Content string, not the
        ' RestSharp response object.
        response = responseEventsObj.Content

      Else
        Ret.Success = False
        Ret.LastException = New Exceptions.LocalizedException(errorMsg)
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

  ''' <summary>
  ''' Builds one multipart batch body for the calendar. Each event gets a DELETE part when it is
  ''' being removed, a POST part when it has no id, and a PATCH part when it has an id. An event
  ''' without an id has nothing to remove, so it gets no part when events are being removed.
  ''' </summary>
  Public Shared Function GetEventBody(Events As List(Of GoogleResourceTypes.GoogleEvent), calendarId As String, Optional deleteEvent As Boolean = False) As Object

    Dim eventsBody As String = ConstGoogle.EmptyText
    ' Parts are numbered from 1 in list order, one per event that gets a part, whichever branch
    ' builds it.
    Dim ContNum As Integer = 1
    Dim tmpEventsSer As Newtonsoft.Json.JsonSerializerSettings = New Newtonsoft.Json.JsonSerializerSettings With {.NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore}
    For Each item As GoogleResourceTypes.GoogleEvent In Events
      ' Skipping with Continue For also skips the ContNum increment, so part numbers stay
      ' consecutive. For example, with events ids A, blank and B, delete mode gives parts 1 and 2.
      If deleteEvent AndAlso General.Util.IsBlank(item.id) Then Continue For
      If deleteEvent Then

        eventsBody = eventsBody & ConstGoogle.GoogleEventsApiPartLines & String.Format(ConstGoogle.GoogleEventsApiPartContentId, ContNum, calendarId) &
        ConstGoogle.SaltoLinea & String.Format(ConstGoogle.GoogleEventsApiPartDeleteItem, calendarId, item.id) & ConstGoogle.SaltoLinea
      Else
        ' The reformatted dates are written into the caller's event objects, not only into the
        ' copy serialised below. DateTime.Parse uses the current culture, and an unparsable value
        ' throws out of this method.
        If Not General.Util.IsBlank(item.start) Then
          item.start.dateTime = DateTime.Parse(item.start.dateTime).ToString(ConstGoogle.GoogleEventsApiPartDateFormat)
        End If
        If Not General.Util.IsBlank(item.end) Then
          item.end.dateTime = DateTime.Parse(item.end.dateTime).ToString(ConstGoogle.GoogleEventsApiPartDateFormat)
        End If
        ' The copy is taken after the dates are reformatted, so it carries the new format;
        ' changing IdElvavel on it leaves item's own field alone.
        Dim tmpEvent As GoogleResourceTypes.GoogleEvent = item.Clone
        ' With NullValueHandling.Ignore a Nothing value is left out of the JSON, so IdElvavel is
        ' not sent to Google.
        tmpEvent.IdElvavel = Nothing
        Dim GoogleEventObj As String = JsonConvert.SerializeObject(tmpEvent, tmpEventsSer)
        'En caso de ser un registro nuevo
        If General.Util.IsBlank(item.id) Then
          eventsBody = eventsBody & ConstGoogle.GoogleEventsApiPartLines & String.Format(ConstGoogle.GoogleEventsApiPartContentId, ContNum, calendarId) &
          ConstGoogle.SaltoLinea & String.Format(ConstGoogle.GoogleEventsApiPartPost, calendarId) & ConstGoogle.GoogleEventsApiPartContentType & String.Format(ConstGoogle.GoogleEventsApiPartGoogleEventObj,
                                                                                                                                                            GoogleEventObj) & ConstGoogle.SaltoLinea
          'En caso de ser una actualización
        Else
          eventsBody = eventsBody & ConstGoogle.GoogleEventsApiPartLines & String.Format(ConstGoogle.GoogleEventsApiPartContentId, ContNum, calendarId) &
          ConstGoogle.SaltoLinea & String.Format(ConstGoogle.GoogleEventsApiPartPatch, calendarId, item.id) & ConstGoogle.GoogleEventsApiPartContentTypePatch &
          String.Format(ConstGoogle.GoogleEventsApiPartGoogleEventObj, GoogleEventObj) & ConstGoogle.SaltoLinea

        End If
      End If
      ' Reached once for every event that got a part, whichever branch built it.
      ContNum = ContNum + 1
    Next

    ' The closing delimiter is appended even when no part was built, for example when all events
    ' lack ids in delete mode.
    eventsBody = eventsBody + ConstGoogle.GoogleEventsApiPartFinal

    Return eventsBody
  End Function

  ''' <summary>
  ''' Cuts the JSON out of a multipart reply by keeping the text from the first charStarText through
  ''' the last charStopText, both included, then parses it. If either character is absent its index
  ''' stays 0, so the cut then starts at the beginning or runs to the end of the string.
  ''' </summary>
  Public Shared Function GetJsonResponseEvent(str As String) As Object
    Dim startIndex As Integer = 0
    Dim endIndex As Integer = 0
    Dim arrayStr() As Char = str.ToArray
    ' Setting Count to the length ends the loop after this pass, so startIndex is the first match.
    For Count = 0 To arrayStr.Length - 1
      If arrayStr(Count) = ConstGoogle.charStarText Then
        startIndex = Count
        Count = arrayStr.Length
      End If
    Next

    ' Searching the reversed array for the first match finds the last match in the original
    ' string. endIndex counts from the end, so that match sits at original index Length - 1 -
    ' endIndex.
    arrayStr = arrayStr.Reverse.ToArray
    For Count = 0 To arrayStr.Length - 1
      If arrayStr(Count) = ConstGoogle.charStopText Then
        endIndex = Count
        Count = arrayStr.Length
      End If
    Next

    ' Example: in a 7-character string with the start character at index 2 and the last stop
    ' character at index 4, the reversed index is 2, so the length is 7 - 2 - 2 = 3 and covers
    ' indices 2 to 4.
    Return JsonConvert.DeserializeObject(str.Substring(startIndex, arrayStr.Length - endIndex - startIndex))
  End Function


  ''' <summary>
  ''' Replaces every occurrence of ampersandUrl with ampersandText in the text inserted into the
  ''' contact XML sections.
  ''' </summary>
  Public Shared Function GetFormatXML(content As String) As String
    Return content.Replace(ConstGoogle.ampersandUrl, ConstGoogle.ampersandText)

  End Function

  ''' <summary>
  ''' Renders one contact section as an XML fragment. Each name in properties fills SectionTextProp,
  ''' and each name in labels fills SectionTextTextLabel, with the label name used at both ends. A
  ''' blank section object yields EmptyText.
  ''' </summary>
  Public Shared Function GetSectionContactXML(contactSection As Object, section As String, properties As List(Of String), labels As List(Of String)) As String

    Dim strFields As String = ConstGoogle.EmptyText
    Dim strLabels As String = ConstGoogle.EmptyText
    Dim JsonSection As Object
    If Not General.Util.IsBlank(contactSection) Then
      ' Round-tripping through JSON turns any object into a parsed JSON object whose members can
      ' be read by name below.
      JsonSection = JsonConvert.DeserializeObject(JsonConvert.SerializeObject(contactSection))
      For Each [property] As String In properties
        ' A name that is not in the section gives Nothing, and ToString on it throws; nothing here
        ' catches that.
        strFields = strFields & String.Format(ConstGoogle.SectionTextProp, [property], GetFormatXML(JsonSection([property]).ToString))
      Next
      For Each label As String In labels
        strLabels = strLabels & String.Format(ConstGoogle.SectionTextTextLabel, label, GetFormatXML(JsonSection(label).ToString), label)
      Next
      ' For the organization section the labels slot of the format is filled with the
      ' organizationproperty value, so any label text built above is dropped.
      If section = ConstGoogle.organizationgetThis Then
        Return String.Format(ConstGoogle.SectionFormatPropink, section, strFields, GetFormatXML(JsonSection(ConstGoogle.organizationproperty).ToString), section)
      Else
        Return String.Format(ConstGoogle.SectionFormatPropink, section, strFields, strLabels, section)
      End If
    Else
      Return ConstGoogle.EmptyText
    End If

  End Function

  ''' <summary>
  ''' Sends one request and returns RestSharp's response without inspecting it. The method is POST
  ''' or PUT only for those exact strings and GET otherwise, so callers' method constants must match
  ''' them.
  ''' </summary>
  Public Shared Function APIActions(API_URL As String, headers As List(Of HeaderApi), params As List(Of ParamApi), Optional MethodType As String = "GET") As RestSharp.IRestResponse
    Dim Client = New RestSharp.RestClient(API_URL)
    Dim Request = New RestSharp.RestRequest
    If MethodType = "POST" Then
      Request.Method = RestSharp.Method.POST
    ElseIf MethodType = "PUT" Then
      Request.Method = RestSharp.Method.PUT
    Else
      Request.Method = RestSharp.Method.GET
    End If

    ' Headers are added in list order.
    For Each tmpHeader As HeaderApi In headers
      Request.AddHeader(tmpHeader.Name, tmpHeader.Value)
    Next

    If params.ToString() <> ConstGoogle.EmptyParamsText Then
      For Each param As ParamApi In params
        ' For a RequestBody parameter RestSharp takes the parameter name as the body's content
        ' type. These three names therefore carry the JSON, form or multipart text as the whole
        ' body, and any other param becomes a query or form field.
        If param.Name = ConstGoogle.application OrElse param.Name = ConstGoogle.FormUrlEncoded OrElse param.Name = ConstGoogle.UrlEncodedBatch Then
          Request.AddParameter(param.Name, param.Value, RestSharp.ParameterType.RequestBody)
        Else
          Request.AddParameter(param.Name, param.Value)
        End If

      Next
    End If
    ' RestSharp reports HTTP and network errors in the returned response rather than throwing, so
    ' callers have to read StatusCode or ErrorMessage.
    Return Client.Execute(Request)
  End Function

  ''' <summary>
  ''' Returns True with token set to a usable access token, refreshing and saving it first when the
  ''' stored one has expired. On False, errorMsg holds a translated reason and the token has been
  ''' blanked, except after an exception, where it is left as it was.
  ''' </summary>
  Public Shared Function ReadToken(tokenType As String, userId As Object, ByRef errorMsg As String, ByRef token As String, aConfToken As Configuration.Tokens.ConfToken) As Boolean
    Dim dm = New Data.DataManager(ConstGoogle.ConnectionString)
    Dim tr As New Localization.Translator
    Try
      Dim ClientId As String = Config.AppSettings(ConstGoogle.Google_ClientID).Value
      Dim ClientSecret As String = Config.AppSettings(ConstGoogle.Google_ClientSecret).Value
      ' A blank userId means the logged-in user, which also passes the access check below.
      If General.Util.IsBlank(userId) Then userId = aConfToken.UserSecurity.UserId
      ' A user may read only their own token, unless their role is RolSuperId, which may read any
      ' user's.
      If userId = aConfToken.UserSecurity.UserId OrElse aConfToken.UserSecurity.RoleId = ConstGoogle.RolSuperId Then
        ' Token, expiration date and refresh token are read by three separate queries, each with
        ' the same user id and token type.
        Dim DbParams = New List(Of System.Data.Common.DbParameter) From {dm.Parameter(ConstGoogle.UserId, userId), dm.Parameter(ConstGoogle.TokenTypeText, tokenType)}
        token = dm.GetValue(ConstGoogle.ValueToken, DbParams)

        Dim DbParamsExpirationDate = New List(Of System.Data.Common.DbParameter) From {dm.Parameter(ConstGoogle.UserId, userId), dm.Parameter(ConstGoogle.TokenTypeText, tokenType)}
        Dim ExpirationDate As Date = dm.GetValue(ConstGoogle.ValueExpirationDate, DbParamsExpirationDate)

        Dim DbParamsRefreshToken = New List(Of System.Data.Common.DbParameter) From {dm.Parameter(ConstGoogle.UserId, userId), dm.Parameter(ConstGoogle.TokenTypeText, tokenType)}
        Dim refresh_token = dm.GetValue(ConstGoogle.ValueRefreshToken, DbParamsRefreshToken)

        ' Both the access token and the refresh token must be stored. Without them the user has
        ' not linked the service, and the translated SynchronizeText message is returned.
        If Not General.Util.IsBlank(token) AndAlso Not General.Util.IsBlank(refresh_token) Then 'si se Encuentra
          ' A token still valid now or later is returned as stored, with no call to Google.
          If Date.Compare(ExpirationDate, Date.Now) >= 0 Then Return True

          ' This refresh request goes through RestSharp directly, not APIActions; it sends client
          ' id, refresh token, grant type and client secret as form parameters.
          Dim clientRefresh = New RestSharp.RestClient(ConstGoogle.Google_Token_Url)
          Dim requestRefresh = New RestSharp.RestRequest(RestSharp.Method.POST)
          requestRefresh.AddHeader(ConstGoogle.ContentType, ConstGoogle.UrlEncoded)
          requestRefresh.AddParameter(ConstGoogle.ClientId, ClientId)
          requestRefresh.AddParameter(ConstGoogle.RefreshTokenText, refresh_token)
          requestRefresh.AddParameter(ConstGoogle.GranType, ConstGoogle.RefreshTokenText)
          requestRefresh.AddParameter(ConstGoogle.ClientSecret, ClientSecret)

          ' The reply is read as a flat dictionary. A reply with no access token, such as a
          ' refusal, takes the Else branch and asks the user to re-link.
          Dim response = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(clientRefresh.Execute(requestRefresh).Content)
          If response.ContainsKey(ConstGoogle.AccessToken) Then
            token = response(ConstGoogle.AccessToken).ToString

            Dim ParamsToken = New General.BaseCollection
            ParamsToken.Add(ConstGoogle.UserIdField, userId)
            ParamsToken.Add(ConstGoogle.TokenTypeField, tokenType)
            ParamsToken.Add(ConstGoogle.AccessTokenField, response(ConstGoogle.AccessToken).ToString)
            ParamsToken.Add(ConstGoogle.RefreshTokenField, refresh_token)
            ' Only the contact and calendar token types record a service scope; any other type is
            ' stored without one.
            If tokenType = ConstGoogle.GoogleContactToken Then
              ParamsToken.Add(ConstGoogle.ServiceText, ConstGoogle.GoogleContactsScope)
            ElseIf tokenType = ConstGoogle.GoogleCalendarToken Then
              ParamsToken.Add(ConstGoogle.ServiceText, ConstGoogle.GoogleCalendarScope)
            End If
            ' The expiry is now plus the seconds Google returned; for example, a value of 3600
            ' stored at 10:00 expires at 11:00.
            ParamsToken.Add(ConstGoogle.ExpirationDateToken, DateAdd(DateInterval.Second, CDbl(response(ConstGoogle.ExpainInToken)), Date.Now))
            ParamsToken.Add(ConstGoogle.ExternalAccountIdToken, DBNull.Value)

            ' The refreshed token counts as usable only once it is saved, so a failed write
            ' returns False even though token already holds the new value.
            If dm.ExecuteStored(ConstGoogle.usp_write_googletoken, ParamsToken) = True Then
              Return True
            Else
              errorMsg = tr.Translate(ConstGoogle.errorWriteToken, Localization.eTranslation_Areas.Security)
              Return False
            End If

          Else
            errorMsg = tr.Translate(ConstGoogle.UnlinkGoodleCalendarSorry, Localization.eTranslation_Areas.Security)
            token = ConstGoogle.EmptyText
            Return False
          End If
        Else
          errorMsg = tr.Translate(ConstGoogle.SynchronizeText, Localization.eTranslation_Areas.Security)
          token = ConstGoogle.EmptyText
          Return False
        End If
      Else
        errorMsg = tr.Translate(ConstGoogle.NoAccesToCalendar, Localization.eTranslation_Areas.Security)
        token = ConstGoogle.EmptyText
        Return False 'No access to the calendar
      End If
    Catch ex As Exception
      ' Any exception, including a failed refresh call or unparsable reply, returns a generic
      ' translated error, and the exception itself is not passed on.
      errorMsg = tr.Translate(ConstGoogle.errormesageExMessage, Localization.eTranslation_Areas.Security)
      Return False
    Finally
      ' The DataManager is closed on every path, including the early Return True for a token that
      ' is still valid.
      If dm IsNot Nothing Then dm.Close()
    End Try
  End Function


End Class
