' Wraps the SendinBlue v3 REST API in shared functions for contacts, templates, lists, attributes,
' senders, email campaigns and transactional email. Each endpoint function first calls
' CheckApiKey, then builds lists of HeaderApi and ParamApi objects and hands them to APIActions,
' which turns them into a RestSharp request and executes it synchronously. Results come back
' through two ByRef arguments: the raw IRestResponse in response, and Success plus LastException
' on the ProcessHelper Ret. A True return only means a request was sent, because the HTTP status
' is never inspected here, so callers must check response themselves. Exceptions are caught and
' stored on Ret instead of being rethrown.
Imports System.Web
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Localization
Imports OBRIVIA.Processing.ProcessManager
Imports OBRIVIA.SendinBlueResourcesTypes
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.General.Util
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports RestSharp

''' <summary>
''' Every function is Shared and each call builds its own header list, parameter list and REST
''' client, so calls share no data with one another.
''' </summary>
Public Class SendinBlue

#Region "Global Variables and Initialization"
    ''' <summary>
    ''' A name/value pair that APIActions copies onto the request as an HTTP header, in list order.
    ''' </summary>
    Public Class HeaderApi
        Public Property Name As String
        Public Property Value As String
    End Class
    ''' <summary>
    ''' One request parameter. APIActions treats Name as a switch: "application/json" sends Value as
    ''' the raw request body, "csv" sends ValueBytes as the body, and any other name becomes an
    ''' ordinary named parameter carrying Value.
    ''' </summary>
    Public Class ParamApi
        Public Property Name As String
        Public Property Value As String
        ''' <summary>
        ''' Read only when Name is "csv"; APIActions ignores it for every other name.
        ''' </summary>
        Public Property ValueBytes As Byte()
    End Class
#End Region

#Region "Global Resources Functions"
    ''' <summary>
    ''' Fetches email campaigns with a fixed maxID option and, if a response came back, stores
    ''' client-side script in Ret.JSCode that shows the raw response body in an alert. Returns True
    ''' once the call was made, whatever HTTP status the service returned.
    ''' </summary>
    Public Shared Function HelpDemo(ByVal Entity As Objects.EntityObject, ByRef Ret As ProcessHelper) As Boolean
        Dim response As IRestResponse = Nothing
        Try

            Dim nJson As New JObject
            ' The value is the string "9000"; GetEmailCampaigns turns it into a parameter named
            ' maxID, which a GET request carries in the query string as maxID=9000.
            nJson.Add("maxID", "9000")

            ' GetEmailCampaigns performs the key check and the request; when it fails it has
            ' already set Ret.Success and Ret.LastException.
            If GetEmailCampaigns(Ret, response, nJson) Then

                ' This check runs before response.Content is read below.
                If Not IsBlank(response) Then
                    ' Serializing the content string produces a quoted, escaped JavaScript string
                    ' literal, so quotes or line breaks in the body cannot break the generated
                    ' call. For content {"a":1} the script becomes alert("{\"a\":1}");.
                    Ret.JSCode = "alert(" & JsonConvert.SerializeObject(response.Content) & ");"
                End If

            Else
                ' The failure details stay as GetEmailCampaigns recorded them.
                Ret.Success = False
                Ret.LastException = Ret.LastException
                Return False
            End If

            Ret.Success = True
            Return True

        Catch ex As Exception

            ' Any unexpected error, for example while reading the response, is kept on Ret and
            ' reported as False.
            Ret.LastException = ex
            Return False

        End Try

    End Function
#End Region

