Imports MailChimp.Net
Imports MailChimp.Net.Models
Imports MailChimp.Net.Core
Imports OBRIVIA.Objects
Imports OBRIVIA.Data
Imports OBRIVIA.Processing.ProcessManager
Imports OBRIVIA.Localization
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.SQL
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Web
Imports System.Text

''' <summary>
''' All members are Shared and the class keeps no fields, so each call stands alone. State lives
''' only in the data store, in the entity objects passed in and in the ProcessHelper that each
''' public method fills. Each method that talks to MailChimp builds its own MailChimpManager from
''' the key it is given.
''' </summary>
Public Class ElvavelMailChimp

#Region " Objects & Contacts "

    ''' <summary>
    ''' Saves a new object-contacts configuration record and removes older rows matching its values.
    ''' It then registers two related-object link rows for the object type the record names and
    ''' builds potential contacts from the record. Returns True only when both the insert and
    ''' GeneratePotentialContacts succeed. Any exception is caught and stored in Ret.LastException.
    ''' </summary>
    Public Shared Function InsertObjectContact(ByVal Entity As EntityObject, ByVal Ret As ProcessHelper) As Boolean
        Try
            ' A record that may not be inserted stops here before any write, so none of the steps
            ' below run.
            If Not Entity.CanInsert Then
                Ret.LastException = New LocalizedException(fg.BG, LocalizedException.SeverityTypes.Code)
                Return False
            End If

            ' The delete and the link inserts below run only after this insert succeeds. A failed
            ' insert returns the entity's own exception.
            If Entity.InsertProcess(Entity.TableName, Settings.ObjectSettings.eUpdateType.Standard, fg.i_) Then

                'delete old objects contacts with the same ParentId
                Dim remove_ocSQL As String = String.Format(fg.Cr_, EscapeSql(Entity(fg.CS)), EscapeSql(Entity(fg.a_C)))
                ' Both values come from the record just inserted and pass through EscapeSql before
                ' they are formatted into the statement. The statement's result is not checked, so
                ' the method goes on either way.
                Entity.DataManager.ExecuteSql(remove_ocSQL)

                ' fill potential contacts linked to this object
                Dim aExplorer As New EntityObject(fg.Cs_, Ret.ConfToken, Entity.DataManager)
                ' A second entity of the type named by the record is built only to read its
                ' ParentName and Name, which become the object names of the two link rows.
                Dim objContact As New EntityObject(CStr(Entity(fg.a_C)), Ret.ConfToken)

                aExplorer(fg.a_C) = objContact.ParentName 'List.ObjectName
                aExplorer(fg.a_u_) = fg.CT ' Related object (List) join
                aExplorer(fg.Ct_) = fg.CU ' Related object (List) sql sentence
                aExplorer(fg.Cu_) = 1 'disabled

                ' Writes the first link row, for the parent object. The same aExplorer is reused
                ' below with only three fields changed, so the field set to 1 above is still 1 in
                ' the second row.
                aExplorer.Insert()

                aExplorer(fg.a_C) = objContact.Name ' === Contact.ObjectName
                aExplorer(fg.a_u_) = fg.CV ' Related object (Contact) join
                aExplorer(fg.Ct_) = fg.Cv_ ' Related object (Contact) sql sentence

                ' Writes the second link row, for the contact object itself. Neither Insert result
                ' is checked.
                aExplorer.Insert()

                ' Contacts are generated from the saved record itself, so the field values it was
                ' inserted with decide which source columns are read.
                If GeneratePotentialContacts(Entity, Ret) Then
                    Ret.Success = True
                    Ret.JSCode = fg.CW
                    Return True
                Else
                    Ret.Success = False
                    Return False
                End If
            Else
                Ret.Success = False
                Ret.LastException = Entity.LastException
                Return False
            End If
        Catch UnhandledException As Exception
            Ret.Success = False
            Ret.LastException = UnhandledException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Turns each row of source data into a potential-contact entry by calling one stored procedure
    ''' per row. The record passed in acts as a map: for most keys it holds the name of a source
    ''' column, and dr(Entity(key)) reads that column from the current row. Returns False at the
    ''' first failing call. Returns True once every row with a value in the first mapped column has
    ''' been sent.
    ''' </summary>
    Public Shared Function GeneratePotentialContacts(ByVal Entity As EntityObject, ByVal Ret As ProcessHelper) As Boolean
        Dim SubDs As DataManager = Nothing
        Try

            ' SubDs is a DataManager of its own and is closed in Finally. Only the entity built
            ' just below is bound to it; the stored-procedure calls go through Entity.DataManager.
            SubDs = New DataManager(fg.b_o_, False, Nothing)

            ' object contacts record
            Dim aObjContact As New EntityObject(CStr(Entity(fg.a_C)), Ret.ConfToken, SubDs)

            'get data from view selector or all the data
            Dim dat As DataTable = Nothing
            ' When this field has no value, the whole parent collection is paged. When it has one,
            ' that value is passed as the view to GetDataView.
            If Util.IsBlank(Entity(fg.Cw_)) Then
                Dim aObjs As New EntityCollection(aObjContact.ParentName, Ret.ConfToken)
                'CAUTION!  ObjectLimit is configured to 1000 contacts
                dat = aObjs.GetPageData(0, 1000, False, fg.i_)
            Else
                Dim aObjs As New EntityCollection(aObjContact.ParentName, Ret.ConfToken)
                ' A named view is read with the arguments 0 and 5000, the same pair
                ' SendCampaignWithSegment passes, where the unfiltered read uses 1000.
                dat = aObjs.GetDataView(CStr(Entity(fg.Cw_)), 0, 5000, fg.i_, fg.i_)
            End If

            'Create potential contacts record for EACH DATA ROW
            For Each dr In dat.Rows
                ' A row is skipped when the column named under this first key is blank in that
                ' row. Example: if the mapping names column "ColA" and a row's ColA is empty, that
                ' row produces no entry and the loop moves to the next one.
                If Not Util.IsBlank(dr(Entity(fg.CX))) Then
                    Dim c As New BaseCollection
                    c.Add(fg.CX, dr(Entity(fg.CX)))
                    c.Add(fg.a_C, Entity(fg.a_C))

                    ' only these are required
                    c.Add(fg.CS, dr(Entity(fg.CS)))
                    ' Unlike the optional keys below, these mappings have no fallback to DBNull;
                    ' the row is always indexed by whatever the record holds.
                    c.Add(fg.Cx_, dr(Entity(fg.Cx_)))

                    ' optional 
                    If Util.IsBlank(Entity(fg.CY)) Then
                        c.Add(fg.CY, DBNull.Value)
                    Else
                        c.Add(fg.CY, dr(Entity(fg.CY)))
                    End If
                    If Util.IsBlank(Entity(fg.Cy_)) Then
                        c.Add(fg.Cy_, DBNull.Value)
                    Else
                        c.Add(fg.Cy_, dr(Entity(fg.Cy_)))
                    End If
                    If Util.IsBlank(Entity(fg.CZ)) Then
                        c.Add(fg.CZ, DBNull.Value)
                    Else
                        c.Add(fg.CZ, dr(Entity(fg.CZ)))
                    End If
                    If Util.IsBlank(Entity(fg.Cz_)) Then
                        c.Add(fg.Cz_, DBNull.Value)
                    Else
                        c.Add(fg.Cz_, dr(Entity(fg.Cz_)))
                    End If
                    If Util.IsBlank(Entity(fg.c_A)) Then
                        c.Add(fg.c_A, DBNull.Value)
                    Else
                        c.Add(fg.c_A, dr(Entity(fg.c_A)))
                    End If
                    If Util.IsBlank(Entity(fg.c_a_)) Then
                        c.Add(fg.c_a_, DBNull.Value)
                    Else
                        c.Add(fg.c_a_, dr(Entity(fg.c_a_)))
                    End If
                    If Util.IsBlank(Entity(fg.c_B)) Then
                        c.Add(fg.c_B, DBNull.Value)
                    Else
                        c.Add(fg.c_B, dr(Entity(fg.c_B)))
                    End If
                    ' From here the values come from the record itself, not from the row, so every
                    ' entry from one call shares them. Only the language key falls back to DBNull
                    ' when blank.
                    c.Add(fg.a_d_, Entity(fg.a_d_))
                    If Util.IsBlank(Entity(fg.c_b_)) Then
                        c.Add(fg.c_b_, DBNull.Value)
                    Else
                        c.Add(fg.c_b_, Entity(fg.c_b_))
                    End If
                    c.Add(fg.c_C, Entity(fg.c_C))
                    ' The last parameter is always 0 here. CreateContactAndUploadToMailChimpList
                    ' passes its IsChanged argument, or DBNull, under the same key.
                    c.Add(fg.c_c_, 0)

                    ' Uses the same stored procedure and parameter keys as
                    ' CreateContactAndUploadToMailChimpList, so both paths produce entries of one
                    ' shape. A False result stops the loop at once and leaves Ret.LastException
                    ' untouched.
                    If Not Entity.DataManager.ExecuteStored(fg.c_D, c) Then
                        Ret.Success = False
                        Return False
                    End If
                End If
            Next

            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.LastException = ex
            Return False
        Finally
            ' Runs on every exit, including the early Return inside the loop.
            If SubDs IsNot Nothing Then SubDs.Close()

        End Try
    End Function

    ''' <summary>
    ''' Loads the object-contacts record by its id and delegates to GeneratePotentialContacts, for
    ''' callers that hold only the id. The record is built on SubDs, which Finally closes after the
    ''' delegate returns.
    ''' </summary>
    Public Shared Function GeneratePotentialContacts_Param(ByVal ObjectsContactsRegId As String, ByVal Ret As ProcessHelper) As Boolean
        Dim SubDs As DataManager = Nothing
        Try

            SubDs = New DataManager(fg.C, False, Nothing)

            ' object contacts record
            Dim ObjectContact As New EntityObject(fg.c_d_, String.Format(fg.c_E, EscapeSql(ObjectsContactsRegId)), Ret.ConfToken, SubDs)

            ' On success this sets the same JSCode as InsertObjectContact, so both entry points
            ' end the same way for the caller.
            If GeneratePotentialContacts(ObjectContact, Ret) Then
                Ret.Success = True
                Ret.JSCode = fg.CW
                Return True
            Else
                Ret.Success = False
                Return False
            End If
        Catch ex As Exception
            Ret.LastException = ex
            Return False
        Finally
            If SubDs IsNot Nothing Then SubDs.Close()

        End Try
    End Function

    ''' <summary>
    ''' Writes one potential-contact entry from loose arguments through the same stored procedure
    ''' GeneratePotentialContacts uses. When a list id is given, it then loads that contact back by
    ''' address and pushes it to MailChimp through UploadPotentialContacts. Every blank argument is
    ''' sent as DBNull, including IsChanged, which GeneratePotentialContacts always sends as 0.
    ''' EmailAddress is ByRef but is only read.
    ''' </summary>
    Public Shared Function CreateContactAndUploadToMailChimpList(ByRef EmailAddress As String, ByVal ObjectName As Object, ByVal ObjectId As Object, _
                                                                      ByVal Fname As Object, ByVal LName As Object, ByVal Addr1 As Object, ByVal Addr2 As Object, _
                                                                      ByVal City As Object, ByVal State As Object, ByVal Zip As Object, ByVal Country As Object, _
                                                                  ByVal Status As Object, ByVal Language As Object, ByVal Vip As Object, ByVal IsChanged As Object, ByVal ListId As String, ByVal Ret As ProcessHelper) As Boolean

        ' SubDs is created before Try, so a failure in this constructor reaches the caller instead
        ' of Ret. Once created, it is closed in Finally on every path.
        Dim SubDs As New DataManager(fg.C, False, Nothing)
        Try

            Dim c As New BaseCollection
            c.Add(fg.CX, EmailAddress)
            If Util.IsBlank(ObjectName) Then
                c.Add(fg.a_C, DBNull.Value)
            Else
                c.Add(fg.a_C, ObjectName)
            End If
            If Util.IsBlank(ObjectId) Then
                c.Add(fg.CS, DBNull.Value)
            Else
                c.Add(fg.CS, ObjectId)
            End If
            If Util.IsBlank(Fname) Then
                c.Add(fg.Cx_, DBNull.Value)
            Else
                c.Add(fg.Cx_, Fname)
            End If
            If Util.IsBlank(LName) Then
                c.Add(fg.CY, DBNull.Value)
            Else
                c.Add(fg.CY, LName)
            End If
            If Util.IsBlank(Addr1) Then
                c.Add(fg.Cy_, DBNull.Value)
            Else
                c.Add(fg.Cy_, Addr1)
            End If
            If Util.IsBlank(Addr2) Then
                c.Add(fg.CZ, DBNull.Value)
            Else
                c.Add(fg.CZ, Addr2)
            End If
            If Util.IsBlank(City) Then
                c.Add(fg.Cz_, DBNull.Value)
            Else
                c.Add(fg.Cz_, City)
            End If
            If Util.IsBlank(State) Then
                c.Add(fg.c_A, DBNull.Value)
            Else
                c.Add(fg.c_A, State)
            End If
            If Util.IsBlank(Zip) Then
                c.Add(fg.c_a_, DBNull.Value)
            Else
                c.Add(fg.c_a_, Zip)
            End If
            If Util.IsBlank(Country) Then
                c.Add(fg.c_B, DBNull.Value)
            Else
                c.Add(fg.c_B, Country)
            End If
            If Util.IsBlank(Status) Then
                c.Add(fg.a_d_, DBNull.Value)
            Else
                c.Add(fg.a_d_, Status)
            End If
            If Util.IsBlank(Language) Then
                c.Add(fg.c_b_, DBNull.Value)
            Else
                c.Add(fg.c_b_, Language)
            End If
            If Util.IsBlank(Vip) Then
                c.Add(fg.c_C, DBNull.Value)
            Else
                c.Add(fg.c_C, Vip)
            End If
            If Util.IsBlank(IsChanged) Then
                c.Add(fg.c_c_, DBNull.Value)
            Else
                c.Add(fg.c_c_, IsChanged)
            End If

            ' A False result returns without any upload and without setting Ret.LastException.
            If Not SubDs.ExecuteStored(fg.c_D, c) Then
                Ret.Success = False
                Return False
            End If

            ' upload to Mailchimp list
            If Not Util.IsBlank(ListId) Then
                ' The collection is filtered by the escaped address, so every stored entry
                ' matching that filter is uploaded. The collection is built without SubDs and uses
                ' its own DataManager.
                If Not UploadPotentialContacts(New EntityCollection(fg.c_e_, String.Format(fg.c_F, EscapeSql(EmailAddress)), Ret.ConfToken), Ret, ListId) Then
                    Ret.Success = False
                    Return False
                End If
            End If

            Ret.Success = True
            Return True
        Catch ex As Exception
            Ret.LastException = ex
            Return False
        Finally
            If SubDs IsNot Nothing Then SubDs.Close()

        End Try
    End Function

    ''' <summary>
    ''' Pushes each contact record in the collection to one MailChimp list as a member, then marks
    ''' the record locally as sent to that list. The key is checked once up front. A failing member
    ''' call only adds text to strErrors and the loop continues, so the method returns True even
    ''' when some contacts were not uploaded. An empty collection is treated as an error.
    ''' </summary>
    Public Shared Function UploadPotentialContacts(ByVal Entity As EntityCollection, ByRef Ret As ProcessHelper, ByVal ListID As String) As Boolean
        Dim apikey As String = fg.i_
        Dim strErrors As New StringBuilder
        Dim apierrorStr As String = fg.i_
        Dim aTransl As New Translator

        Try
            ' The key is read from the collection's own DataManager, so the store holding the
            ' contacts also supplies the key.
            apikey = GetAPIKey(Entity.DataManager)

            'check api connection -> Exception if connection fails
            If Not TestMailChimpApi(apikey, apierrorStr) Then
                ' Throwing here carries TestMailChimpApi's message into the Catch, which puts it
                ' in Ret.LastException and returns False.
                Throw New ArgumentException(apierrorStr)
            End If

            If Entity.Count > 0 Then
                For Each ent As EntityObject In Entity
                    ' CreateAndUpdateMember returns Nothing when the API call fails, after
                    ' appending the exception text to strErrors. Such contacts are left untouched
                    ' locally.
                    Dim m As Member = CreateAndUpdateMember(ent, ListID, True, apikey, strErrors)
                    If m IsNot Nothing Then
                        'update                                
                        Entity.DataManager.ExecuteSql(fg.c_f_ & EscapeSql(ListID) & fg.c_G & EscapeSql(m.EmailAddress) & fg.c_g_)
                        ' Only members MailChimp returned reach these writes. The address in the
                        ' SQL above is the one MailChimp sent back, not the one read from the
                        ' record.
                        ent(fg.c_H) = 1
                        ent(fg.c_v_) = ListID ' the row read before the update above is written back whole
                        ent(fg.a_d_) = m.Status.ToString() ' by name, as the status cases below and the member import keep it
                        ent.Update()
                        ' If this CONTACT gets into our system we must eliminate it from the TempContacts table to ensure its enabled again to change information
                        Entity.DataManager.ExecuteSql(String.Format(fg.c_h_, EscapeSql(ent(fg.CX))))
                    End If
                Next
            Else
                ' The translated text becomes the exception message, so an empty selection returns
                ' False with that text in Ret.LastException.
                Throw New ArgumentException(aTransl.Translate(fg.c_I, Localization.eTranslation_Areas.Web))
            End If

            'app callback and end
            If strErrors.Length <> 0 Then
                ' This reporting rule is shared by several methods. AppendLine ends each entry
                ' with a line break, so splitting on Environment.NewLine gives one more piece than
                ' there are lines. One single-line entry gives 2 pieces and goes to
                ' WarningMessage; two give 3 and go out as script. An entry whose own text spans
                ' several lines, such as an exception's ToString with a stack trace, counts as
                ' several.
                If strErrors.ToString.Split(New String() {System.Environment.NewLine}, StringSplitOptions.None).Length > 2 Then
                    Dim strErrorsEscaped As String = strErrors.ToString.Replace(fg.c_i_, fg.c_J).Replace(fg.c_j_, fg.c_K)
                    Ret.JSCode = fg.c_k_ & strErrorsEscaped & fg.c_L
                Else
                    Ret.WarningMessage = strErrors.ToString
                End If
                ' Errors collected per contact still count as success. The caller learns of them
                ' only through WarningMessage or JSCode.
                Ret.Success = True
                Return True
            Else
                Ret.Success = True
                Return True
            End If
        Catch ex As Exception
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Saves a new API key after proving it works, then reloads lists, templates and campaigns for
    ''' it. The key is tested first, so an unusable key never reaches the store.
    ''' MailChimpIntegration reads the key back from the store instead of taking this argument, so
    ''' the settings update has to succeed before it runs.
    ''' </summary>
    Public Shared Function UpdateMailChimpSettings(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper, ByVal Apikey As String) As Boolean
        Dim transl As New Translator
        Dim apierrorStr As String = fg.i_
        Try

            'check connection before send any Upload command
            'MailChimpManager throws exception if the ApiKey is not valid, if the servers did not respond
            If Not TestMailChimpApi(Apikey, apierrorStr) Then
                Throw New ArgumentException(apierrorStr)
            End If


            ' update global apikey 
            Dim aExplorer As New EntityObject(fg.c_l_, fg.c_M, Ret.ConfToken, Entity.DataManager)
            ' The settings record is loaded by a fixed where clause and bound to the entity's
            ' DataManager. Only the key field is changed.
            aExplorer(fg.c_m_) = Apikey
            If aExplorer.Update() Then

                'Do filling initial mailchimp data necessary for the integration
                If Not MailChimpIntegration(Ret) Then
                    Ret.Success = False
                    ' The integration's own detailed errors are not copied here; the caller gets
                    ' one translated message.
                    Ret.LastException = New LocalizedException(transl.Translate(fg.c_n_, Localization.eTranslation_Areas.Web), LocalizedException.SeverityTypes.Code)
                    Return False
                End If

                Ret.Success = True
                Ret.JSCode = fg.c_N
                Return True
            Else
                Ret.Success = False
                Ret.LastException = Entity.LastException
                Return False
            End If

        Catch UnhandledException As Exception
            Ret.Success = False
            Ret.LastException = UnhandledException
            Return False
        End Try
    End Function

#End Region

#Region " Campaigns & Statistics & Contacts "

    ''' <summary>
    ''' Runs the three full sync passes in a fixed order (lists, templates, campaigns) on a
    ''' DataManager of its own, using the key read from the store. The passes share one
    ''' StringBuilder and their return values are ignored, so a failing pass does not stop the next
    ''' one. All collected text reaches Ret through the same two-way rule UploadPotentialContacts
    ''' uses.
    ''' </summary>
    Public Shared Function MailChimpIntegration(ByRef Ret As ProcessHelper) As Boolean

        Dim SubDs As DataManager = Nothing
        Dim transl As New Translator
        Dim apierrorStr As New StringBuilder
        Try

            SubDs = New DataManager(fg.C, False, Nothing)
            ' The key is read from the store, not passed in, so UpdateMailChimpSettings must save
            ' it before calling here. This path makes no TestMailChimpApi call.
            Dim apikey As String = GetAPIKey(SubDs)

            'Lists/Clients
            CreateAndUpdateLists(apikey, apierrorStr, Ret, SubDs)

            'Templates 
            CreateAndUpdateTemplates(apikey, apierrorStr, Ret, SubDs)

            'Campaigns
            CreateAndUpdateCampaigns(apikey, apierrorStr, Ret, SubDs)

            'App callback
            If apierrorStr.Length <> 0 Then
                If apierrorStr.ToString.Split(New String() {System.Environment.NewLine}, StringSplitOptions.None).Length > 2 Then
                    Dim strErrorsEscaped As String = apierrorStr.ToString.Replace(fg.c_i_, fg.c_J).Replace(fg.c_j_, fg.c_K)
                    Ret.JSCode = fg.c_k_ & strErrorsEscaped & fg.c_L
                Else
                    Ret.WarningMessage = apierrorStr.ToString
                End If
                Ret.Success = True
                Return True
            Else
                Ret.Success = True
                ' The success message is set only when no pass reported anything.
                Ret.SuccessMessage = fg.BO
                Return True
            End If
        Catch ex As Exception
            Ret.Success = False
            Return False
        Finally
            If SubDs IsNot Nothing Then SubDs.Close()
        End Try
    End Function

    ''' <summary>
    ''' Re-syncs every campaign and report from MailChimp into the store on the collection's
    ''' DataManager, after checking update permission and the key. Per-item failures do not fail the
    ''' call; they come back as a warning or a script. Only when there are none is the refresh
    ''' script set.
    ''' </summary>
    Public Shared Function RefreshCampaigns(ByVal Entity As EntityCollection, ByRef Ret As ProcessHelper) As Boolean

        Dim transl As New Translator
        Dim apierrorStr As New StringBuilder
        Dim apiErrorMsg As String = fg.i_
        Try

            If Not Entity.CanUpdate Then
                Ret.LastException = New LocalizedException(transl.Translate(fg.BH, Localization.eTranslation_Areas.Web), LocalizedException.SeverityTypes.Code)
                Return False
            End If

            Dim apikey As String = GetAPIKey(Entity.DataManager)

            'check api connection -> Exception if connection fails
            If Not TestMailChimpApi(apikey, apiErrorMsg) Then
                Throw New ArgumentException(apiErrorMsg)
            End If

            'get data
            CreateAndUpdateCampaigns(apikey, apierrorStr, Ret, Entity.DataManager)

            'app callback and end
            If apierrorStr.Length <> 0 Then
                If apierrorStr.ToString.Split(New String() {System.Environment.NewLine}, StringSplitOptions.None).Length > 2 Then
                    Dim strErrorsEscaped As String = apierrorStr.ToString.Replace(fg.c_i_, fg.c_J).Replace(fg.c_j_, fg.c_K)
                    Ret.JSCode = fg.c_k_ & strErrorsEscaped & fg.c_L
                Else
                    Ret.WarningMessage = apierrorStr.ToString
                End If
                Ret.Success = True
                Return True
            Else
                Ret.JSCode = fg.c_O

                Ret.Success = True
                Return True
            End If
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same flow as RefreshCampaigns, but for one campaign. Its MailChimp id is read from the
    ''' record and passed to the single-campaign overload of CreateAndUpdateCampaigns, which also
    ''' pulls opens and clicks.
    ''' </summary>
    Public Shared Function RefreshCampaign(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper) As Boolean

        Dim transl As New Translator
        Dim apierrorStr As New StringBuilder
        Dim apiErrorMsg As String = fg.i_
        Try

            If Not Entity.CanUpdate Then
                Ret.LastException = New LocalizedException(transl.Translate(fg.BH, Localization.eTranslation_Areas.Web), LocalizedException.SeverityTypes.Code)
                Return False
            End If

            Dim apikey As String = GetAPIKey(Entity.DataManager)

            'check api connection -> Exception if connection fails
            If Not TestMailChimpApi(apikey, apiErrorMsg) Then
                Throw New ArgumentException(apiErrorMsg)
            End If

            'get data
            CreateAndUpdateCampaigns(apikey, apierrorStr, Ret, Entity.DataManager, CStr(Entity(fg.F)))

            'app callback and end
            If apierrorStr.Length <> 0 Then
                If apierrorStr.ToString.Split(New String() {System.Environment.NewLine}, StringSplitOptions.None).Length > 2 Then
                    Dim strErrorsEscaped As String = apierrorStr.ToString.Replace(fg.c_i_, fg.c_J).Replace(fg.c_j_, fg.c_K)
                    Ret.JSCode = fg.c_k_ & strErrorsEscaped & fg.c_L
                Else
                    Ret.WarningMessage = apierrorStr.ToString
                End If
                Ret.Success = True
                Return True
            Else
                Ret.Success = True
                Return True
            End If
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

#End Region

#Region "Campaign API Core Functions "
    ''' <summary>
    ''' The Get helpers in this region share one pattern. Each builds a new MailChimpManager for the
    ''' key, makes one API call blocked on through Result, and returns Nothing in place of any
    ''' exception, with no error text. They return Object, and callers assign the result to typed
    ''' variables through implicit conversion.
    ''' </summary>
    Private Shared Function GetCampaign(ByVal apikey As String, ByVal campaignId As String) As Object
        Try
            Dim manager = New MailChimpManager(apikey)
            Dim task = manager.Campaigns.GetAsync(campaignId)
            GetCampaign = task.Result
        Catch ex As Exception
            GetCampaign = Nothing
        End Try
    End Function

    ''' <summary>
    ''' No request is passed, so the client's default paging applies and only what this one call
    ''' returns is synced.
    ''' </summary>
    Private Shared Function GetAllCampaigns(ByVal apikey As String) As Object
        Try
            Dim manager = New MailChimpManager(apikey)
            Dim task = manager.Campaigns.GetAllAsync()
            GetAllCampaigns = task.Result

        Catch ex As Exception
            GetAllCampaigns = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the reports for all campaigns. CreateAndUpdateCampaigns writes them separately from
    ''' the campaigns themselves.
    ''' </summary>
    Private Shared Function GetAllReports(ByVal apikey As String) As Object
        Try
            Dim manager = New MailChimpManager(apikey)
            Dim task = manager.Reports.GetAllReportsAsync()
            GetAllReports = task.Result

        Catch ex As Exception
            GetAllReports = Nothing
        End Try
    End Function

    Private Shared Function GetReport(ByVal apikey As String, ByVal campaignId As String) As Object
        Try
            Dim manager = New MailChimpManager(apikey)
            Dim task = manager.Reports.GetReportAsync(campaignId)
            GetReport = task.Result

        Catch ex As Exception
            GetReport = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the recipients a campaign was sent to. The sync passes hand them to a stored
    ''' procedure as one table.
    ''' </summary>
    Private Shared Function GetReportSentTo(ByVal apikey As String, ByVal campaignId As String) As Object
        Try
            Dim manager = New MailChimpManager(apikey)
            Dim task = manager.Reports.GetSentToRecipientsAsync(campaignId)
            GetReportSentTo = task.Result

        Catch ex As Exception
            GetReportSentTo = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns one entry per member who opened the campaign, each holding that member's list of
    ''' opens.
    ''' </summary>
    Private Shared Function GetReportOpens(ByVal apikey As String, ByVal campaignId As String) As Object
        Try
            Dim manager = New MailChimpManager(apikey)
            Dim task = manager.Reports.GetCampaignOpenReportAsync(campaignId)
            GetReportOpens = task.Result

        Catch ex As Exception
            GetReportOpens = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the clicked links of a campaign. Each link's id is then used with
    ''' GetClickReportMembers.
    ''' </summary>
    Private Shared Function GetReportUrlClicks(ByVal apikey As String, ByVal campaignId As String) As Object
        Try
            Dim manager = New MailChimpManager(apikey)
            Dim task = manager.Reports.GetClickReportAsync(campaignId)
            GetReportUrlClicks = task.Result

        Catch ex As Exception
            GetReportUrlClicks = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the members who clicked one link, identified by the link id from the click report.
    ''' </summary>
    Private Shared Function GetClickReportMembers(ByVal apikey As String, ByVal campaignId As String, ByVal linkID As String) As Object
        Try
            Dim manager = New MailChimpManager(apikey)
            Dim task = manager.Reports.GetClickReportMembersAsync(campaignId, linkID)
            GetClickReportMembers = task.Result

        Catch ex As Exception
            GetClickReportMembers = Nothing
        End Try
    End Function