#Region "Contacts Methods"
    ''' <summary>
    ''' Lists contacts with a GET. Every property of options becomes one request parameter, so the
    ''' caller controls paging and filtering; for example {"limit": 10, "offset": 20} is sent as
    ''' limit=10&amp;offset=20.
    ''' </summary>
    Public Shared Function GetContacts(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, options As JObject) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/contacts"
        ' Starts empty and is filled by CheckApiKey only when the integration is enabled and a key
        ' is configured.
        Dim sbApiKey As String = String.Empty
        ' Receives a translated message from CheckApiKey when the key check fails.
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim ApiParam As ParamApi
        Dim Params As New List(Of ParamApi)

        Try

            ' The key check comes before anything else, so a disabled or unconfigured integration
            ' fails without any network call.
            If CheckApiKey(sbApiKey, errorMsg) Then

                header = New HeaderApi()
                ' Asks the service for a JSON response; no Content-Type is set because this GET
                ' carries no body.
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)
                header = New HeaderApi()
                ' The service authenticates each request by this header. The key is sent on every
                ' call because no client is reused between calls.
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)

                ' options must not be Nothing: iterating it would throw, and the catch below would
                ' turn that into a False return.
                For Each o In options

                    ApiParam = New ParamApi()
                    ApiParam.Name = o.Key
                    ' CStr converts each JSON value to text, so values should be JSON primitives;
                    ' the number 10, for example, becomes "10".
                    ApiParam.Value = CStr(o.Value)
                    Params.Add(ApiParam)

                Next

                ' response is assigned only on this path; every early return leaves the caller's
                ' variable unchanged.
                response = APIActions(API_URL, headers, Params)

            Else

                Ret.Success = False
                ' The translated text from CheckApiKey becomes the exception the caller sees on
                ' Ret.
                Ret.LastException = New LocalizedException(errorMsg)
                Return False

            End If

            ' Success reflects only that the request was executed; any HTTP error from the service
            ' stays in response.
            Ret.Success = True
            Return True

        Catch ex As Exception

            Ret.Success = False
            Ret.LastException = ex
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Sends one contact as a JSON body with a POST to the contacts endpoint. The contact object is
    ''' serialized as it stands, so its property names and values must already match what the
    ''' service expects.
    ''' </summary>
    Public Shared Function CreateOrUpdateContact(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, nContact As SBContact) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/contacts"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim ApiParam As ParamApi
        Dim Params As New List(Of ParamApi)
        ' With Ignore, properties left as Nothing are left out of the JSON instead of being sent
        ' as null, so unset fields are simply absent from the body.
        Dim cSerializerSettings As New JsonSerializerSettings With {.NullValueHandling = NullValueHandling.Ignore}
        Dim stringJsonObject As String

        Try
            If CheckApiKey(sbApiKey, errorMsg) Then

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                ' Declares the body as JSON; the body itself comes from the ParamApi built below.
                header.Name = "Content-Type"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)
                ' Serialization happens before the parameter is built; an error here lands in the
                ' catch and returns False.
                stringJsonObject = JsonConvert.SerializeObject(nContact, cSerializerSettings)
                ApiParam = New ParamApi()
                ' APIActions looks for this exact name to send Value as the raw request body, and
                ' RestSharp also uses a body parameter's name as its content type.
                ApiParam.Name = "application/json"
                ApiParam.Value = stringJsonObject
                Params.Add(ApiParam)
                ' "POST" is passed as the exact upper-case text that APIActions compares against;
                ' any other spelling would fall back to GET.
                response = APIActions(API_URL, headers, Params, "POST")

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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
    ''' Deletes one contact, identified in the URL path by either its email or its id. When both are
    ''' supplied the email wins and contactId is ignored.
    ''' </summary>
    Public Shared Function DeleteContact(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, Optional contactEmail As String = Nothing, Optional contactId As String = Nothing) As Boolean

        ' The {0} placeholder receives the encoded email or the raw id.
        Const API_URL As String = "https://api.sendinblue.com/v3/contacts/{0}"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim Params As New List(Of ParamApi)

        Try

            If CheckApiKey(sbApiKey, errorMsg) Then

                Dim strContact As String = String.Empty

                ' IsBlank decides which identifier to use; a blank email falls through to the id.
                If IsBlank(contactEmail) Then

                    ' The id goes into the path unencoded, so it must already be URL-safe.
                    strContact = contactId

                Else

                    ' The email sits in the URL path, so it is URL-encoded first: "+" becomes %2b
                    ' and "@" becomes %40, which keeps them from being read as path or query
                    ' syntax.
                    strContact = HttpUtility.UrlEncode(contactEmail)

                End If

                ' Reached when both arguments are blank; the exception is caught below and
                ' reported through Ret as a failed call.
                If IsBlank(strContact) Then
                    Throw New ArgumentException("Ids or Emails Contacts are required.")
                End If

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)
                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)

                ' Params is empty, so the DELETE carries neither a body nor query parameters.
                response = APIActions(String.Format(API_URL, strContact), headers, Params, "DELETE")

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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

#Region "Templates Methods"
    ''' <summary>
    ''' Lists templates with a GET. As in GetContacts, each property of options becomes a query
    ''' parameter, so {"limit": 50} is sent as limit=50.
    ''' </summary>
    Public Shared Function GetTemplates(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, options As JObject) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/smtp/templates"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim ApiParam As ParamApi
        Dim Params As New List(Of ParamApi)

        Try

            If CheckApiKey(sbApiKey, errorMsg) Then

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)
                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)

                For Each o In options

                    ApiParam = New ParamApi()
                    ApiParam.Name = o.Key
                    ApiParam.Value = CStr(o.Value)
                    Params.Add(ApiParam)

                Next

                response = APIActions(API_URL, headers, Params)

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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

#Region "Lists Methods"
    ''' <summary>
    ''' Lists contact lists with a GET, either across the account or inside one folder. The query
    ''' options from options apply to both forms.
    ''' </summary>
    Public Shared Function GetLists(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, options As JObject, Optional folderId As Integer? = Nothing) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/contacts/lists"
        ' Folder-scoped form; folderId 7 gives the path .../contacts/folders/7/lists.
        Const API_URL_FOLDER As String = "https://api.sendinblue.com/v3/contacts/folders/{0}/lists"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim ApiParam As ParamApi
        Dim Params As New List(Of ParamApi)

        Try

            If CheckApiKey(sbApiKey, errorMsg) Then

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)
                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)

                For Each o In options

                    ApiParam = New ParamApi()
                    ApiParam.Name = o.Key
                    ApiParam.Value = CStr(o.Value)
                    Params.Add(ApiParam)

                Next

                Dim URL As String = String.Empty

                ' When IsBlank treats the folder id as present, the folder path is used; otherwise
                ' the account-wide list endpoint is used.
                If Not IsBlank(folderId) Then

                    ' String.Format writes the nullable's value, so 7 becomes "7" in the path.
                    URL = String.Format(API_URL_FOLDER, folderId)

                Else

                    URL = API_URL

                End If

                response = APIActions(URL, headers, Params)

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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
    ''' Creates a contact list inside a folder with a POST whose JSON body holds the name and the
    ''' folder id. folderId is required here, unlike in GetLists.
    ''' </summary>
    Public Shared Function CreateList(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, listName As String, folderId As Integer) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/contacts/lists"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim ApiParam As ParamApi
        Dim Params As New List(Of ParamApi)

        Try
            If CheckApiKey(sbApiKey, errorMsg) Then

                ' Built as a JObject rather than a typed class, so the body holds exactly these
                ' two properties, e.g. {"name": "Newsletter", "folderId": 3}.
                Dim objCreateList As New JObject From {
                    {"name", listName},
                    {"folderId", folderId}
                }

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "Content-Type"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)

                ApiParam = New ParamApi()
                ApiParam.Name = "application/json"
                ' JObject.ToString writes indented JSON; the line breaks travel with the body and
                ' it is still valid JSON.
                ApiParam.Value = objCreateList.ToString
                Params.Add(ApiParam)

                response = APIActions(API_URL, headers, Params, "POST")

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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
    ''' Renames and moves a list in one PUT. Both name and folder id are always sent, so a caller
    ''' who only wants to rename must still pass the current folder id.
    ''' </summary>
    Public Shared Function UpdateList(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, listId As Integer, newListName As String, newFolderId As Integer) As Boolean

        ' listId fills {0}; 12 gives .../contacts/lists/12.
        Const API_URL As String = "https://api.sendinblue.com/v3/contacts/lists/{0}"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim ApiParam As ParamApi
        Dim Params As New List(Of ParamApi)

        Try
            If CheckApiKey(sbApiKey, errorMsg) Then

                Dim objUpdateList As New JObject From {
                    {"name", newListName},
                    {"folderId", newFolderId}
                }

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "Content-Type"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)

                ApiParam = New ParamApi()
                ApiParam.Name = "application/json"
                ApiParam.Value = objUpdateList.ToString
                Params.Add(ApiParam)

                ' PUT, the same verb that UpdateEmailCampaign and UpdateEmailCampaignStatus use
                ' for changes.
                response = APIActions(String.Format(API_URL, listId), headers, Params, "PUT")

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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
    ''' Deletes a list by id with a DELETE and no body, so only the Accept and api-key headers are
    ''' set.
    ''' </summary>
    Public Shared Function DeleteList(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, listId As Integer) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/contacts/lists/{0}"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim Params As New List(Of ParamApi)

        Try

            If CheckApiKey(sbApiKey, errorMsg) Then

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)
                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)

                response = APIActions(String.Format(API_URL, listId), headers, Params, "DELETE")

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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
    ''' Adds contacts to a list by POSTing either a collection of ids or a collection of emails. At
    ''' least one must be given, and when both are given only the ids are sent.
    ''' </summary>
    Public Shared Function AddContactsToList(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, listId As Integer, Optional IdsContacts As SBContactIds = Nothing, Optional emailsContacts As SBContactEmails = Nothing) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/contacts/lists/{0}/contacts/add"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim ApiParam As ParamApi
        Dim Params As New List(Of ParamApi)
        Dim cSerializerSettings As New JsonSerializerSettings With {.NullValueHandling = NullValueHandling.Ignore}
        ' Declared as Object but always receives the string returned by SerializeObject, so the
        ' ToString call below returns that same text.
        Dim stringJsonObject As Object

        Try

            If CheckApiKey(sbApiKey, errorMsg) Then

                ' Checked inside the key-check branch, so a missing key is reported before missing
                ' contacts.
                If IsBlank(IdsContacts) AndAlso IsBlank(emailsContacts) Then
                    Throw New ArgumentException("Ids or Emails Contacts are required.")
                End If
                ' Ids take precedence: emailsContacts is not used once IdsContacts is present.
                If Not IsBlank(IdsContacts) Then

                    ' Serialized with nulls ignored, so only the populated properties of the
                    ' collection appear in the body.
                    stringJsonObject = JsonConvert.SerializeObject(IdsContacts, cSerializerSettings)

                Else

                    stringJsonObject = JsonConvert.SerializeObject(emailsContacts, cSerializerSettings)

                End If

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "Content-Type"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)

                ApiParam = New ParamApi()
                ApiParam.Name = "application/json"
                ApiParam.Value = stringJsonObject.ToString
                Params.Add(ApiParam)

                ' The list id goes into the path and the contacts into the body; listId 4 posts to
                ' .../contacts/lists/4/contacts/add.
                response = APIActions(String.Format(API_URL, listId), headers, Params, "POST")

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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
    ''' Removes contacts from a list by POSTing ids, emails, or an instruction to remove everyone.
    ''' deleteAll takes priority over both collections, which are then ignored and need not be
    ''' supplied.
    ''' </summary>
    Public Shared Function DeleteContactsFromList(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, listId As Integer, Optional IdsContacts As SBContactIds = Nothing, Optional emailsContacts As SBContactEmails = Nothing, Optional deleteAll As Boolean = False) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/contacts/lists/{0}/contacts/remove"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim ApiParam As ParamApi
        Dim Params As New List(Of ParamApi)
        Dim cSerializerSettings As New JsonSerializerSettings With {.NullValueHandling = NullValueHandling.Ignore}
        Dim stringJsonObject As Object

        Try

            If CheckApiKey(sbApiKey, errorMsg) Then

                If deleteAll Then

                    ' The body {"all": true} is built directly, and no contact argument is checked
                    ' on this path.
                    stringJsonObject = (New JObject From {{"all", True}}).ToString

                Else

                    ' Without deleteAll, the same rule as in AddContactsToList applies: one
                    ' collection is required and ids win when both are present.
                    If IsBlank(IdsContacts) AndAlso IsBlank(emailsContacts) Then
                        Throw New ArgumentException("Ids or Emails Contacts are required.")
                    End If
                    If Not IsBlank(IdsContacts) Then

                        stringJsonObject = JsonConvert.SerializeObject(IdsContacts, cSerializerSettings)

                    Else

                        stringJsonObject = JsonConvert.SerializeObject(emailsContacts, cSerializerSettings)

                    End If

                End If

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "Content-Type"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)

                ApiParam = New ParamApi()
                ApiParam.Name = "application/json"
                ApiParam.Value = stringJsonObject.ToString
                Params.Add(ApiParam)

                ' Removal is a POST with a body to the remove path, not a DELETE.
                response = APIActions(String.Format(API_URL, listId), headers, Params, "POST")

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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

#Region "Attributes Methods"
    ''' <summary>
    ''' Reads every contact attribute definition with a plain GET that takes no options.
    ''' </summary>
    Public Shared Function GetContactAttributes(ByRef Ret As ProcessHelper, ByRef response As IRestResponse) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/contacts/attributes"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim Params As New List(Of ParamApi)

        Try
            If CheckApiKey(sbApiKey, errorMsg) Then

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)
                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)
                response = APIActions(API_URL, headers, Params)

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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
    ''' Creates a contact attribute: category and name travel in the URL path, the settings in the
    ''' JSON body. Category and name are inserted unencoded, so "normal" and "AGE" give
    ''' .../contacts/attributes/normal/AGE, and both must be URL-safe.
    ''' </summary>
    Public Shared Function CreateContactAttribute(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, attributeCategory As String, attributeName As String, attributeOptions As SBContactAttribute) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/contacts/attributes/{0}/{1}"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim ApiParam As ParamApi
        Dim Params As New List(Of ParamApi)
        Dim cSerializerSettings As New JsonSerializerSettings With {.NullValueHandling = NullValueHandling.Ignore}
        Dim stringJsonObject As String
        Try
            If CheckApiKey(sbApiKey, errorMsg) Then
                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "Content-Type"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)
                ' An attributeOptions of Nothing serializes to the text null, and that text is
                ' then sent as the body.
                stringJsonObject = JsonConvert.SerializeObject(attributeOptions, cSerializerSettings)
                ApiParam = New ParamApi()
                ApiParam.Name = "application/json"
                ApiParam.Value = stringJsonObject
                Params.Add(ApiParam)
                response = APIActions(String.Format(API_URL, attributeCategory, attributeName), headers, Params, "POST")

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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