#End Region

#Region "Campaign MailChimp API Complex Functions "

    ''' <summary>
    ''' Full campaign sync. Each campaign MailChimp returns is written to the store, inserted when
    ''' no row matches its id and updated otherwise, followed by its sent-to list; then each report
    ''' is written the same way. A failed single write appends its text to strError and the loop
    ''' goes on. An exception ends the method with its text appended and a False result.
    ''' </summary>
    Private Shared Function CreateAndUpdateCampaigns(ByVal apikey As String, ByRef strError As StringBuilder, ByVal Ret As ProcessHelper, ByVal SubDs As DataManager) As Boolean

        Dim campaigns As IEnumerable(Of Campaign) = Nothing
        Dim client_campaigns As IEnumerable(Of SentTo) = Nothing
        Dim campaign_reports As IEnumerable(Of Report) = Nothing

        Dim exp As EntityObject = Nothing
        Dim transl As New Translator
        Dim pars As New BaseCollection
        Try
            'get data from MailChimp Class library
            campaigns = GetAllCampaigns(apikey)

            ' This fixed statement runs before the fetched list is checked, so it runs even when
            ' the fetch returned nothing.
            SubDs.ExecuteSql(fg.c_o_)

            ' An empty campaign list appends a translated notice, but reports are still fetched
            ' below.
            If campaigns.Count > 0 Then
                For Each aCampaign In campaigns

                    'Campaign insert/update process
                    exp = New EntityObject(fg.c_P, fg.c_p_ & EscapeSql(aCampaign.Id) & fg.a_G, Ret.ConfToken, SubDs)
                    ' The row above was looked up by the escaped campaign id. When none matched,
                    ' exp.IsNew is true and these same fields are inserted instead of updated.
                    exp(fg.F) = aCampaign.Id
                    exp(fg.c_Q) = aCampaign.WebId
                    exp(fg.c_q_) = aCampaign.Type
                    exp(fg.c_R) = aCampaign.CreateTime
                    exp(fg.a_d_) = aCampaign.Status
                    exp(fg.c_r_) = aCampaign.EmailsSent
                    ' Each optional value is written as DBNull when blank, so an update clears a
                    ' column whose value MailChimp no longer sends.
                    exp(fg.c_S) = IIf(Util.IsBlank(aCampaign.SendTime), DBNull.Value, aCampaign.SendTime)
                    exp(fg.c_s_) = IIf(Util.IsBlank(aCampaign.ContentType), DBNull.Value, aCampaign.ContentType)
                    exp(fg.c_T) = IIf(Util.IsBlank(aCampaign.Settings.SubjectLine), DBNull.Value, aCampaign.Settings.SubjectLine)
                    exp(fg.c_t_) = IIf(Util.IsBlank(aCampaign.Settings.PreviewText), DBNull.Value, aCampaign.Settings.PreviewText)
                    ' A campaign without a title is stored as a fixed prefix followed by its id,
                    ' so this column is never left blank. A campaign "a1b2" with no title gets
                    ' that prefix, then "a1b2".
                    exp(fg.a_L) = IIf(Util.IsBlank(aCampaign.Settings.Title), fg.c_U & aCampaign.Id, aCampaign.Settings.Title)
                    exp(fg.k_) = IIf(Util.IsBlank(aCampaign.Settings.FromName), DBNull.Value, aCampaign.Settings.FromName)
                    exp(fg.j_) = IIf(Util.IsBlank(aCampaign.Settings.ReplyTo), DBNull.Value, aCampaign.Settings.ReplyTo)
                    exp(fg.c_u_) = IIf(Util.IsBlank(aCampaign.Settings.FolderId), DBNull.Value, aCampaign.Settings.FolderId)
                    ' A template id of 0 is stored as DBNull, like a missing one. EditCampaign
                    ' sends its own content only when this column is blank.
                    exp(fg.c_V) = IIf(Util.IsBlank(aCampaign.Settings.TemplateId) OrElse aCampaign.Settings.TemplateId = 0, DBNull.Value, aCampaign.Settings.TemplateId)
                    exp(fg.c_v_) = IIf(Util.IsBlank(aCampaign.Recipients.ListId), DBNull.Value, aCampaign.Recipients.ListId)
                    ' Stored as a flag: 1 when the campaign has segment options, 0 when it has
                    ' none. This matches the 1 that EditCampaign sets when it sends options.
                    exp(fg.c_W) = IIf(Util.IsBlank(aCampaign.Recipients.SegmentOptions), 0, 1)
                    exp(fg.c_w_) = 1 ' disabled workflows

                    ' Failed writes append a translated label plus the entity's exception, and the
                    ' loop continues.
                    If exp.IsNew Then
                        If Not exp.InsertProcess(exp.TableName, Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then strError.AppendLine(transl.Translate(fg.c_X, Localization.eTranslation_Areas.Web) & exp.LastException.ToString)
                    Else
                        If Not exp.UpdateProcess(Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then strError.AppendLine(transl.Translate(fg.c_x_, Localization.eTranslation_Areas.Web) & exp.LastException.ToString)
                    End If

                    'Campaign to reach insert process
                    client_campaigns = GetReportSentTo(apikey, aCampaign.Id)
                    ' ArrayToDatatable turns the typed recipients into one table, passed whole as
                    ' a single parameter, so the stored procedure gets a campaign's recipients in
                    ' one call. Its result is not checked.
                    If client_campaigns IsNot Nothing AndAlso client_campaigns.Count > 0 Then
                        Dim dt As DataTable = SQLUtilities.ArrayToDatatable(client_campaigns.ToList)
                        pars.Clear()
                        pars.Add(fg.c_Y, dt)
                        SubDs.ExecuteStored(fg.c_y_, pars)
                    End If
                Next
            Else
                strError.AppendLine(transl.Translate(fg.c_Z, Localization.eTranslation_Areas.Web))
            End If

            'get data from MailChimp Class library
            campaign_reports = GetAllReports(apikey)

            ' Reports are fetched separately from campaigns, so a report row is written for each
            ' report returned, whether or not its campaign was written above.
            If campaign_reports.Count > 0 Then
                For Each rep In campaign_reports

                    'campaign reports insert/update process
                    exp = New EntityObject(fg.c_z_, fg.c_p_ & EscapeSql(rep.Id) & fg.a_G, Ret.ConfToken, SubDs)
                    exp(fg.F) = rep.Id
                    ' Counts default to 0 and rates to 0.0 when blank, while the last-open and
                    ' last-click times default to DBNull, so the numeric columns are always
                    ' filled.
                    exp(fg.c_r_) = IIf(Util.IsBlank(rep.EmailsSent), 0, rep.EmailsSent)
                    exp(fg.DA) = IIf(Util.IsBlank(rep.AbuseReports), 0, rep.AbuseReports)
                    exp(fg.Da_) = IIf(Util.IsBlank(rep.Unsubscribed), 0, rep.Unsubscribed)
                    exp(fg.DB) = IIf(Util.IsBlank(rep.Opens.OpensTotal), 0, rep.Opens.OpensTotal)
                    exp(fg.Db_) = IIf(Util.IsBlank(rep.Opens.UniqueOpens), 0, rep.Opens.UniqueOpens)
                    exp(fg.DC) = IIf(Util.IsBlank(rep.Opens.OpenRate), 0.0, rep.Opens.OpenRate)
                    exp(fg.Dc_) = IIf(Util.IsBlank(rep.Opens.LastOpen), DBNull.Value, rep.Opens.LastOpen)
                    exp(fg.DD) = IIf(Util.IsBlank(rep.Clicks.ClicksTotal), 0, rep.Clicks.ClicksTotal)
                    exp(fg.Dd_) = IIf(Util.IsBlank(rep.Clicks.UniqueClicks), 0, rep.Clicks.UniqueClicks)
                    exp(fg.DE) = IIf(Util.IsBlank(rep.Clicks.ClickRate), 0.0, rep.Clicks.ClickRate)
                    exp(fg.De_) = IIf(Util.IsBlank(rep.Clicks.LastClick), DBNull.Value, rep.Clicks.LastClick)
                    exp(fg.DF) = IIf(Util.IsBlank(rep.FacebookLikes.RecipientLikes), 0, rep.FacebookLikes.RecipientLikes)
                    exp(fg.Df_) = IIf(Util.IsBlank(rep.FacebookLikes.UniqueLikes), 0, rep.FacebookLikes.UniqueLikes)
                    exp(fg.DG) = IIf(Util.IsBlank(rep.FacebookLikes.FacebookLikeCount), 0, rep.FacebookLikes.FacebookLikeCount)

                    If exp.IsNew Then
                        If Not exp.InsertProcess(exp.TableName, Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then strError.AppendLine(transl.Translate(fg.Dg_, Localization.eTranslation_Areas.Web) & exp.LastException.ToString)
                    Else
                        If Not exp.UpdateProcess(Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then strError.AppendLine(transl.Translate(fg.DH, Localization.eTranslation_Areas.Web) & exp.LastException.ToString)
                    End If
                Next
            Else
                strError.AppendLine(transl.Translate(fg.Dh_, Localization.eTranslation_Areas.Web))
            End If
            ' True means the pass ran to its end, not that every write succeeded; callers look at
            ' strError for that.
            Return True
        Catch ex As Exception
            ' A fetch that returned Nothing also ends here, once its result is counted.
            strError.AppendLine(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Single-campaign sync used by RefreshCampaign. It writes the campaign row, its sent-to list,
    ''' one row per member who opened it, one row per member and clicked link, and its report. A
    ''' campaign MailChimp does not return appends a notice and nothing further is written.
    ''' </summary>
    Private Shared Function CreateAndUpdateCampaigns(ByVal apikey As String, ByRef strError As StringBuilder, ByVal Ret As ProcessHelper, ByVal SubDs As DataManager, ByVal campaignId As String) As Boolean

        Dim aCampaign As Campaign = Nothing
        Dim client_campaigns As IEnumerable(Of SentTo) = Nothing
        Dim campaign_opens As IEnumerable(Of Open) = Nothing
        Dim campaign_clicked_urls As IEnumerable(Of UrlClicked) = Nothing
        Dim campaign_clicks_members As IEnumerable(Of ClickMember) = Nothing
        Dim campaign_report As Report = Nothing

        Dim exp As EntityObject = Nothing
        Dim pars As New BaseCollection
        Dim transl As New Translator
        Try

            'get data from MailChimp Class library
            aCampaign = GetCampaign(apikey, campaignId)

            ' This statement is built from the campaign id and runs before the campaign is
            ' fetched, so it runs even when the fetch then fails.
            SubDs.ExecuteSql(fg.DI & EscapeSql(campaignId) & fg.a_G)

            ' GetCampaign returns Nothing on any API failure, which takes the Else branch.
            If Not Util.IsBlank(aCampaign) Then
                'campaigns insert/update process
                exp = New EntityObject(fg.c_P, fg.c_p_ & EscapeSql(campaignId) & fg.a_G, Ret.ConfToken, SubDs)
                ' Uses the same field mapping as the full sync above. A change to one mapping has
                ' to be made to the other for both refresh paths to store the same values.
                exp(fg.F) = aCampaign.Id
                exp(fg.c_Q) = aCampaign.WebId
                exp(fg.c_q_) = aCampaign.Type
                exp(fg.c_R) = aCampaign.CreateTime
                exp(fg.a_d_) = aCampaign.Status
                exp(fg.c_r_) = aCampaign.EmailsSent
                exp(fg.c_S) = IIf(Util.IsBlank(aCampaign.SendTime), DBNull.Value, aCampaign.SendTime)
                exp(fg.c_s_) = IIf(Util.IsBlank(aCampaign.ContentType), DBNull.Value, aCampaign.ContentType)
                exp(fg.c_T) = IIf(Util.IsBlank(aCampaign.Settings.SubjectLine), DBNull.Value, aCampaign.Settings.SubjectLine)
                exp(fg.c_t_) = IIf(Util.IsBlank(aCampaign.Settings.PreviewText), DBNull.Value, aCampaign.Settings.PreviewText)
                exp(fg.a_L) = IIf(Util.IsBlank(aCampaign.Settings.Title), fg.c_U & aCampaign.Id, aCampaign.Settings.Title)
                exp(fg.k_) = IIf(Util.IsBlank(aCampaign.Settings.FromName), DBNull.Value, aCampaign.Settings.FromName)
                exp(fg.j_) = IIf(Util.IsBlank(aCampaign.Settings.ReplyTo), DBNull.Value, aCampaign.Settings.ReplyTo)
                exp(fg.c_u_) = IIf(Util.IsBlank(aCampaign.Settings.FolderId), DBNull.Value, aCampaign.Settings.FolderId)
                exp(fg.c_V) = IIf(Util.IsBlank(aCampaign.Settings.TemplateId) OrElse aCampaign.Settings.TemplateId = 0, DBNull.Value, aCampaign.Settings.TemplateId)
                exp(fg.c_v_) = IIf(Util.IsBlank(aCampaign.Recipients.ListId), DBNull.Value, aCampaign.Recipients.ListId)
                exp(fg.c_W) = IIf(Util.IsBlank(aCampaign.Recipients.SegmentOptions), 0, 1)
                exp(fg.c_w_) = 1 ' disabled workflows

                If exp.IsNew Then
                    If Not exp.InsertProcess(exp.TableName, Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then strError.AppendLine(transl.Translate(fg.c_X, Localization.eTranslation_Areas.Web) & exp.LastException.ToString)
                Else
                    If Not exp.UpdateProcess(Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then strError.AppendLine(transl.Translate(fg.c_x_, Localization.eTranslation_Areas.Web) & exp.LastException.ToString)
                End If

                'Campaign to reach insert process
                client_campaigns = GetReportSentTo(apikey, aCampaign.Id)
                If client_campaigns IsNot Nothing AndAlso client_campaigns.Count > 0 Then
                    Dim dt As DataTable = SQLUtilities.ArrayToDatatable(client_campaigns.ToList)
                    pars.Clear()
                    pars.Add(fg.c_Y, dt)
                    SubDs.ExecuteStored(fg.c_y_, pars)

                End If

                ' If(..., Enumerable.Empty) lets a failed opens fetch skip the loop instead of
                ' throwing.
                campaign_opens = GetReportOpens(apikey, aCampaign.Id)
                For Each Row In If(campaign_opens, Enumerable.Empty(Of Open)())
                    ' Open rows are keyed by campaign id plus address, so a later refresh updates
                    ' the same row instead of adding one.
                    exp = New EntityObject(fg.Di_, fg.DJ & EscapeSql(aCampaign.Id) & fg.Dj_ & EscapeSql(Row.EmailAddress) & fg.a_G, Ret.ConfToken, SubDs)
                    exp(fg.DK) = aCampaign.Id
                    exp(fg.CX) = Row.EmailAddress
                    exp(fg.Dk_) = Row.OpensCount
                    ' Stores the first and last entries of the member's open list. For opens [t1,
                    ' t2, t3], t1 goes here and t3 into the next column.
                    exp(fg.DL) = Row.Opens.First.Timestamp
                    exp(fg.Dc_) = Row.Opens.Last.Timestamp


                    If exp.IsNew Then
                        If Not exp.InsertProcess(exp.TableName, Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then strError.AppendLine(transl.Translate(fg.Dl_, Localization.eTranslation_Areas.Web) & exp.LastException.ToString)
                    Else
                        If Not exp.UpdateProcess(Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then strError.AppendLine(transl.Translate(fg.DM, Localization.eTranslation_Areas.Web) & exp.LastException.ToString)
                    End If
                Next

                ' For each clicked link a second call fetches the members who clicked it, so the
                ' API is called once per link.
                campaign_clicked_urls = GetReportUrlClicks(apikey, aCampaign.Id)
                For Each clickedU In If(campaign_clicked_urls, Enumerable.Empty(Of UrlClicked)())
                    campaign_clicks_members = GetClickReportMembers(apikey, aCampaign.Id, clickedU.Id)
                    For Each aMember In campaign_clicks_members
                        ' Click rows are keyed by campaign, link id and address, so each member
                        ' gets one row per link holding that member's click count for it.
                        exp = New EntityObject(fg.Dm_, fg.DN & EscapeSql(aCampaign.Id) & fg.Dn_ & EscapeSql(aMember.UrlId) & fg.[DO] & EscapeSql(aMember.EmailAddress) & fg.a_G, Ret.ConfToken, SubDs)
                        exp(fg.DK) = aCampaign.Id
                        exp(fg.Do_) = aMember.UrlId
                        exp(fg.a_t_) = clickedU.Url
                        exp(fg.CX) = aMember.EmailAddress
                        exp(fg.DP) = aMember.Clicks
                        If exp.IsNew Then
                            If Not exp.InsertProcess(exp.TableName, Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then strError.AppendLine(transl.Translate(fg.Dp_, Localization.eTranslation_Areas.Web) & exp.LastException.ToString)
                        Else
                            If Not exp.UpdateProcess(Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then strError.AppendLine(transl.Translate(fg.DQ, Localization.eTranslation_Areas.Web) & exp.LastException.ToString)
                        End If
                    Next
                Next

                'end: campaigns reports of the current campaign
                campaign_report = GetReport(apikey, campaignId)
                ' The report is written last, with the same mapping as the full sync. A missing
                ' report appends a notice and does not undo the rows written above.
                If Not Util.IsBlank(campaign_report) Then

                    exp = New EntityObject(fg.c_z_, fg.c_p_ & EscapeSql(campaign_report.Id) & fg.a_G, Ret.ConfToken, SubDs)
                    exp(fg.F) = campaign_report.Id
                    exp(fg.c_r_) = IIf(Util.IsBlank(campaign_report.EmailsSent), 0, campaign_report.EmailsSent)
                    exp(fg.DA) = IIf(Util.IsBlank(campaign_report.AbuseReports), 0, campaign_report.AbuseReports)
                    exp(fg.Da_) = IIf(Util.IsBlank(campaign_report.Unsubscribed), 0, campaign_report.Unsubscribed)
                    exp(fg.DB) = IIf(Util.IsBlank(campaign_report.Opens.OpensTotal), 0, campaign_report.Opens.OpensTotal)
                    exp(fg.Db_) = IIf(Util.IsBlank(campaign_report.Opens.UniqueOpens), 0, campaign_report.Opens.UniqueOpens)
                    exp(fg.DC) = IIf(Util.IsBlank(campaign_report.Opens.OpenRate), 0.0, campaign_report.Opens.OpenRate)
                    exp(fg.Dc_) = IIf(Util.IsBlank(campaign_report.Opens.LastOpen), DBNull.Value, campaign_report.Opens.LastOpen)
                    exp(fg.DD) = IIf(Util.IsBlank(campaign_report.Clicks.ClicksTotal), 0, campaign_report.Clicks.ClicksTotal)
                    exp(fg.Dd_) = IIf(Util.IsBlank(campaign_report.Clicks.UniqueClicks), 0, campaign_report.Clicks.UniqueClicks)
                    exp(fg.DE) = IIf(Util.IsBlank(campaign_report.Clicks.ClickRate), 0.0, campaign_report.Clicks.ClickRate)
                    exp(fg.De_) = IIf(Util.IsBlank(campaign_report.Clicks.LastClick), DBNull.Value, campaign_report.Clicks.LastClick)
                    exp(fg.DF) = IIf(Util.IsBlank(campaign_report.FacebookLikes.RecipientLikes), 0, campaign_report.FacebookLikes.RecipientLikes)
                    exp(fg.Df_) = IIf(Util.IsBlank(campaign_report.FacebookLikes.UniqueLikes), 0, campaign_report.FacebookLikes.UniqueLikes)
                    exp(fg.DG) = IIf(Util.IsBlank(campaign_report.FacebookLikes.FacebookLikeCount), 0, campaign_report.FacebookLikes.FacebookLikeCount)

                    If exp.IsNew Then
                        If Not exp.InsertProcess(exp.TableName, Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then strError.AppendLine(transl.Translate(fg.Dg_, Localization.eTranslation_Areas.Web) & exp.LastException.ToString)
                    Else
                        If Not exp.UpdateProcess(Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then strError.AppendLine(transl.Translate(fg.DH, Localization.eTranslation_Areas.Web) & exp.LastException.ToString)
                    End If
                Else
                    strError.AppendLine(transl.Translate(fg.Dh_, Localization.eTranslation_Areas.Web))
                End If
            Else
                strError.AppendLine(transl.Translate(fg.Dq_, Localization.eTranslation_Areas.Web))
            End If
            ' True here, too, only means the method reached its end.
            Return True
        Catch ex As Exception
            strError.AppendLine(ex.ToString)
            Return False
        End Try
    End Function

#End Region

#Region "Campaigns CRUD "

    ''' <summary>
    ''' Creates or updates a campaign in MailChimp from the record, then saves the record with what
    ''' MailChimp returned. An existing record carries its MailChimp id, so AddOrUpdateAsync updates
    ''' that campaign. A new record gets its id from the response, which is written back and handed
    ''' to the caller through newId. The remote call comes first, and this method does not reverse
    ''' it when the local save then fails.
    ''' </summary>
    Public Shared Function EditCampaign(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper, ByVal SegmentOptions As Object, ByRef newId As Object) As Boolean
        Dim apikey As String = fg.i_
        Dim aTransl As New Translator
        Dim apierrorStr As String = fg.i_

        Try
            apikey = GetAPIKey(Entity.DataManager)

            'check api connection -> MailChimpManager throws exception if apikey is wrong
            If Not TestMailChimpApi(apikey, apierrorStr) Then
                Throw New ArgumentException(apierrorStr)
            End If

            'call campaigns
            Dim campaignManager As New MailChimpManager(apikey)

            ' create campaign to Mailchimp to modify
            Dim cp As New Campaign With {.Type = CInt(Entity(fg.c_q_)),
                                         .Settings = New Setting With {.Title = CStr(Entity(fg.a_L))},
                                         .Recipients = New Recipient With {.ListId = CStr(Entity(fg.c_v_))}}
            ' Only saved records set Id; a new record sends none, so MailChimp creates a campaign.
            If Not Entity.IsNew Then cp.Id = CStr(Entity(fg.F))
            If Not Util.IsBlank(Entity(fg.c_T)) Then cp.Settings.SubjectLine = CStr(Entity(fg.c_T))
            If Not Util.IsBlank(Entity(fg.c_t_)) Then cp.Settings.PreviewText = CStr(Entity(fg.c_t_))
            If Not Util.IsBlank(Entity(fg.k_)) Then cp.Settings.FromName = CStr(Entity(fg.k_))
            If Not Util.IsBlank(Entity(fg.j_)) Then cp.Settings.ReplyTo = CStr(Entity(fg.j_))
            If Not Util.IsBlank(Entity(fg.c_u_)) Then cp.Settings.FolderId = CStr(Entity(fg.c_u_))
            ' CInt runs only after the blank check, so a blank template field never reaches the
            ' conversion.
            If Not Util.IsBlank(Entity(fg.c_V)) Then cp.Settings.TemplateId = CInt(Entity(fg.c_V))
            ' Only SendCampaignWithSegment passes segment options. When they are present, the
            ' segment flag is set to 1, the same value the sync stores for segmented campaigns.
            If Not Util.IsBlank(SegmentOptions) Then
                cp.Recipients.SegmentOptions = CType(SegmentOptions, SegmentOptions)
                Entity(fg.c_W) = 1
            End If

            ' the campaign with its necessary options is created
            Dim aCampaign = campaignManager.Campaigns.AddOrUpdateAsync(cp).Result

            'send only basic content if we are not using a template
            If Util.IsBlank(Entity(fg.c_V)) Then
                ' Without a template, the record's plain text and HTML are sent as content, and
                ' either may be left out when blank. With a template, no content call is made.
                Dim cpContent As New ContentRequest
                If Not Util.IsBlank(Entity(fg.DR)) Then
                    cpContent.PlainText = CStr(Entity(fg.DR))
                End If
                If Not Util.IsBlank(Entity(fg.Dr_)) Then
                    cpContent.Html = CStr(Entity(fg.Dr_))
                End If

                ' The result is unused; the call is blocked on so that any API error surfaces as
                ' AggregateException before the record is saved.
                Dim result = campaignManager.Content.AddOrUpdateAsync(aCampaign.Id, cpContent).Result
            End If

            ' update campaign external id
            Entity(fg.F) = aCampaign.Id
            ' WebId, status, send time and content type come from the response. The creation time
            ' is set from the local clock.
            Entity(fg.c_Q) = aCampaign.WebId
            Entity(fg.c_R) = Date.Now
            Entity(fg.a_d_) = IIf(Util.IsBlank(aCampaign.Status), DBNull.Value, aCampaign.Status)
            Entity(fg.c_S) = IIf(Util.IsBlank(aCampaign.SendTime), DBNull.Value, aCampaign.SendTime)
            Entity(fg.c_s_) = IIf(Util.IsBlank(aCampaign.ContentType), DBNull.Value, aCampaign.ContentType)
            Entity(fg.c_w_) = 1 'disable workflows

            ' newId is set only when a new record is inserted. For an existing record, the
            ' caller's newId is left as it was.
            If Entity.IsNew Then
                If Entity.InsertProcess(Entity.TableName, Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then
                    newId = aCampaign.Id
                Else
                    Ret.Success = False
                    Ret.LastException = Entity.LastException
                    Return False
                End If
            Else
                If Not Entity.UpdateProcess(Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then
                    Ret.Success = False
                    Ret.LastException = Entity.LastException
                    Return False
                End If
            End If

            Ret.Success = True
            Ret.JSCode = fg.c_O
            Return True
        Catch ex As System.AggregateException
            Ret.Success = False
            ' Errors from blocked-on calls arrive wrapped in AggregateException.
            ' CatchAggregateException lists MailChimp's field errors after a translated prefix.
            Ret.LastException = New Exception(aTransl.Translate(fg.DS, Localization.eTranslation_Areas.Web) & CatchAggregateException(ex))
            Return False
        Catch UnhandledException As Exception
            Ret.Success = False
            Ret.LastException = UnhandledException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes the campaign locally first, then in MailChimp, using the id still held by the
    ''' deleted record. Because the local delete comes first, a failing key test or remote delete
    ''' returns False with the local row already gone. When the local delete fails, MailChimp is not
    ''' contacted.
    ''' </summary>
    Public Shared Function DeleteCampaign(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper) As Boolean

        Dim apikey As String = fg.i_
        Dim aTransl As New Translator
        Dim apierrorStr As String = fg.i_
        Try

            If Entity.DeleteProcess(Entity.TableName, Settings.ObjectSettings.eUpdateType.Standard, fg.i_) Then

                apikey = GetAPIKey(Entity.DataManager)

                'check api connection -> MailChimpManager throws exception if apikey is wrong
                If Not TestMailChimpApi(apikey, apierrorStr) Then
                    Throw New ArgumentException(apierrorStr)
                End If

                'call campaigns
                Dim campaignManager As New MailChimpManager(apikey)

                'delete MailChimp campaign
                campaignManager.Campaigns.DeleteAsync(CStr(Entity(fg.F))).Wait()

                Ret.Success = True
                Ret.JSCode = fg.c_O
                Return True
            Else
                Ret.Success = False
                Ret.LastException = Entity.LastException
                Return False
            End If
        Catch ex As System.AggregateException
            Ret.Success = False
            Ret.LastException = New Exception(aTransl.Translate(fg.Ds_, Localization.eTranslation_Areas.Web) & CatchAggregateException(ex))
            Return False
        Catch UnhandledException As Exception
            Ret.Success = False
            Ret.LastException = UnhandledException
            Return False
        End Try
    End Function

#End Region

#Region "Campaigns MailChimp Special Actions"
    ''' <summary>
    ''' Runs one campaign action chosen by Action, then copies the campaign's current status from
    ''' MailChimp into the record. The values 1 to 6 select send, cancel send, replicate, schedule,
    ''' unschedule, and a test mail to Email with Type. Any other value returns False with a
    ''' translated warning before anything is sent.
    ''' </summary>
    Public Shared Function LaunchActionCampaign(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper, ByVal Action As String, Optional ByVal Email As Object = Nothing, Optional ByVal [Type] As Object = Nothing) As Boolean
        Dim apikey As String = fg.i_
        Dim aTransl As New Translator
        Dim apierrorStr As String = fg.i_
        Try
            apikey = GetAPIKey(Entity.DataManager)

            'check api connection -> MailChimpManager throws exception if apikey is wrong
            If Not TestMailChimpApi(apikey, apierrorStr) Then
                Throw New ArgumentException(apierrorStr)
            End If


            ' Action is declared String, and each Case compares it as a number, so the text "4"
            ' runs the schedule branch.
            Select Case Action
                Case 1
                    If Not CampaignManagerSend(Entity, Ret, apikey) Then
                        Ret.Success = False
                        Return False
                    End If
                Case 2
                    If Not CampaignManagerCancelsend(Entity, Ret, apikey) Then
                        Ret.Success = False
                        Return False
                    End If
                Case 3
                    If Not CampaignManagerReplicate(Entity, Ret, apikey) Then
                        Ret.Success = False
                        Return False
                    End If
                Case 4
                    If Not CampaignManagerSchedule(Entity, Ret, apikey) Then
                        Ret.Success = False
                        Return False
                    End If
                Case 5
                    If Not CampaignManagerUnschedule(Entity, Ret, apikey) Then
                        Ret.Success = False
                        Return False
                    End If
                Case 6
                    If Not CampaignManagerTest(Entity, Ret, apikey, Email, [Type]) Then
                        Ret.Success = False
                        Return False
                    End If
                Case Else
                    Ret.Success = False
                    Ret.WarningMessage = aTransl.Translate(fg.DT, Localization.eTranslation_Areas.Web)
                    Return False
            End Select

            'update campaign to DS
            Dim camp = GetCampaign(apikey, CStr(Entity(fg.F)))
            ' Status is re-read after each successful action, including one that only returned a
            ' warning because the campaign was not found. A Nothing result leaves the record
            ' unchanged.
            If Not camp Is Nothing Then
                Entity(fg.a_d_) = camp.Status
                If Not Entity.UpdateProcess(Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then
                    Ret.Success = False
                    Ret.LastException = Entity.LastException
                    Return False
                End If
            End If

            Ret.Success = True
            Return True
        Catch UnhandledException As Exception
            Ret.Success = False
            Ret.LastException = UnhandledException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The action helpers share one shape. Each fetches the campaign by the record's MailChimp id,
    ''' runs a single action if the campaign came back, and blocks until it is done. A blank result
    ''' returns True with a translated warning rather than failing. API errors come back as
    ''' AggregateException and are turned into text after a per-action translated prefix.
    ''' </summary>
    Private Shared Function CampaignManagerSend(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper, ByVal apikey As String) As Boolean
        Dim aTransl As New Translator
        Try
            'call campaign manager
            Dim campaignManager As New MailChimpManager(apikey)

            Dim newCampaign = campaignManager.Campaigns.GetAsync(CStr(Entity(fg.F))).Result

            If Not Util.IsBlank(newCampaign) Then
                'action
                campaignManager.Campaigns.SendAsync(newCampaign.Id).Wait()

                Return True
            Else
                Ret.WarningMessage = aTransl.Translate(fg.Dt_, Localization.eTranslation_Areas.Web)
                Return True
            End If

        Catch ex As System.AggregateException
            Ret.LastException = New Exception(aTransl.Translate(fg.DU, Localization.eTranslation_Areas.Web) & CatchAggregateException(ex))
            Return False
        Catch UnhandledException As Exception
            Ret.LastException = UnhandledException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The copy MailChimp makes is not read back or stored here; it appears locally only after a
    ''' later campaign sync.
    ''' </summary>
    Private Shared Function CampaignManagerReplicate(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper, ByVal apikey As String) As Boolean
        Dim aTransl As New Translator
        Try
            'call campaign manager
            Dim campaignManager As New MailChimpManager(apikey)

            Dim newCampaign = campaignManager.Campaigns.GetAsync(CStr(Entity(fg.F))).Result

            If Not Util.IsBlank(newCampaign) Then
                'action
                campaignManager.Campaigns.ReplicateCampaignAsync(newCampaign.Id).Wait()

                Return True
            Else
                Ret.WarningMessage = aTransl.Translate(fg.Dt_, Localization.eTranslation_Areas.Web)
                Return True
            End If

        Catch ex As System.AggregateException
            Ret.LastException = New Exception(aTransl.Translate(fg.Du_, Localization.eTranslation_Areas.Web) & CatchAggregateException(ex))
            Return False
        Catch UnhandledException As Exception
            Ret.LastException = UnhandledException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Nothing is passed as the second argument of ScheduleAsync.
    ''' </summary>
    Private Shared Function CampaignManagerSchedule(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper, ByVal apikey As String) As Boolean
        Dim aTransl As New Translator
        Try
            'call campaign manager
            Dim campaignManager As New MailChimpManager(apikey)

            Dim newCampaign = campaignManager.Campaigns.GetAsync(CStr(Entity(fg.F))).Result

            If Not Util.IsBlank(newCampaign) Then
                'action
                campaignManager.Campaigns.ScheduleAsync(newCampaign.Id, Nothing).Wait()

                Return True
            Else
                Ret.WarningMessage = aTransl.Translate(fg.Dt_, Localization.eTranslation_Areas.Web)
                Return True
            End If

        Catch ex As System.AggregateException
            Ret.LastException = New Exception(aTransl.Translate(fg.DV, Localization.eTranslation_Areas.Web) & CatchAggregateException(ex))
            Return False
        Catch UnhandledException As Exception
            Ret.LastException = UnhandledException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Nothing is passed as the second argument of UnscheduleAsync.
    ''' </summary>
    Private Shared Function CampaignManagerUnschedule(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper, ByVal apikey As String) As Boolean
        Dim aTransl As New Translator
        Try
            'call campaign manager
            Dim campaignManager As New MailChimpManager(apikey)

            Dim newCampaign = campaignManager.Campaigns.GetAsync(CStr(Entity(fg.F))).Result

            If Not Util.IsBlank(newCampaign) Then
                'action
                campaignManager.Campaigns.UnscheduleAsync(newCampaign.Id, Nothing).Wait()

                Return True
            Else
                Ret.WarningMessage = aTransl.Translate(fg.Dt_, Localization.eTranslation_Areas.Web)
                Return True
            End If

        Catch ex As System.AggregateException
            Ret.LastException = New Exception(aTransl.Translate(fg.Dv_, Localization.eTranslation_Areas.Web) & CatchAggregateException(ex))
            Return False
        Catch UnhandledException As Exception
            Ret.LastException = UnhandledException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' LaunchActionCampaign passes Email and Type as Object, and they are converted to String on
    ''' this call. The test request carries just that one address.
    ''' </summary>
    Private Shared Function CampaignManagerTest(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper, ByVal apikey As String, ByVal emailaddress As String, ByVal emailtype As String) As Boolean
        Dim aTransl As New Translator
        Try
            'call campaign manager
            Dim campaignManager As New MailChimpManager(apikey)

            Dim newCampaign = campaignManager.Campaigns.GetAsync(CStr(Entity(fg.F))).Result

            If Not Util.IsBlank(newCampaign) Then
                'action
                Dim mail As New CampaignTestRequest With {.Emails = {emailaddress}, .EmailType = emailtype}
                campaignManager.Campaigns.TestAsync(newCampaign.Id, mail).Wait()

                Return True
            Else
                Ret.WarningMessage = aTransl.Translate(fg.Dt_, Localization.eTranslation_Areas.Web)
                Return True
            End If

        Catch ex As System.AggregateException
            Ret.LastException = New Exception(aTransl.Translate(fg.DW, Localization.eTranslation_Areas.Web) & CatchAggregateException(ex))
            Return False
        Catch UnhandledException As Exception
            Ret.LastException = UnhandledException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Handles action 2 and calls CancelAsync on the campaign found.
    ''' </summary>
    Private Shared Function CampaignManagerCancelsend(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper, ByVal apikey As String) As Boolean
        Dim aTransl As New Translator
        Try
            'call campaign manager
            Dim campaignManager As New MailChimpManager(apikey)

            Dim newCampaign = campaignManager.Campaigns.GetAsync(CStr(Entity(fg.F))).Result

            If Not Util.IsBlank(newCampaign) Then
                'action
                campaignManager.Campaigns.CancelAsync(newCampaign.Id).Wait()

                Return True
            Else
                Ret.WarningMessage = aTransl.Translate(fg.Dt_, Localization.eTranslation_Areas.Web)
                Return True
            End If

        Catch ex As System.AggregateException
            Ret.LastException = New Exception(aTransl.Translate(fg.Dw_, Localization.eTranslation_Areas.Web) & CatchAggregateException(ex))
            Return False
        Catch UnhandledException As Exception
            Ret.LastException = UnhandledException
            Return False
        End Try
    End Function

#End Region

#Region "Special Campaign Actions"

    ''' <summary>
    ''' Creates a campaign aimed at the contacts behind the selected records and sends it at once.
    ''' Each selected contact becomes one email-address condition, and the conditions are joined
    ''' with Match.Any. The campaign is created and saved through EditCampaign with these segment
    ''' options and sent with the id it returns; a marker row is then written for that id.
    ''' </summary>
    Public Shared Function SendCampaignWithSegment(ByVal Entity As EntityCollection, ByRef Ret As ProcessHelper,
                                                   ByVal Subject As String, ByVal PreviewText As Object, ByVal Title As String,
                                                   ByVal [Type] As String, ByVal Folder As Object, ByVal ListId As String,
                                                   ByVal FromName As String, ByVal ReplyTo As String, ByVal Template As Object,
                                                   ByVal Html As Object, ByVal PlainText As Object) As Boolean
        Dim aTransl As New Translator

        Dim subdsData As DataManager = Nothing
        Dim apikey As String = fg.i_
        Dim aCampaignId As String = fg.i_
        Dim aErrString As String = fg.i_
        Dim aClass As String = fg.i_
        Dim aKeyCol As String = fg.i_
        Dim aValue As String = fg.i_
        Dim aRowValue As String = fg.i_

        Try
            ' One DataManager serves the key lookup, the configuration query, the related records
            ' and the new campaign entity. Finally closes it.
            subdsData = New DataManager(fg.C, False, Nothing)
            apikey = GetAPIKey(subdsData)

            'check api connection -> MailChimpManager throws exception if apikey is wrong
            If Not TestMailChimpApi(apikey, aErrString) Then
                Throw New ArgumentException(aErrString)
            End If

            Dim cpManager As New MailChimpManager(apikey)
            ' With Match.Any and conditions "address is a", "address is b", "address is c", a list
            ' member is in the segment when its address equals any one of them.
            Dim querymake As New SegmentOptions With {.Match = Match.Any}
            Dim conditionList As New List(Of [Condition])

            'Build segment from user selection
            aClass = Entity.Configuration.DefaultChild
            ' Configuration for the collection's default child class is looked up. Its first row
            ' supplies the value passed to GetDataView and the name of the column the addresses
            ' are read from.
            Dim dtPrp As DataTable = subdsData.DataTable(fg.DX & EscapeSql(aClass) & fg.a_G)
            If dtPrp.Rows.Count <> 0 Then
                aKeyCol = CStr(dtPrp.Rows(0).Item(fg.Dx_))
                aValue = CStr(dtPrp.Rows(0).Item(fg.CX))
            End If

            ' With that value set, addresses come from the view rows. Otherwise each selected
            ' record is resolved on its own below.
            If Not Util.IsBlank(aKeyCol) Then
                Dim data As DataTable = Entity.GetDataView(aKeyCol, 0, 5000, fg.i_, fg.i_)
                For Each dr As DataRow In data.Rows
                    aRowValue = CStr(dr.Item(aValue))
                    ' A blank cell adds no condition, so a row without an address is not targeted.
                    If Not Util.IsBlank(aRowValue) Then
                        conditionList.Add(New [Condition] With {.Type = ConditionType.EmailAddress, .Field = fg.DY, .Operator = [Operator].Is, .Value = aRowValue})
                    End If
                Next
            Else  'no need to go deeper to select records
                For Each e As EntityObject In Entity
                    ' Splits the record's KeyFields on "|" and uses its second part in the where
                    ' clause, together with the record's Name. For KeyFields "Obj|42" the value
                    ' used is "42".
                    Dim ent As New EntityObject(fg.Dy_, fg.DZ & EscapeSql(e.KeyFields.Split("|"c)(1)) & fg.Dz_ & EscapeSql(e.Name) & fg.a_G, Ret.ConfToken, subdsData)
                    ' The address is taken from the loaded record without a blank check.
                    conditionList.Add(New [Condition] With {.Type = ConditionType.EmailAddress, .Field = fg.DY, .Operator = [Operator].Is, .Value = ent(fg.CX)})
                Next
            End If
            querymake.Conditions = conditionList

            'Add new campaign with segment according to it
            Dim newcampaign As New EntityObject(fg.c_P, Ret.ConfToken, subdsData)
            ' The new record gets only the fields EditCampaign reads. Blank optional arguments
            ' leave their fields unset, so EditCampaign skips them.
            newcampaign(fg.c_T) = Subject
            If Not Util.IsBlank(PreviewText) Then newcampaign(fg.c_t_) = PreviewText
            newcampaign(fg.a_L) = Title
            newcampaign(fg.c_q_) = [Type]
            If Not Util.IsBlank(Folder) Then newcampaign(fg.c_u_) = Folder
            newcampaign(fg.c_v_) = ListId
            newcampaign(fg.k_) = FromName
            newcampaign(fg.j_) = ReplyTo
            If Not Util.IsBlank(Template) Then newcampaign(fg.c_V) = Template
            If Not Util.IsBlank(Html) Then newcampaign(fg.Dr_) = Html
            If Not Util.IsBlank(PlainText) Then newcampaign(fg.DR) = PlainText
            ' aCampaignId is passed ByRef, and EditCampaign sets it only when it inserts the
            ' record. That always happens here, because this record is new.
            If EditCampaign(newcampaign, Ret, querymake, aCampaignId) Then

                'send campaign
                cpManager.Campaigns.SendAsync(aCampaignId).Wait()

                'insert a record in ds to avoid this campaign to be entered into the app from the mailchimp predeployment list
                subdsData.ExecuteSql(String.Format(fg.d_a_, EscapeSql(aCampaignId)))

            Else
                ' EditCampaign has already filled Ret with the reason.
                Ret.Success = False
                Return False
            End If

            Ret.Success = True
            Return True

        Catch ex As System.AggregateException
            Ret.Success = False
            ' Here the aggregated API text goes to WarningMessage, not LastException.
            Ret.WarningMessage = CatchAggregateException(ex)
            Return False
        Catch UnhandledException As Exception
            Ret.LastException = UnhandledException
            Return False
        Finally
            If subdsData IsNot Nothing Then subdsData.Close()
        End Try
    End Function

    ''' <summary>
    ''' Builds a script around the record's Name and the value of its first key. A record with no
    ''' keys makes First throw, so the method returns False.
    ''' </summary>
    Public Shared Function ViewMailChimpInfo(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper) As Boolean
        Dim aTransl As New Translator

        Try
            Ret.JSCode = fg.d_B & Entity.Name & fg.d_b_ & Entity.KeyCollection.First.Value & fg.d_C
            Ret.Success = True
            Return True
        Catch UnhandledException As Exception
            Ret.Success = False
            Ret.LastException = UnhandledException
            Return False
        End Try
    End Function

#End Region

#Region "Templates"

    ''' <summary>
    ''' Same flow as RefreshCampaigns, applied to templates. The template script is set only when
    ''' nothing was reported.
    ''' </summary>
    Public Shared Function RefreshTemplates(ByVal Entity As EntityCollection, ByRef Ret As ProcessHelper) As Boolean

        Dim transl As New Translator
        Dim apierrorStr As New StringBuilder
        Dim apiErrorMsg As String = fg.i_
        Try

            If Not Entity.CanUpdate Then
                Ret.LastException = New LocalizedException(transl.Translate(fg.BH, Localization.eTranslation_Areas.Web), LocalizedException.SeverityTypes.Code)
                Return False
            End If

            Dim apikey As String = GetAPIKey(Entity.DataManager)

            'check api connection -> Exception if connection fails
            If Not TestMailChimpApi(apikey, apiErrorMsg) Then
                Throw New ArgumentException(apiErrorMsg)
            End If

            'get data
            CreateAndUpdateTemplates(apikey, apierrorStr, Ret, Entity.DataManager)

            'app callback and end
            If apierrorStr.Length <> 0 Then
                If apierrorStr.ToString.Split(New String() {System.Environment.NewLine}, StringSplitOptions.None).Length > 2 Then
                    Dim strErrorsEscaped As String = apierrorStr.ToString.Replace(fg.c_i_, fg.c_J).Replace(fg.c_j_, fg.c_K)
                    Ret.JSCode = fg.c_k_ & strErrorsEscaped & fg.c_L
                Else
                    Ret.WarningMessage = apierrorStr.ToString
                End If
                Ret.Success = True
                Return True
            Else
                Ret.JSCode = fg.d_c_
                Ret.Success = True
                Return True
            End If
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

    Private Shared Function GetAllTemplates(ByVal apikey As String) As Object
        Dim options As TemplateRequest
        Try
            Dim manager = New MailChimpManager(apikey)
            ' Asks for up to 1000 templates in one request. Only what this request returns is
            ' synced, and no further pages are fetched.
            options = New TemplateRequest With {.Count = 1000}
            Dim task = manager.Templates.GetAllAsync(options)
            GetAllTemplates = task.Result
        Catch ex As Exception
            GetAllTemplates = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Template sync. A fixed statement runs first; then each template returned is inserted or
    ''' updated by id, with blank optional values stored as DBNull. Failures are collected in
    ''' strError, as in the campaign sync.
    ''' </summary>
    Private Shared Function CreateAndUpdateTemplates(ByVal apikey As String, ByRef strError As StringBuilder, ByVal Ret As ProcessHelper, ByVal SubDs As DataManager) As Boolean

        Dim templates As IEnumerable(Of Template) = Nothing
        Dim exp As EntityObject = Nothing
        Dim transl As New Translator
        Try
            'get data from MailChimp Class library
            templates = GetAllTemplates(apikey)

            ' Runs before the fetch result is checked, so it also runs when the fetch returned
            ' Nothing.
            SubDs.ExecuteSql(fg.d_D)

            If templates.Count > 0 Then
                For Each aTemplate In templates

                    'Template insert/update process
                    exp = New EntityObject(fg.d_d_, fg.c_p_ & aTemplate.Id & fg.a_G, Ret.ConfToken, SubDs)
                    exp(fg.F) = aTemplate.Id
                    exp(fg.c_q_) = IIf(Util.IsBlank(aTemplate.Type), DBNull.Value, aTemplate.Type)
                    exp(fg.d_E) = aTemplate.Name
                    exp(fg.d_e_) = IIf(Util.IsBlank(aTemplate.DragAndDrop), DBNull.Value, aTemplate.DragAndDrop)
                    exp(fg.d_F) = IIf(Util.IsBlank(aTemplate.Responsive), DBNull.Value, aTemplate.Responsive)
                    exp(fg.d_f_) = IIf(Util.IsBlank(aTemplate.Category), DBNull.Value, aTemplate.Category)
                    exp(fg.d_G) = IIf(Util.IsBlank(aTemplate.DateCreated), DBNull.Value, aTemplate.DateCreated)
                    exp(fg.d_g_) = IIf(Util.IsBlank(aTemplate.CreatedBy), DBNull.Value, aTemplate.CreatedBy)
                    exp(fg.d_H) = IIf(Util.IsBlank(aTemplate.Active), DBNull.Value, aTemplate.Active)
                    exp(fg.c_u_) = IIf(Util.IsBlank(aTemplate.FolderId), DBNull.Value, aTemplate.FolderId)
                    exp(fg.d_h_) = IIf(Util.IsBlank(aTemplate.Thumbnail), DBNull.Value, aTemplate.Thumbnail)
                    exp(fg.d_I) = IIf(Util.IsBlank(aTemplate.ShareUrl), DBNull.Value, aTemplate.ShareUrl)
                    exp(fg.c_w_) = 1 ' disabled workflows

                    If exp.IsNew Then
                        If Not exp.InsertProcess(exp.TableName, Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then strError.AppendLine(transl.Translate(fg.d_i_, Localization.eTranslation_Areas.Web) & exp.LastException.ToString)
                    Else
                        If Not exp.UpdateProcess(Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then strError.AppendLine(transl.Translate(fg.d_J, Localization.eTranslation_Areas.Web) & exp.LastException.ToString)
                    End If
                Next
            Else
                strError.AppendLine(transl.Translate(fg.d_j_, Localization.eTranslation_Areas.Web))
            End If
            Return True
        Catch ex As Exception
            strError.AppendLine(ex.ToString)
            Return False
        End Try
    End Function

    ' template object doesn't have the option to edit the field html, but mailchimp template object does
    Public Shared Function EditTemplate(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper) As Boolean
        ' Creates or updates a template in MailChimp from the record's name, folder and HTML, then
        ' saves the record. A new record is filled from the response before it is inserted. An
        ' existing record is saved as the user entered it, because the update response is not
        ' copied back.
        Dim apikey As String = fg.i_
        Dim aTransl As New Translator
        Dim apierrorStr As String = fg.i_
        Dim aTemplate As Template = Nothing
        Try
            apikey = GetAPIKey(Entity.DataManager)

            'check api connection -> MailChimpManager throws exception if apikey is wrong
            If Not TestMailChimpApi(apikey, apierrorStr) Then
                Throw New ArgumentException(apierrorStr)
            End If

            'call template
            Dim templateManager As New MailChimpManager(apikey)

            If Entity.IsNew Then
                ' New templates are created with Nothing as the folder argument, whatever the
                ' record holds.
                aTemplate = templateManager.Templates.CreateAsync(CStr(Entity(fg.d_E)), Nothing, CStr(Entity(fg.Dr_))).Result
            Else
                ' The folder argument falls back to a fixed value when the record has none, and
                ' the stored id must convert to Integer.
                aTemplate = templateManager.Templates.UpdateAsync(CInt(Entity(fg.F)), CStr(Entity(fg.d_E)), CStr(IIf(Util.IsBlank(Entity(fg.c_u_)), fg.i_, Entity(fg.c_u_))), CStr(Entity(fg.Dr_))).Result
            End If

            If Entity.IsNew Then
                Entity(fg.F) = aTemplate.Id
                Entity(fg.c_q_) = IIf(Util.IsBlank(aTemplate.Type), DBNull.Value, aTemplate.Type)
                Entity(fg.d_E) = IIf(Util.IsBlank(aTemplate.Name), DBNull.Value, aTemplate.Name)
                Entity(fg.d_e_) = IIf(Util.IsBlank(aTemplate.DragAndDrop), DBNull.Value, aTemplate.DragAndDrop)
                Entity(fg.d_F) = IIf(Util.IsBlank(aTemplate.Responsive), DBNull.Value, aTemplate.Responsive)
                Entity(fg.d_f_) = IIf(Util.IsBlank(aTemplate.Category), DBNull.Value, aTemplate.Category)
                ' The creation date is set from the local clock, not from the response.
                Entity(fg.d_G) = Date.Now
                Entity(fg.d_g_) = IIf(Util.IsBlank(aTemplate.CreatedBy), DBNull.Value, aTemplate.CreatedBy)
                Entity(fg.d_H) = IIf(Util.IsBlank(aTemplate.Active), DBNull.Value, aTemplate.Active)
                Entity(fg.c_u_) = IIf(Util.IsBlank(aTemplate.FolderId), DBNull.Value, aTemplate.FolderId)
                Entity(fg.d_h_) = IIf(Util.IsBlank(aTemplate.Thumbnail), DBNull.Value, aTemplate.Thumbnail)
                Entity(fg.d_I) = IIf(Util.IsBlank(aTemplate.ShareUrl), DBNull.Value, aTemplate.ShareUrl)
                Entity(fg.c_w_) = 1
                If Not Entity.InsertProcess(Entity.TableName, Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then
                    Ret.Success = False
                    Ret.LastException = Entity.LastException
                    Return False
                End If
            Else
                If Not Entity.UpdateProcess(Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then
                    Ret.Success = False
                    Ret.LastException = Entity.LastException
                    Return False
                End If
            End If

            Ret.Success = True
            Ret.JSCode = fg.d_c_
            Return True
        Catch ex As System.AggregateException
            Ret.Success = False
            Ret.LastException = New Exception(aTransl.Translate(fg.d_K, Localization.eTranslation_Areas.Web) & CatchAggregateException(ex))
            Return False
        Catch UnhandledException As Exception
            Ret.Success = False
            Ret.LastException = UnhandledException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same order as DeleteCampaign: local delete, then key test, then remote delete by the
    ''' record's id converted to Integer.
    ''' </summary>
    Public Shared Function DeleteTemplate(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper) As Boolean

        Dim apikey As String = fg.i_
        Dim aTransl As New Translator
        Dim apierrorStr As String = fg.i_
        Try

            If Entity.DeleteProcess(Entity.TableName, Settings.ObjectSettings.eUpdateType.Standard, fg.i_) Then

                apikey = GetAPIKey(Entity.DataManager)

                'check api connection -> MailChimpManager throws exception if apikey is wrong
                If Not TestMailChimpApi(apikey, apierrorStr) Then
                    Throw New ArgumentException(apierrorStr)
                End If

                'delete MailChimp template
                Dim templateManager As New MailChimpManager(apikey)
                templateManager.Templates.DeleteAsync(CInt(Entity(fg.F))).Wait()

                Ret.Success = True
                Ret.JSCode = fg.d_c_
                Return True
            Else
                Ret.Success = False
                Ret.LastException = Entity.LastException
                Return False
            End If
        Catch ex As System.AggregateException
            Ret.Success = False
            Ret.LastException = New Exception(aTransl.Translate(fg.d_k_, Localization.eTranslation_Areas.Web) & CatchAggregateException(ex))
            Return False
        Catch UnhandledException As Exception
            Ret.Success = False
            Ret.LastException = UnhandledException
            Return False
        End Try
    End Function

#End Region

#Region "Lists/Clients"

    ''' <summary>
    ''' Same flow as RefreshCampaigns, applied to lists. GetContactsFromMailChimp calls this first
    ''' and then clears the script it sets.
    ''' </summary>
    Public Shared Function RefreshLists(ByVal Entity As EntityCollection, ByRef Ret As ProcessHelper) As Boolean

        Dim transl As New Translator
        Dim apierrorStr As New StringBuilder
        Dim apiErrorMsg As String = fg.i_
        Try

            If Not Entity.CanUpdate Then
                Ret.LastException = New LocalizedException(transl.Translate(fg.BH, Localization.eTranslation_Areas.Web), LocalizedException.SeverityTypes.Code)
                Return False
            End If

            Dim apikey As String = GetAPIKey(Entity.DataManager)

            'check api connection -> Exception if connection fails
            If Not TestMailChimpApi(apikey, apiErrorMsg) Then
                Throw New ArgumentException(apiErrorMsg)
            End If

            'get data
            CreateAndUpdateLists(apikey, apierrorStr, Ret, Entity.DataManager)

            'app callback and end
            If apierrorStr.Length <> 0 Then
                If apierrorStr.ToString.Split(New String() {System.Environment.NewLine}, StringSplitOptions.None).Length > 2 Then
                    Dim strErrorsEscaped As String = apierrorStr.ToString.Replace(fg.c_i_, fg.c_J).Replace(fg.c_j_, fg.c_K)
                    Ret.JSCode = fg.c_k_ & strErrorsEscaped & fg.c_L
                Else
                    Ret.WarningMessage = apierrorStr.ToString
                End If
                Ret.Success = True
                Return True
            Else
                Ret.JSCode = fg.d_L
                Ret.Success = True
                Return True
            End If
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

#Region "List/Clients API"

    Private Shared Function GetAllLists(ByVal apikey As String) As Object
        Try
            Dim manager = New MailChimpManager(apikey)
            ' Nothing is passed as the request, which leaves paging to the client's default.
            Dim task = manager.Lists.GetAllAsync(Nothing)
            GetAllLists = task.Result
        Catch ex As Exception
            GetAllLists = Nothing
        End Try
    End Function

    Private Shared Function GetAllMembers(ByVal apikey As String, ByVal listId As String) As Object
        Try
            Dim manager = New MailChimpManager(apikey)
            ' No request options are passed, so the client's default paging applies to the members
            ' returned.
            Dim task = manager.Members.GetAllAsync(listId)
            GetAllMembers = task.Result
        Catch ex As Exception
            GetAllMembers = Nothing
        End Try
    End Function

#End Region

    ''' <summary>
    ''' List sync. Each list MailChimp returns is inserted or updated by id; then one SQL update
    ''' runs per member of that list, using the list id and the member's address. Every member of
    ''' every list is fetched on each refresh, so the number of statements grows with total
    ''' membership.
    ''' </summary>
    Private Shared Function CreateAndUpdateLists(ByVal apikey As String, ByRef strError As StringBuilder, ByVal Ret As ProcessHelper, ByVal SubDs As DataManager) As Boolean

        Dim lists As IEnumerable(Of List) = Nothing
        Dim members As IEnumerable(Of Member) = Nothing
        Dim exp As EntityObject = Nothing
        Dim transl As New Translator
        Try
            'get data from MailChimp Class library
            lists = GetAllLists(apikey)

            ' Runs before the fetch result is checked.
            SubDs.ExecuteSql(fg.d_l_)

            If lists.Count > 0 Then
                For Each aList In lists

                    'List insert/update process
                    exp = New EntityObject(fg.d_M, fg.c_p_ & EscapeSql(aList.Id) & fg.a_G, Ret.ConfToken, SubDs)
                    exp(fg.F) = aList.Id
                    exp(fg.c_Q) = aList.WebId
                    exp(fg.d_E) = aList.Name
                    ' Contact fields are copied as they come, without the blank-to-DBNull mapping
                    ' used for the optional fields below.
                    With aList.Contact
                        exp(fg.d_m_) = .Company
                        exp(fg.d_N) = .Address1
                        exp(fg.d_n_) = .Address2
                        exp(fg.Cz_) = .City
                        exp(fg.c_A) = .State
                        exp(fg.c_a_) = .Zip
                        exp(fg.c_B) = .Country
                        exp(fg.O) = .Phone
                    End With
                    exp(fg.d_O) = IIf(Util.IsBlank(aList.PermissionReminder), DBNull.Value, aList.PermissionReminder)
                    exp(fg.d_o_) = IIf(Util.IsBlank(aList.CampaignDefaults.FromName), DBNull.Value, aList.CampaignDefaults.FromName)
                    exp(fg.d_P) = IIf(Util.IsBlank(aList.CampaignDefaults.FromEmail), DBNull.Value, aList.CampaignDefaults.FromEmail)
                    exp(fg.d_p_) = IIf(Util.IsBlank(aList.CampaignDefaults.Subject), DBNull.Value, aList.CampaignDefaults.Subject)
                    exp(fg.d_Q) = IIf(Util.IsBlank(aList.CampaignDefaults.Language), DBNull.Value, aList.CampaignDefaults.Language)
                    exp(fg.d_q_) = IIf(Util.IsBlank(aList.EmailTypeOption), DBNull.Value, aList.EmailTypeOption)
                    exp(fg.d_R) = IIf(Util.IsBlank(aList.Visibility), DBNull.Value, aList.Visibility)
                    exp(fg.d_G) = aList.DateCreated
                    ' Member and campaign counts are snapshots of the list's stats at sync time.
                    exp(fg.d_r_) = aList.Stats.MemberCount
                    exp(fg.d_S) = aList.Stats.CampaignCount
                    exp(fg.c_w_) = 1 ' disabled workflows

                    If exp.IsNew Then
                        If Not exp.InsertProcess(exp.TableName, Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then strError.AppendLine(transl.Translate(fg.d_s_, Localization.eTranslation_Areas.Web) & exp.LastException.ToString)
                    Else
                        If Not exp.UpdateProcess(Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then strError.AppendLine(transl.Translate(fg.d_T, Localization.eTranslation_Areas.Web) & exp.LastException.ToString)
                    End If

                    'update potential contacts reference when a user is opted out from a certain mailchimp client to avoid to receive additional comunications
                    members = GetAllMembers(apikey, aList.Id)
                    For Each aMember In members
                        ' Builds one statement per member from the member's own list id and
                        ' address, with quotes doubled.
                        SubDs.ExecuteSql(fg.c_f_ & EscapeSql(aMember.ListId) & fg.d_t_ & EscapeSql(aMember.EmailAddress) & fg.c_g_)
                    Next

                Next
            Else
                strError.AppendLine(transl.Translate(fg.d_U, Localization.eTranslation_Areas.Web))
            End If
            Return True
        Catch ex As Exception
            strError.AppendLine(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates or updates a MailChimp list from the record, then saves the record with the id, web
    ''' id and counts from the response. Name, company, permission reminder, default sender and
    ''' email type option are always sent; the other contact and default fields are sent only when
    ''' set.
    ''' </summary>
    Public Shared Function EditList(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper) As Boolean
        Dim apikey As String = fg.i_
        Dim aTransl As New Translator
        Dim apierrorStr As String = fg.i_
        Try
            apikey = GetAPIKey(Entity.DataManager)

            'check api connection -> MailChimpManager throws exception if apikey is wrong
            If Not TestMailChimpApi(apikey, apierrorStr) Then
                Throw New ArgumentException(apierrorStr)
            End If

            'call list through mailchimpmanager
            Dim listManager As New MailChimpManager(apikey)

            ' create user-editable list data 
            Dim listData As New List With {.Name = CStr(Entity(fg.d_E)), .Contact = New Contact With {.Company = CStr(Entity(fg.d_m_))}, _
                                              .PermissionReminder = CStr(Entity(fg.d_O)), .CampaignDefaults = New CampaignDefaults With {.FromEmail = CStr(Entity(fg.d_P)), .FromName = CStr(Entity(fg.d_o_))}, _
                                              .EmailTypeOption = CBool(Entity(fg.d_q_))}
            ' Existing records send their id, so the list is updated in place.
            If Not Entity.IsNew Then listData.Id = CStr(Entity(fg.F))
            If Not Util.IsBlank(Entity(fg.d_N)) Then listData.Contact.Address1 = CStr(Entity(fg.d_N))
            If Not Util.IsBlank(Entity(fg.d_n_)) Then listData.Contact.Address2 = CStr(Entity(fg.d_n_))
            If Not Util.IsBlank(Entity(fg.Cz_)) Then listData.Contact.City = CStr(Entity(fg.Cz_))
            If Not Util.IsBlank(Entity(fg.c_A)) Then listData.Contact.State = CStr(Entity(fg.c_A))
            If Not Util.IsBlank(Entity(fg.c_a_)) Then listData.Contact.Zip = CStr(Entity(fg.c_a_))
            If Not Util.IsBlank(Entity(fg.c_B)) Then listData.Contact.Country = CStr(Entity(fg.c_B))
            If Not Util.IsBlank(Entity(fg.O)) Then listData.Contact.Phone = CStr(Entity(fg.O))
            If Not Util.IsBlank(Entity(fg.d_Q)) Then listData.CampaignDefaults.Language = CStr(Entity(fg.d_Q))
            If Not Util.IsBlank(Entity(fg.d_p_)) Then listData.CampaignDefaults.Subject = CStr(Entity(fg.d_p_))
            If Not Util.IsBlank(Entity(fg.d_R)) Then
                ' The record's visibility text is compared with one fixed value. A match gives
                ' enum value 1; anything else gives 0.
                listData.Visibility = CType(IIf(Entity(fg.d_R) = fg.d_u_, 1, 0), Visibility)
            End If
            ' create list
            Dim aList = listManager.Lists.AddOrUpdateAsync(listData).Result

            ' update list external id
            Entity(fg.F) = aList.Id
            Entity(fg.c_Q) = aList.WebId
            ' DateCreated is overwritten with the local time on every edit, existing lists
            ' included.
            Entity(fg.d_G) = Date.Now
            ' Counts fall back to DBNull when the response leaves them blank.
            Entity(fg.d_r_) = IIf(Util.IsBlank(aList.Stats.MemberCount), DBNull.Value, aList.Stats.MemberCount)
            Entity(fg.d_S) = IIf(Util.IsBlank(aList.Stats.CampaignCount), DBNull.Value, aList.Stats.CampaignCount)
            Entity(fg.c_w_) = 1 'disable workflows

            If Entity.IsNew Then
                If Not Entity.InsertProcess(Entity.TableName, Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then
                    Ret.Success = False
                    Ret.LastException = Entity.LastException
                    Return False
                End If
            Else
                If Not Entity.UpdateProcess(Settings.ObjectSettings.eUpdateType.Standard, Nothing) Then
                    Ret.Success = False
                    Ret.LastException = Entity.LastException
                    Return False
                End If
            End If

            Ret.Success = True
            Ret.JSCode = fg.d_L
            Return True
        Catch ex As System.AggregateException
            Ret.Success = False
            Ret.LastException = New Exception(aTransl.Translate(fg.d_K, Localization.eTranslation_Areas.Web) & CatchAggregateException(ex))
            Return False
        Catch UnhandledException As Exception
            Ret.Success = False
            Ret.LastException = UnhandledException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same order as DeleteCampaign: local delete, then key test, then remote list delete by the
    ''' record's id.
    ''' </summary>
    Public Shared Function DeleteList(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper) As Boolean

        Dim apikey As String = fg.i_
        Dim aTransl As New Translator
        Dim apierrorStr As String = fg.i_
        Try

            If Entity.DeleteProcess(Entity.TableName, Settings.ObjectSettings.eUpdateType.Standard, fg.i_) Then

                apikey = GetAPIKey(Entity.DataManager)

                'check api connection -> MailChimpManager throws exception if apikey is wrong
                If Not TestMailChimpApi(apikey, apierrorStr) Then
                    Throw New ArgumentException(apierrorStr)
                End If

                'delete MailChimp List
                Dim listManager As New MailChimpManager(apikey)
                listManager.Lists.DeleteAsync(CStr(Entity(fg.F))).Wait()

                Ret.Success = True
                Ret.JSCode = fg.d_L
                Return True
            Else
                Ret.Success = False
                Ret.LastException = Entity.LastException
                Return False
            End If
        Catch ex As System.AggregateException
            Ret.Success = False
            Ret.LastException = New Exception(aTransl.Translate(fg.d_V, Localization.eTranslation_Areas.Web) & CatchAggregateException(ex))
            Return False
        Catch UnhandledException As Exception
            Ret.Success = False
            Ret.LastException = UnhandledException
            Return False
        End Try
    End Function

    'Add contact to ONE AND ONLY list
    Public Shared Function AddContactToList(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper, ByVal ListID As String) As Boolean
        ' Pushes one contact record to one list and, when MailChimp returns the member, marks the
        ' record locally as sent. It follows one pass of UploadPotentialContacts' loop, with two
        ' differences. It also resets to 0 the field GeneratePotentialContacts sends as 0, and it
        ' does not run the temp-contact cleanup.
        Dim apikey As String = fg.i_
        Dim aTransl As New Translator
        Dim apierrorStr As String = fg.i_
        Dim strErrors As New StringBuilder
        Try
            apikey = GetAPIKey(Entity.DataManager)

            'check api connection -> MailChimpManager throws exception if apikey is wrong
            If Not TestMailChimpApi(apikey, apierrorStr) Then
                Throw New ArgumentException(apierrorStr)
            End If

            'call members through mailchimpmanager
            Dim aMember = CreateAndUpdateMember(Entity, ListID, True, apikey, strErrors)
            ' A Nothing result leaves the record as it was. The error text is then in strErrors
            ' and is reported below.
            If aMember IsNot Nothing Then
                'update                                
                Entity.DataManager.ExecuteSql(fg.c_f_ & EscapeSql(ListID) & fg.c_G & EscapeSql(aMember.EmailAddress) & fg.c_g_)
                Entity(fg.c_H) = 1
                Entity(fg.c_v_) = ListID ' the row read before the update above is written back whole
                Entity(fg.c_c_) = 0
                Entity(fg.a_d_) = aMember.Status.ToString() ' by name, as the status cases below and the member import keep it
                Entity.Update()
            End If

            'app callback and end
            If strErrors.Length <> 0 Then
                If strErrors.ToString.Split(New String() {System.Environment.NewLine}, StringSplitOptions.None).Length > 2 Then
                    Dim strErrorsEscaped As String = strErrors.ToString.Replace(fg.c_i_, fg.c_J).Replace(fg.c_j_, fg.c_K)
                    Ret.JSCode = fg.c_k_ & strErrorsEscaped & fg.c_L
                Else
                    Ret.WarningMessage = strErrors.ToString
                End If
                Ret.Success = True
                Return True
            Else
                Ret.Success = True
                Return True
            End If
        Catch ex As System.AggregateException
            Ret.Success = False
            Ret.LastException = New Exception(aTransl.Translate(fg.d_v_, Localization.eTranslation_Areas.Web) & CatchAggregateException(ex))
            Return False
        Catch UnhandledException As Exception
            Ret.Success = False
            Ret.LastException = UnhandledException
            Return False
        End Try
    End Function

    'Delete contact from ONE AND ONLY list
    Public Shared Function DeleteContactFromList(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper, ByVal ListID As String) As Boolean
        ' Removes the contact's address from one MailChimp list, then runs a statement built from
        ' the list id and address to update the local entries. The remote delete comes first, so a
        ' failure there leaves local data unchanged.
        Dim apikey As String = fg.i_
        Dim aTransl As New Translator
        Dim apierrorStr As String = fg.i_
        Dim strErrors As New StringBuilder
        Try
            apikey = GetAPIKey(Entity.DataManager)

            'check api connection -> MailChimpManager throws exception if apikey is wrong
            If Not TestMailChimpApi(apikey, apierrorStr) Then
                Throw New ArgumentException(apierrorStr)
            End If

            ' If contact is about to be deleted from mailchimp, the proper thing is to physically remove it on the spot
            ' if it doesnt belong to the list anymore to avoid subscriptions to irrelevant campaigns. 

            ' External move -> delete the contact from the old list to avoid spamming/useless comunications
            Dim listManager As New MailChimpManager(apikey)
            ' The member is identified by the record's address and deleted from that list only.
            listManager.Members.DeleteAsync(ListID, CStr(Entity(fg.CX))).Wait()

            ' update list id info in potential contacts
            Entity.DataManager.ExecuteSql(fg.d_W & EscapeSql(ListID) & fg.[DO] & EscapeSql(Entity(fg.CX)) & fg.a_G)

            'App callback and end
            Ret.Success = True
            Return True
        Catch ex As System.AggregateException
            Ret.Success = False
            Ret.LastException = New Exception(aTransl.Translate(fg.d_v_, Localization.eTranslation_Areas.Web) & CatchAggregateException(ex))
            Return False
        Catch UnhandledException As Exception
            Ret.Success = False
            Ret.LastException = UnhandledException
            Return False
        End Try
    End Function

#End Region

#Region "Membership"

    ''' <summary>
    ''' Builds a MailChimp member from a contact record and sends it with AddOrUpdateAsync, which
    ''' creates it on the list or updates it. Returns the member MailChimp sends back, or Nothing
    ''' after appending the exception text to strError. Rewrite is not read.
    ''' </summary>
    Private Shared Function CreateAndUpdateMember(ByVal enty As EntityObject, ByVal listId As String, ByVal Rewrite As Boolean, ByVal apikey As String, ByRef strError As StringBuilder) As Member
        Try
            'In sync operations the condition is always the same -> ADD OR UPDATE
            ' note: this function is useful to get status changes as subscription/unsubscription process sync as well
            Dim newStatus As Integer
            ' The record's status text is compared with four stored names, giving Unsubscribed,
            ' Cleaned, Transactional or Pending. Any other value, blank included, becomes
            ' Subscribed.
            Select Case enty(fg.a_d_)
                Case fg.Da_
                    newStatus = Status.Unsubscribed
                Case fg.d_w_
                    newStatus = Status.Cleaned
                Case fg.d_X
                    newStatus = Status.Transactional
                Case fg.d_x_
                    newStatus = Status.Pending
                Case Else
                    newStatus = Status.Subscribed
            End Select

            ' Important: To do direct updating via api, the API call is basically the same regardless 
            '            if you are updating an existing subscriber, changing an email address or 
            '            subscribing a friend.

            Dim manager As New MailChimpManager(apikey)
            ' The same status goes into StatusIfNew and Status, so a new member and an existing
            ' member end in the same state. A contact with no language is sent without one.
            Dim objContact As New Member With {.EmailAddress = CStr(enty(fg.CX)), .StatusIfNew = newStatus, .Language = If(Util.IsBlank(enty(fg.c_b_)), Nothing, CStr(enty(fg.c_b_))), .Status = newStatus}
            ' The first merge field is always sent, even when its value is blank; the second is
            ' sent only when the record has one.
            objContact.MergeFields.Add(fg.d_Y, enty(fg.Cx_))
            If Not Util.IsBlank(enty(fg.d_y_)) Then objContact.MergeFields.Add(fg.d_Z, enty(fg.d_y_))
            'filling address info
            If Not Util.IsBlank(enty(fg.Cy_)) AndAlso Not Util.IsBlank(enty(fg.Cz_)) AndAlso Not Util.IsBlank(enty(fg.c_A)) AndAlso Not Util.IsBlank(enty(fg.c_a_)) Then
                Dim dict As New Dictionary(Of String, Object)
                If Not Util.IsBlank(enty(fg.Cy_)) Then dict.Add(fg.d_z_, enty(fg.Cy_))
                If Not Util.IsBlank(enty(fg.CZ)) Then dict.Add(fg.EA, enty(fg.CZ))
                If Not Util.IsBlank(enty(fg.Cz_)) Then dict.Add(fg.Ea_, enty(fg.Cz_))
                If Not Util.IsBlank(enty(fg.c_A)) Then dict.Add(fg.EB, enty(fg.c_A))
                If Not Util.IsBlank(enty(fg.c_a_)) Then dict.Add(fg.Eb_, enty(fg.c_a_))
                If Not Util.IsBlank(enty(fg.c_B)) Then dict.Add(fg.EC, enty(fg.c_B))
                objContact.MergeFields.Add(fg.Ec_, dict)
            End If
            ' Blocks on the call. An API error here is caught below, so callers never get an
            ' AggregateException from this method.
            Return manager.Members.AddOrUpdateAsync(listId, objContact).Result ' mailchimp response
        Catch ex2 As Exception
            strError.AppendLine(ex2.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Imports the members of every list into the store. Lists are refreshed first through
    ''' RefreshLists. Then each stored list row's id is used to fetch its members, which
    ''' ArrayToLocalMemberDatatable turns into one table sent whole to a stored procedure. At the
    ''' end, any LastException left on the DataManager fails the call, even though the loop went on.
    ''' </summary>
    Public Shared Function GetContactsFromMailChimp(ByVal Entity As EntityCollection, ByRef Ret As ProcessHelper) As Boolean

        Dim apikey As String = fg.i_
        Dim apiErrorMsg As String = fg.i_
        Dim members As IEnumerable(Of Member) = Nothing
        Dim pars As New BaseCollection


        Try
            apikey = GetAPIKey(Entity.DataManager)

            'check api connection -> MailChimpManager throws exception if apikey is wrong
            If Not TestMailChimpApi(apikey, apiErrorMsg) Then
                Throw New ArgumentException(apiErrorMsg)
            End If

            'get client lists
            If RefreshLists(Entity, Ret) Then
                ' RefreshLists sets a script on success. Clearing it keeps that script from
                ' reaching this method's caller.
                Ret.JSCode = Nothing
                ' Reads the stored lists through a fixed query, so lists written by the refresh
                ' above are included.
                Dim ClientLists As DataTable = Entity.DataManager.DataTable(fg.ED)
                For Each row As DataRow In ClientLists.Rows
                    'get client members
                    members = GetAllMembers(apikey, CStr(row.Item(fg.F)))
                    ' Lists with no members, or whose fetch failed, are skipped.
                    If Not Util.IsBlank(members) AndAlso members.Count > 0 Then
                        'Potential Contacts insert process into DS
                        Dim dt As DataTable = ArrayToLocalMemberDatatable(members.ToList)
                        pars.Clear()
                        pars.Add(fg.Ed_, dt)
                        Entity.DataManager.ExecuteStored(fg.EE, pars)
                    End If
                Next
            End If

            'manage exceptions
            If Entity.DataManager.LastException Is Nothing Then
                Ret.Success = True
                Return True
            Else
                ' Rethrown so that the Catch below stores it in Ret.LastException.
                Throw Entity.DataManager.LastException
            End If
        Catch ex As Exception
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try
    End Function

#End Region

#Region "ProcessDependeciesMailChimpObjectsContacts"

    ''' <summary>
    ''' Answers a change on an object-contacts form by giving ten fields new option queries. The ten
    ''' fields are the keys GeneratePotentialContacts maps from each source row. When the changed
    ''' property is the view field and it has a value, each field's options become the view's column
    ''' names. Otherwise each field's configured SQL is narrowed by the selected object name.
    ''' </summary>
    Public Shared Function ProcessDependeciesMailChimpObjectsContacts(ByVal aSender As FormSender, ByRef Ret As ProcessHelper) As List(Of FormAction)
        Try

            'Load new Where by selected formValue
            Dim resp As New List(Of FormAction)
            Dim fieldsChanged As New List(Of String)
            ' Built from the object name held in the form, and used only in the view branch.
            Dim entityObj As New EntityObject(aSender.FormValues(fg.a_C).ToString, GlobalVars.ConfToken)
            ' This is the field GeneratePotentialContacts reads to choose between a view and the
            ' whole collection.
            If aSender.PropertyName = fg.Cw_ AndAlso Not Util.IsBlank(aSender.FormValues(fg.Cw_)) Then
                fieldsChanged.AddRange(New String() {fg.CS, fg.CX, fg.Cx_, fg.CY, fg.Cy_, fg.CZ, fg.Cz_, fg.c_A, fg.c_a_, fg.c_B})
                For Each fld In fieldsChanged
                    ' For each field, the column-name query uses that property's SQLValueField
                    ' from the object-contacts configuration.
                    resp.Add(New FormAction With {.PropertyName = fld, .changeSQL = True,
                    .newSqlItems = entityObj.GetViewColumnsNames(aSender.FormValues(fg.Cw_).ToString,
                    GlobalVars.ConfToken.ObjectsConfiguration(fg.c_d_).Properties(fld).SQLValueField)})
                Next
            Else
                fieldsChanged.AddRange(New String() {fg.CS, fg.CX, fg.Cx_, fg.CY, fg.Cy_, fg.CZ, fg.Cz_, fg.c_A, fg.c_a_, fg.c_B})
                For Each fld In fieldsChanged
                    ' AddWhere adds a filter on the escaped object name to the field's configured
                    ' SQL. The result then goes through ParseDefaultVars for the current user.
                    resp.Add(New FormAction With {.PropertyName = fld, .changeSQL = True,
                    .newSQL = GlobalVars.ConfToken.UserSecurity.ParseDefaultVars(
                    SQLUtilities.AddWhere(GlobalVars.ConfToken.ObjectsConfiguration(fg.c_d_).Properties(fld)._SQlSentence, fg.Ee_ & EscapeSql(aSender.FormValues(fg.a_C)) & fg.a_G, True))})
                Next
            End If

            Ret.Success = True
            Return resp
        Catch UnhandledException As Exception
            Ret.Success = False
            Ret.LastException = UnhandledException
            ' Returns Nothing on failure, with the exception in Ret.
            Return Nothing
        End Try
    End Function

#End Region

#Region "Catch AggregateException to extract error info"

    ''' <summary>
    ''' Reads the API key with one fixed query through the DataManager passed in, so callers get the
    ''' key of the store they are working on. No check is made here; TestMailChimpApi handles a
    ''' blank key.
    ''' </summary>
    Private Shared Function GetAPIKey(ByVal ds As DataManager) As String
        Return CStr(ds.GetValue(fg.EF))
    End Function

    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a quoted SQL literal: it's becomes
    ''' it''s. Non-string values are turned into text first with Convert.ToString.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Flattens an AggregateException into one string. A MailChimpException gives each of its field
    ''' errors wrapped in fixed texts, or its Detail when it lists none. Other inner exceptions give
    ''' their Message, and with no inner exceptions the outer Message is used. The pieces are joined
    ''' with no separator of their own.
    ''' </summary>
    Private Shared Function CatchAggregateException(ByVal ex As System.AggregateException) As String
        Dim errorText As New StringBuilder
        If ex.InnerExceptions.Count > 0 Then
            For Each innerEx In ex.InnerExceptions
                Dim apiEx = TryCast(innerEx, MailChimpException)

                If apiEx Is Nothing Then
                    errorText.Append(innerEx.Message)
                ElseIf apiEx.Errors.Count > 0 Then
                    For Each apiError In apiEx.Errors
                        errorText.Append(fg.Ef_ & apiError.Field & fg.EG & apiError.Message & fg.Eg_)
                    Next
                Else
                    errorText.Append(apiEx.Detail)
                End If
            Next
        Else
            errorText.Append(ex.Message)
        End If
        Return errorText.ToString
    End Function

#End Region

#Region "Test ApiKey"

    ''' <summary>
    ''' Runs one fixed statement on the collection's DataManager. The key is not tested and
    ''' MailChimp is not contacted.
    ''' </summary>
    Public Shared Function ChangeMailChimpAccount(ByVal Entity As EntityCollection, ByRef Ret As ProcessHelper) As Boolean
        'Deletes all actual synced data to another customer to use the same app 
        Try
            Dim sql_delsyncdata As String = fg.EH

            Entity.DataManager.ExecuteSql(sql_delsyncdata)

            Ret.Success = True
            Ret.JSCode = fg.c_O
            Return True
        Catch UnhandledException As Exception
            Ret.Success = False
            Ret.LastException = UnhandledException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks a key by calling the API info endpoint and reports failure through errorMsg rather
    ''' than by throwing. A blank key, a blank response and any exception each produce their own
    ''' translated message. Callers throw that message as an ArgumentException.
    ''' </summary>
    Public Shared Function TestMailChimpApi(ByVal apiKey As String, ByRef errorMsg As String) As Boolean
        Dim transl As New Translator

        Try

            'Check apiKey value
            If Util.IsBlank(apiKey) Then
                errorMsg = transl.Translate(fg.Eh_, Localization.eTranslation_Areas.Web)
                Return False
            End If

            Dim manager = New MailChimpManager(apiKey)
            ' Blocks on the call, so any failure, including a key the API rejects, lands in the
            ' Catch.
            Dim p = manager.Api.GetInfoAsync().Result

            If Not Util.IsBlank(p) Then
                Return True
            Else
                errorMsg = transl.Translate(fg.EI, Localization.eTranslation_Areas.Web)
                Return False
            End If

        Catch RestException As Exception
            ' The Catch named RestException takes every exception type, and the underlying reason
            ' is replaced by one translated message.
            errorMsg = transl.Translate(fg.Ei_, Localization.eTranslation_Areas.Web)
            Return False
        End Try
    End Function

#End Region

#Region "Mapping returned arrays to DS tables"

    ''' <summary>
    ''' Turns MailChimp members into a table of twelve columns for the member-import stored
    ''' procedure. Each member gives one row: address, the two merge fields CreateAndUpdateMember
    ''' writes, six address parts, status, language and VIP flag. Any failure is rethrown as an
    ''' InvalidOperationException with a fixed message and the original exception as its inner
    ''' exception.
    ''' </summary>
    Private Shared Function ArrayToLocalMemberDatatable(items As IList) As DataTable
        Try
            'table structure
            Dim dt As New DataTable
            ' Columns added by name alone are String columns, so every value, the VIP flag
            ' included, is stored as text.
            For Each column As String In {fg.CX, fg.Cx_, fg.CY, fg.Cy_, fg.CZ, fg.Cz_, fg.c_A, fg.c_a_, fg.c_B, fg.a_d_, fg.c_b_,
                             fg.c_C} 'fields with input values (another ones, deduced values)
                dt.Columns.Add(column)
            Next

            For i As Integer = 0 To items.Count - 1
                Dim dr As DataRow = dt.NewRow
                dr.Item(fg.CX) = items(i).EmailAddress
                dr.Item(fg.Cx_) = items(i).MergeFields(fg.d_Y)
                dr.Item(fg.CY) = items(i).MergeFields(fg.d_Z)
                ' Members without the address merge field get DBNull in all six address columns.
                If Not Util.IsBlank(items(i).MergeFields(fg.Ec_)) Then
                    ' The address merge field holds a nested object per part. Each part's value is
                    ' read late-bound through CallByName, using one fixed property name.
                    dr.Item(fg.Cy_) = CallByName(items(i).MergeFields(fg.Ec_)(fg.d_z_), fg.c_m_, CallType.Get)
                    dr.Item(fg.CZ) = CallByName(items(i).MergeFields(fg.Ec_)(fg.EA), fg.c_m_, CallType.Get)
                    dr.Item(fg.Cz_) = CallByName(items(i).MergeFields(fg.Ec_)(fg.Ea_), fg.c_m_, CallType.Get)
                    dr.Item(fg.c_A) = CallByName(items(i).MergeFields(fg.Ec_)(fg.EB), fg.c_m_, CallType.Get)
                    dr.Item(fg.c_a_) = CallByName(items(i).MergeFields(fg.Ec_)(fg.Eb_), fg.c_m_, CallType.Get)
                    dr.Item(fg.c_B) = CallByName(items(i).MergeFields(fg.Ec_)(fg.EC), fg.c_m_, CallType.Get)
                Else
                    dr.Item(fg.Cy_) = DBNull.Value
                    dr.Item(fg.CZ) = DBNull.Value
                    dr.Item(fg.Cz_) = DBNull.Value
                    dr.Item(fg.c_A) = DBNull.Value
                    dr.Item(fg.c_a_) = DBNull.Value
                    dr.Item(fg.c_B) = DBNull.Value
                End If
                ' Status is stored by enum name, the same form the upload paths write back to the
                ' record.
                dr.Item(fg.a_d_) = items(i).Status.ToString()
                dr.Item(fg.c_b_) = items(i).Language
                dr.Item(fg.c_C) = items(i).IsVip
                dt.Rows.Add(dr)
            Next

            Return dt

        Catch ex As Exception
            ' The fixed message replaces the outer text, and the original failure stays reachable
            ' through InnerException.
            Throw New InvalidOperationException(fg.Ej_, ex)
        End Try
    End Function

#End Region

End Class