#Region "Senders Methods"
    ''' <summary>
    ''' Lists the senders configured on the account with a GET and no parameters.
    ''' </summary>
    Public Shared Function GetSenders(ByRef Ret As ProcessHelper, ByRef response As IRestResponse) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/senders"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim Params As New List(Of ParamApi)

        Try

            If CheckApiKey(sbApiKey, errorMsg) Then

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)

                response = APIActions(API_URL, headers, Params)

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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

#Region "Email Campaign Methods"
    ''' <summary>
    ''' Lists email campaigns; HelpDemo relies on this call. Each property of options is sent as a
    ''' query parameter, so filters and paging are entirely up to the caller.
    ''' </summary>
    Public Shared Function GetEmailCampaigns(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, options As JObject) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/emailCampaigns"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim ApiParam As ParamApi
        Dim Params As New List(Of ParamApi)

        Try

            If CheckApiKey(sbApiKey, errorMsg) Then

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)

                For Each o In options

                    ApiParam = New ParamApi()
                    ApiParam.Name = o.Key
                    ApiParam.Value = CStr(o.Value)
                    Params.Add(ApiParam)

                Next

                response = APIActions(API_URL, headers, Params)

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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
    ''' Fetches one campaign by id with a GET on that campaign's own path, so id 15 gives
    ''' .../emailCampaigns/15; no query options are accepted.
    ''' </summary>
    Public Shared Function GetEmailCampaignsReport(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, campaignId As Integer) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/emailCampaigns/{0}"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim Params As New List(Of ParamApi)

        Try

            If CheckApiKey(sbApiKey, errorMsg) Then

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)

                response = APIActions(String.Format(API_URL, campaignId), headers, Params)

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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
    ''' Creates an email campaign by POSTing the serialized SBEmailCampaign. Properties left as
    ''' Nothing are omitted, so the caller sets only what the campaign needs.
    ''' </summary>
    Public Shared Function CreateEmailCampaign(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, nEmailCampaign As SBEmailCampaign) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/emailCampaigns"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim ApiParam As ParamApi
        Dim Params As New List(Of ParamApi)
        Dim cSerializerSettings As New JsonSerializerSettings With {.NullValueHandling = NullValueHandling.Ignore}
        Dim stringJsonObject As String

        Try

            If CheckApiKey(sbApiKey, errorMsg) Then

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "Content-Type"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)

                ' JSON keys come from SBEmailCampaign's property names, or from attributes on that
                ' type, so they must match the service's field names.
                stringJsonObject = JsonConvert.SerializeObject(nEmailCampaign, cSerializerSettings)

                ApiParam = New ParamApi()
                ApiParam.Name = "application/json"
                ApiParam.Value = stringJsonObject
                Params.Add(ApiParam)

                response = APIActions(API_URL, headers, Params, "POST")

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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
    ''' Updates an existing campaign using the same SBEmailCampaign type as creation. Because nulls
    ''' are dropped, only the properties the caller has set appear in the body.
    ''' </summary>
    Public Shared Function UpdateEmailCampaign(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, emailCampaignId As Integer, nEmailCampaign As SBEmailCampaign) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/emailCampaigns/{0}"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim ApiParam As ParamApi
        Dim Params As New List(Of ParamApi)
        Dim cSerializerSettings As New JsonSerializerSettings With {.NullValueHandling = NullValueHandling.Ignore}
        Dim stringJsonObject As String

        Try

            If CheckApiKey(sbApiKey, errorMsg) Then

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "Content-Type"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)

                stringJsonObject = JsonConvert.SerializeObject(nEmailCampaign, cSerializerSettings)

                ApiParam = New ParamApi()
                ApiParam.Name = "application/json"
                ApiParam.Value = stringJsonObject
                Params.Add(ApiParam)

                ' The HTTP method used here is PUT, the one the service updates a campaign with.
                response = APIActions(String.Format(API_URL, emailCampaignId), headers, Params, "PUT")

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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
    ''' Changes a campaign's status with a PUT to its status path. The status text is passed through
    ''' unchecked, so it must already be a value the service recognises.
    ''' </summary>
    Public Shared Function UpdateEmailCampaignStatus(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, emailCampaignId As Integer, status As String) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/emailCampaigns/{0}/status"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim ApiParam As ParamApi
        Dim Params As New List(Of ParamApi)
        Dim cSerializerSettings As New JsonSerializerSettings With {.NullValueHandling = NullValueHandling.Ignore}

        Try

            If CheckApiKey(sbApiKey, errorMsg) Then

                ' A JObject with exactly one property, giving the body {"status": ...} with the
                ' caller's text.
                Dim objStatus As New JObject From {
                    {"status", status}
                }

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "Content-Type"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)

                ApiParam = New ParamApi()
                ApiParam.Name = "application/json"
                ApiParam.Value = objStatus.ToString
                Params.Add(ApiParam)

                ' The campaign id goes into the path; 15 gives .../emailCampaigns/15/status.
                response = APIActions(String.Format(API_URL, emailCampaignId), headers, Params, "PUT")

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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
    ''' Triggers sending of a campaign with a POST to its sendNow path. Params is empty and no
    ''' Content-Type header is added, so the request carries no body.
    ''' </summary>
    Public Shared Function EmailCampaignSendNow(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, emailCampaignId As Integer) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/emailCampaigns/{0}/sendNow"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim Params As New List(Of ParamApi)
        Dim cSerializerSettings As New JsonSerializerSettings With {.NullValueHandling = NullValueHandling.Ignore}

        Try

            If CheckApiKey(sbApiKey, errorMsg) Then

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)

                response = APIActions(String.Format(API_URL, emailCampaignId), headers, Params, "POST")

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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
    ''' Deletes a campaign by id with a DELETE that carries no body.
    ''' </summary>
    Public Shared Function DeleteEmailCampaign(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, emailCampaignId As Integer) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/emailCampaigns/{0}"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim Params As New List(Of ParamApi)

        Try

            If CheckApiKey(sbApiKey, errorMsg) Then

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)

                response = APIActions(String.Format(API_URL, emailCampaignId), headers, Params, "DELETE")

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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
    ''' POSTs to one campaign's sendReport path, with the body being whatever SBSendReport
    ''' serializes to, minus null properties.
    ''' </summary>
    Public Shared Function SendEmailCampaignReport(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, campaignId As Integer, emails As SBSendReport) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/emailCampaigns/{0}/sendReport"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim ApiParam As ParamApi
        Dim Params As New List(Of ParamApi)
        Dim cSerializerSettings As New JsonSerializerSettings With {.NullValueHandling = NullValueHandling.Ignore}
        Dim stringJsonObject As String

        Try

            If CheckApiKey(sbApiKey, errorMsg) Then

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "Content-Type"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)

                stringJsonObject = JsonConvert.SerializeObject(emails, cSerializerSettings)

                ApiParam = New ParamApi()
                ApiParam.Name = "application/json"
                ApiParam.Value = stringJsonObject
                Params.Add(ApiParam)

                ' campaignId 15 posts to .../emailCampaigns/15/sendReport.
                response = APIActions(String.Format(API_URL, campaignId), headers, Params, "POST")

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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

#Region "Transactional Emails Methods"
    ''' <summary>
    ''' Sends one transactional email by POSTing the serialized SBTransactionalEmail to the SMTP
    ''' email endpoint, after renaming keys in the JSON text.
    ''' </summary>
    Public Shared Function SendTransactionalEmail(ByRef Ret As ProcessHelper, ByRef response As IRestResponse, nTransactionalEmail As SBTransactionalEmail) As Boolean

        Const API_URL As String = "https://api.sendinblue.com/v3/smtp/email"
        Dim sbApiKey As String = String.Empty
        Dim errorMsg As String = String.Empty
        Dim header As HeaderApi
        Dim headers As New List(Of HeaderApi)
        Dim ApiParam As ParamApi
        Dim Params As New List(Of ParamApi)
        Dim cSerializerSettings As New JsonSerializerSettings With {.NullValueHandling = NullValueHandling.Ignore}
        Dim stringJsonObject As String

        Try

            If CheckApiKey(sbApiKey, errorMsg) Then

                header = New HeaderApi()
                header.Name = "Accept"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "Content-Type"
                header.Value = "application/json"
                headers.Add(header)

                header = New HeaderApi()
                header.Name = "api-key"
                header.Value = sbApiKey
                headers.Add(header)

                ' The renaming is a plain text replace over the whole JSON, so the key bccEmail is
                ' sent as bcc. The same text inside any string value is replaced as well.
                stringJsonObject = JsonConvert.SerializeObject(nTransactionalEmail, cSerializerSettings).Replace("replyTo", "replyTo").Replace("bccEmail", "bcc")

                ApiParam = New ParamApi()
                ApiParam.Name = "application/json"
                ApiParam.Value = stringJsonObject
                Params.Add(ApiParam)

                response = APIActions(API_URL, headers, Params, "POST")

            Else

                Ret.Success = False
                Ret.LastException = New LocalizedException(errorMsg)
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

#Region "Helpers"
    ''' <summary>
    ''' Every endpoint function passes through this check. It reads the enabled flag and the key
    ''' from Config.AppSettings and hands the key back through sbApiKey. It returns True only when
    ''' the flag converts to True and the key is not blank; otherwise errorMsg gets a translated
    ''' instruction and sbApiKey is left as it was.
    ''' </summary>
    Public Shared Function CheckApiKey(ByRef sbApiKey As String, ByRef errorMsg As String) As Boolean

        ' A new Translator is made on each call; it is used only on the failure paths.
        Dim _Translator As New Translator

        Try

            ' Both settings are read inside Try, so a setting that cannot be read produces the
            ' same message as a disabled integration.
            Dim sbActivated As String = Config.AppSettings("SendinBlue_Sync_Enabled").Value
            Dim sbKey As String = Config.AppSettings("SendinBlue_Sync_ApiKey").Value

            ' CBool accepts text such as "True", "False" or a number: "1" enables and "0"
            ' disables, while text it cannot convert throws into the catch below.
            If CBool(sbActivated) AndAlso Not IsBlank(sbKey) Then

                sbApiKey = sbKey

            Else

                ' Translated for the Commerce area; the caller wraps it in a LocalizedException.
                errorMsg = _Translator.Translate("Api key not set. Go to sign Settings->Generic Settings->SendinBlue settings and enter a valid SendinBlue api key.", eTranslation_Areas.Commerce)
                Return False

            End If

            Return True

        Catch ex As Exception

            ' Any failure while reading or converting the settings gives the same message, so the
            ' caller cannot tell a missing setting from a disabled one.
            errorMsg = _Translator.Translate("Api key not set. Go to sign Settings->Generic Settings->SendinBlue settings and enter a valid SendinBlue api key.", eTranslation_Areas.Commerce)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Executes one HTTP request and returns RestSharp's response. MethodType picks the verb,
    ''' headers are copied as given, and each ParamApi goes either to the body or to the named
    ''' parameters depending on its Name.
    ''' </summary>
    Public Shared Function APIActions(ByVal API_URL As String, ByVal headers As List(Of HeaderApi), ByVal Params As List(Of ParamApi), Optional MethodType As String = "GET") As IRestResponse

        ' A new client is built for every call, using the full endpoint URL as its base. The
        ' request itself carries no resource path, so any path or query in API_URL is used as
        ' given.
        ' The setting SendinBlue_Sync_ApiUrl, where present, replaces the service's address (the stand-in here).
        If Config.AppSettings.Contains("SendinBlue_Sync_ApiUrl") Then API_URL = API_URL.Replace("https://api.sendinblue.com/v3", Config.AppSettings("SendinBlue_Sync_ApiUrl").Value)
        Dim nClient As New RestClient(API_URL)
        Dim nRequest As New RestRequest()

        ' The comparison is exact and case-sensitive. Only "POST", "PUT" and "DELETE" are
        ' recognised; anything else, including "post" or Nothing, sends a GET.
        If MethodType = "POST" Then
            nRequest.Method = Method.POST
        ElseIf MethodType = "PUT" Then
            nRequest.Method = Method.PUT
        ElseIf MethodType = "DELETE" Then
            nRequest.Method = Method.DELETE
        Else
            nRequest.Method = Method.GET
        End If

        ' Headers are added in list order, and every caller here puts Accept first and api-key
        ' last.
        For Each H In headers
            nRequest.AddHeader(H.Name, H.Value)
        Next

        If Not Params.ToString = String.Empty Then
            ' Parameters are handled in list order. Each caller here sends either a single body
            ' parameter or a set of named options, never both.
            For Each P In Params
                If P.Name = "application/json" Then
                    ' A RequestBody parameter makes RestSharp send Value as the entire body, with
                    ' the parameter name as its content type.
                    nRequest.AddParameter(P.Name, P.Value, ParameterType.RequestBody)
                ElseIf P.Name = "csv" Then
                    ' The same body handling, but with raw bytes from ValueBytes; Value is ignored
                    ' for this name.
                    nRequest.AddParameter(P.Name, P.ValueBytes, ParameterType.RequestBody)
                Else
                    ' A plain named parameter; on a GET, RestSharp appends it to the query string,
                    ' so name limit with value 10 becomes limit=10.
                    nRequest.AddParameter(P.Name, P.Value)
                End If
            Next
        End If

        'Return result
        Return nClient.Execute(nRequest)

    End Function
#End Region

End Class
