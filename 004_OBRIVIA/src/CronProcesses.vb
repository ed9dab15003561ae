' Runs scheduled message jobs and validates cron schedules. BuildMailAndNotices walks template
' rows and runs each row's queries on that row's own connection. It turns the results into queued
' mail, notice and SMS records, committing each kind in its own transaction together with its
' status SQL. SendMails and SendSms read the queued rows through stored procedures and deliver
' them one by one, then write back the delivered ids in one call and each failure separately. The
' public entry points report through the ProcessHelper Ret, while the private builders throw
' InvalidOperationException for their callers to catch.
Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Data
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Mails
Imports OBRIVIA.Objects
Imports OBRIVIA.Processing
Imports OBRIVIA.Processing.ProcessManager
Imports OBRIVIA.Security

''' <summary>
''' Holds no fields of its own; every method is Shared and creates the DataManager instances it
''' needs, so calls share no state beyond the objects passed in.
''' </summary>
Public Class CronProcesses

#Region "Class Helper"

    ''' <summary>
    ''' Carries one document's resolved path and file name from CreateMailAttachments to CreateMail,
    ''' which inserts one attachment record per instance.
    ''' </summary>
    Public Class mAttachment

        Public MailId As Integer
        Public Name As String
        Public path As String

    End Class

#End Region

    ''' <summary>
    ''' Delivers every queued mail returned by Strings.spGetMailsToSend, impersonated while sending,
    ''' then writes the outcome back. Delivered ids go to Strings.spSetMailSent in a single call,
    ''' and each failure goes to Strings.spSetMailSentError with its message. A failure of one mail
    ''' only moves that mail to the failure list; only an error outside the per-mail loop makes the
    ''' function return False.
    ''' </summary>
    Public Shared Function SendMails(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper) As Boolean

        Dim oImpersonate As New Security.Impersonate

        Try

            Dim oDm As New DataManager(Strings.dBJalsaliaSelect)
            Dim ds As New DataSet

            ' Ids of delivered mails; key and value are both the mail id, and only the keys are
            ' read later.
            Dim mailsToDelete = New Utilities.General.BaseCollection
            ' Failed mail ids mapped to the error text recorded for them.
            Dim mailsTonoSent = New Utilities.General.BaseCollection
            ' Stays empty; it only serves as the parameter collection of the fetch below.
            Dim mailsToIntent = New Utilities.General.BaseCollection

            ' The fetch fills ds with the tables named by Strings.dtMailsTables: the mails table
            ' drives the loop and the attachment table is filtered per mail. When the call fails
            ' or returns no mails, both lists stay empty and the function still reports success.
            If oDm.ExecuteStoredResult(Strings.spGetMailsToSend, mailsToIntent, ds, Strings.dtMailsTables) AndAlso ds.Tables(Strings.dtMails).Rows.Count > 0 Then

                ' Impersonation starts only when there is something to send; the Finally at the
                ' end undoes it on every exit.
                oImpersonate.startImpersonation()

                For Each drMail As DataRow In ds.Tables(Strings.dtMails).Rows

                    Try

                        ' Adjuntos
                        Dim lstAttachment As New List(Of Net.Mail.Attachment)
                        ' A new view per mail over the shared attachment table; the filter built
                        ' from Strings.rfiltermailid and the current mail id keeps only that
                        ' mail's attachments.
                        Dim dvAttachment As New DataView(ds.Tables(Strings.dtMailsAtt))

                        dvAttachment.RowFilter =
                        String.Format(Strings.rfiltermailid, drMail(Strings.fldMailId))
                        For Each drvAtta As DataRowView In dvAttachment

                            Try

                                ' The attachment file is opened here, so a missing or unreadable
                                ' path fails for this mail only and the loop goes on with the next
                                ' one.
                                lstAttachment.Add(New Net.Mail.Attachment(drvAtta(Strings.fldPath).ToString) With {.Name = drvAtta(Strings.fldAttName).ToString})
                            Catch ex As Exception

                                ' Wrapping keeps the file error as InnerException, and the catch
                                ' below stores that inner message rather than Strings.errMail16.
                                Throw New InvalidOperationException(Strings.errMail16, ex)
                            End Try
                        Next

                        ' Mailling
                        Mails.Mail.SendTemplateMail(drMail(Strings.fldSendto).ToString,
                                                    drMail(Strings.fldSubject).ToString,
                                                    drMail(Strings.fldTextHtml).ToString,
                                                    drMail(Strings.fldTextHtml).ToString,
                                                    Strings.emptystring,
                                                    lstAttachment,
                                                    drMail(Strings.fldSender).ToString,
                                                    Nothing,
                                                    Nothing,
                                                    drMail(Strings.fldDtinbox).ToString,
                                                    drMail(Strings.fldSendcc).ToString,
                                                    drMail(Strings.fldAliasMailFrom).ToString,
                                                    drMail(Strings.fldSendcco).ToString)

                        ' Acumulamos los id de los enviados
                        mailsToDelete.Add(drMail(Strings.fldMailId), drMail(Strings.fldMailId))

                    Catch ex As Exception

                        ' Recogemos las que no se pudieron enviar
                        mailsTonoSent.Add(drMail(Strings.fldMailId), If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ex.Message))
                    End Try
                Next


            End If

            ' Marcamos como enviados ( borramos ) los que se han enviado ( existen en el item )
            If mailsToDelete.Count > 0 Then

                Dim baseCollectionDel = New Utilities.General.BaseCollection
                Dim sb As Text.StringBuilder = New Text.StringBuilder

                ' Builds the id list for Strings.spSetMailSent; with a one-character separator,
                ' ids 12 and 15 become "12,15," at this point.
                For Each kvpItem As String In mailsToDelete.Keys

                    sb.Append(kvpItem & Strings.comma)
                Next

                ' Drops the last character, the separator left after the final id, so "12,15," is
                ' passed as "12,15". The Count check above guarantees at least one id, so the
                ' string is never empty here.
                baseCollectionDel.Add(Strings.fldMailIds, sb.ToString.Remove(sb.ToString.Length - 1, 1))
                oDm.ExecuteStored(Strings.spSetMailSent, baseCollectionDel)

            End If

            ' Marcamos como error los que no se han enviado
            If mailsTonoSent.Count > 0 Then

                ' One parameter collection is reused for every failed mail.
                Dim baseCollectionErr = New Utilities.General.BaseCollection

                ' Recorremos las  que se han intentado enviar y no se han enviado
                For Each kvp As KeyValuePair(Of String, Object) In mailsTonoSent

                    ' Each call carries only the current id and its error text.
                    baseCollectionErr.Add(Strings.fldMailId, kvp.Key)
                    baseCollectionErr.Add(Strings.fldError, kvp.Value)

                    oDm.ExecuteStored(Strings.spSetMailSentError, baseCollectionErr)

                    ' Clearing before the next pair keeps the previous mail's keys out of the next
                    ' call.
                    baseCollectionErr.Clear()

                Next

            End If

            ' Success means the batch ran, not that every mail was delivered; undelivered ones
            ' have been written back as errors.
            Ret.Success = True
            Return True

        Catch ex As Exception

            ' Reached when anything outside the per-mail try throws, such as the fetch or a
            ' write-back call; the exception reaches the caller through Ret.
            Ret.Success = False
            Ret.LastException = ex
            Return False
        Finally

            ' Runs on every exit, whether or not impersonation was started above.
            oImpersonate.undoImpersonation()
        End Try

    End Function

    ''' <summary>
    ''' Same flow as SendMails for rows from Strings.spGetSMSToSend, without impersonation or
    ''' attachments, and taking each SMS id from the Strings.fldMailId column. The shared Ret is
    ''' also passed to Sms.JalsaliaSendSms for each message. The Success value that call leaves in
    ''' Ret is therefore overwritten at the end of this function.
    ''' </summary>
    Public Shared Function SendSms(ByVal Entity As EntityObject, ByRef Ret As ProcessHelper) As Boolean

        Dim oDm As New DataManager(Strings.dBJalsaliaSelect)

        Try

            Dim dt As New DataTable
            Dim smsToSent = New Utilities.General.BaseCollection
            Dim smsTonoSent = New Utilities.General.BaseCollection
            Dim smsToIntent = New Utilities.General.BaseCollection

            ' The fetch fills a single DataTable here rather than a DataSet; no rows means nothing
            ' is sent or written back.
            If oDm.ExecuteStoredResult(Strings.spGetSMSToSend, smsToIntent, dt) AndAlso dt.Rows.Count > 0 Then

                For Each drSms As DataRow In dt.Rows

                    Try

                        ' JalsaliaSendSms reports failure through its return value and
                        ' Ret.LastException. Throwing here sends that cause into the failure
                        ' list.
                        If Sms.JalsaliaSendSms(Entity, drSms(Strings.fldMobile).ToString, drSms(Strings.fldSmsText).ToString, Ret) Then

                            smsToSent.Add(drSms(Strings.fldMailId), drSms(Strings.fldMailId))

                        Else
                            ' If Ret.LastException is Nothing, the catch below stores the message
                            ' of Strings.errSms01 itself instead of an inner message.
                            Throw New InvalidOperationException(Strings.errSms01, Ret.LastException)
                        End If

                    Catch ex As Exception

                        ' Recogemos las que no se pudieron enviar
                        smsTonoSent.Add(drSms(Strings.fldMailId), If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ex.Message))
                    End Try
                Next

            End If

            ' Marcamos como enviados ( borramos ) los que se han enviado ( existen en el item )
            If smsToSent.Count > 0 Then

                Dim baseCollectionDel = New Utilities.General.BaseCollection
                Dim sb As Text.StringBuilder = New Text.StringBuilder
                ' Same comma join and trailing-character trim as in SendMails, so ids 3 and 8
                ' reach Strings.spSetSMSSent as "3,8".
                For Each kvpItem As String In smsToSent.Keys

                    sb.Append(kvpItem & Strings.comma)
                Next

                baseCollectionDel.Add(Strings.fldMailIds, sb.ToString.Remove(sb.ToString.Length - 1, 1))
                oDm.ExecuteStored(Strings.spSetSMSSent, baseCollectionDel)

            End If

            ' Marcamos como error los que no se han enviado
            If smsTonoSent.Count > 0 Then

                Dim baseCollectionErr = New Utilities.General.BaseCollection

                ' Recorremos las  que se han intentado enviar y no se han enviado
                For Each kvp As KeyValuePair(Of String, Object) In smsTonoSent

                    ' Cleared after each call, so every Strings.spSetSMSSentError call carries
                    ' only one SMS id and its error.
                    baseCollectionErr.Add(Strings.fldMailId, kvp.Key)
                    baseCollectionErr.Add(Strings.fldError, kvp.Value)

                    oDm.ExecuteStored(Strings.spSetSMSSentError, baseCollectionErr)
                    baseCollectionErr.Clear()

                Next

            End If

            ' Overwrites whatever the last JalsaliaSendSms call left in Ret.Success.
            Ret.Success = True
            Return True

        Catch ex As Exception

            Ret.Success = False
            Ret.LastException = ex
            Return False
        Finally

            ' Closes the connection on every exit, including when the fetch throws.
            oDm.Close()

        End Try

    End Function

    ''' <summary>
    ''' Treats Entity as an EntityCollection of template rows. For each row it opens a DataManager
    ''' on the connection named in Strings.fldDbbol and runs up to three steps: mail, notice and
    ''' SMS. Each step runs only when its entry query is not blank, in its own transaction that also
    ''' runs that step's optional status SQL. Errors are collected per row and processing continues
    ''' with the next row. Ret.LastException then holds an ArgumentException with one message line
    ''' per error.
    ''' </summary>
    Public Shared Function BuildMailAndNotices(Entity As IEntity, ByRef Ret As ProcessHelper) As Boolean

        Try

            Dim eo As EntityObject
            Dim strError As New Text.StringBuilder
            Dim blnError As Boolean = False

            For Each eo In DirectCast(Entity, EntityCollection)

                ' A row with no connection name is reported and all three of its steps are
                ' skipped.
                If Utilities.General.Util.IsBlank(eo(Strings.fldDbbol).ToString) Then

                    strError.AppendLine(String.Format(Strings.errMail01, eo(Strings.fldPlantillaId), Strings.msgEmptyDbBolConnection))
                    blnError = True

                Else

                    Dim dm As DataManager = Nothing

                    Try

                        dm = New DataManager(eo(Strings.fldDbbol).ToString)
                        ' The 180-second timeout applies to every entry query and status SQL run
                        ' on this connection.
                        dm.Timeout = 180

                        ' Creamos el mail
                        If Not Utilities.General.Util.IsBlank(eo(Strings.fldDtentrymail).ToString) Then

                            ' The transaction opens before the entry query, so reading the
                            ' entries, writing the mails through dm and running the status SQL
                            ' commit or roll back together.
                            dm.BeginTrans()

                            ' Each row of the result becomes one mail; which columns the query
                            ' returns decides which mail fields CreateMail fills.
                            Dim dtm As DataTable = dm.DataTable(eo(Strings.fldDtentrymail).ToString)
                            'Relacionamos la Dbbol con su forma de persistir 
                            Dim oDMBol As DataManager = Nothing
                            ' Only when the connection name in lower case equals
                            ' Strings.DataConnectionLowerCase are the new records written through dm and so
                            ' inside its transaction. For any other connection oDMBol stays
                            ' Nothing and the entity objects are built without dm.
                            If eo(Strings.fldDbbol).ToString.ToLower = Strings.DataConnectionLowerCase Then
                                oDMBol = dm
                            End If

                            ' CreateMail, like InsertNotices and CreateSms below, either returns
                            ' True or throws. A throw jumps to this row's Catch, which skips the
                            ' remaining steps, and the Finally then rolls back the open
                            ' transaction.
                            If CreateMail(dtm, oDMBol, eo.ConfToken) Then

                                ' Actualizo el estatus
                                If Not Utilities.General.Util.IsBlank(eo(Strings.fldCheckstatus).ToString) Then

                                    ' The status SQL runs inside the same transaction. The commit
                                    ' happens only if it left no LastException on dm; otherwise
                                    ' the rollback also undoes the mails written through dm.
                                    dm.ExecuteSql(eo(Strings.fldCheckstatus).ToString)
                                    If dm.LastException Is Nothing Then
                                        dm.CommitTrans()
                                    Else
                                        dm.RollbackTrans()
                                    End If
                                Else

                                    ' Without status SQL the created records are committed on
                                    ' their own.
                                    dm.CommitTrans()
                                End If

                            Else

                                dm.RollbackTrans()
                                strError.AppendLine(String.Format(Strings.errMail01, eo(Strings.fldPlantillaId), dm.LastException.Message))
                                blnError = True
                            End If

                        End If

                        ' Creamos el centro de avisos

                        If Not Utilities.General.Util.IsBlank(eo(Strings.fldDtentrynotice).ToString) Then

                            ' A second, independent transaction: a failure in the notice step does
                            ' not undo mails already committed above.
                            dm.BeginTrans()

                            Dim dtn As DataTable = dm.DataTable(eo(Strings.fldDtentrynotice).ToString)
                            ' Recipient rows for the notices; InsertNotices falls back to them
                            ' only when a notice row carries no recipient column of its own.
                            Dim dtuNotice As DataTable = dm.DataTable(eo(Strings.fldDtentrynoticeusers).ToString)
                            'Relacionamos la Dbbol con su forma de persistir 
                            Dim oDMBol As DataManager = Nothing
                            ' Same rule as the mail step: records share dm's transaction only
                            ' for the Strings.DataConnectionLowerCase connection.
                            If eo(Strings.fldDbbol).ToString.ToLower = Strings.DataConnectionLowerCase Then
                                oDMBol = dm
                            End If

                            ' Same commit rule as the mail step, with Strings.fldCheckstatusaviso
                            ' as the status SQL.
                            If InsertNotices(dtn, dtuNotice, oDMBol, eo.ConfToken) Then

                                ' Actualizo el estatus
                                If Not Utilities.General.Util.IsBlank(eo(Strings.fldCheckstatusaviso).ToString) Then

                                    dm.ExecuteSql(eo(Strings.fldCheckstatusaviso).ToString)
                                    If dm.LastException Is Nothing Then
                                        dm.CommitTrans()
                                    Else
                                        dm.RollbackTrans()
                                    End If
                                Else

                                    dm.CommitTrans()
                                End If


                            Else
                                dm.RollbackTrans()
                                strError.AppendLine(String.Format(Strings.errMail02, eo(Strings.fldPlantillaId), dm.LastException.Message))
                                blnError = True
                            End If

                        End If

                        ' Creamos el Sms

                        If Not Utilities.General.Util.IsBlank(eo(Strings.fldDtentrysms).ToString) Then

                            ' A third transaction for the SMS entries; steps committed earlier
                            ' stay committed whatever happens here.
                            dm.BeginTrans()

                            Dim dts As DataTable = dm.DataTable(eo(Strings.fldDtentrysms).ToString)

                            'Relacionamos la Dbbol con su forma de persistir 
                            Dim oDMBol As DataManager = Nothing
                            ' Same rule as the mail step: records share dm's transaction only
                            ' for the Strings.DataConnectionLowerCase connection.
                            If eo(Strings.fldDbbol).ToString.ToLower = Strings.DataConnectionLowerCase Then
                                oDMBol = dm
                            End If

                            ' Same commit rule as the mail step, with Strings.fldCheckstatussms as
                            ' the status SQL.
                            If CreateSms(dts, oDMBol, eo.ConfToken) Then

                                ' Actualizo el estatus
                                If Not Utilities.General.Util.IsBlank(eo(Strings.fldCheckstatussms).ToString) Then

                                    dm.ExecuteSql(eo(Strings.fldCheckstatussms).ToString)
                                    If dm.LastException Is Nothing Then
                                        dm.CommitTrans()
                                    Else
                                        dm.RollbackTrans()
                                    End If
                                Else

                                    dm.CommitTrans()
                                End If

                            Else

                                dm.RollbackTrans()
                                strError.AppendLine(String.Format(Strings.errSms02, eo(Strings.fldPlantillaId), dm.LastException.Message))
                                blnError = True
                            End If

                        End If


                    Catch ex As Exception

                        ' Any throw in this row's steps lands here and is recorded with the text
                        ' from Utilities.General.Util.ReadInnerExceptions; the loop then continues
                        ' with the next template row.
                        strError.AppendLine(String.Format(Strings.errMail02, eo(Strings.fldPlantillaId), Utilities.General.Util.ReadInnerExceptions(ex)))
                        blnError = True

                    Finally

                        If dm IsNot Nothing Then
                            ' A transaction left open by a throw is rolled back before the
                            ' connection closes; steps already committed are unaffected.
                            If dm.InTrans Then dm.RollbackTrans()
                            dm.Close()
                        End If

                    End Try

                End If

            Next

            ' One failed template row makes the whole call report failure, even though other rows
            ' may have committed their records.
            Ret.Success = Not blnError
            If blnError Then Ret.LastException = New ArgumentException(strError.ToString)
            Return Not blnError

        Catch ex As Exception

            ' Reached only for errors outside the per-row try; for example, DirectCast throws
            ' InvalidCastException when Entity is not an EntityCollection.
            Ret.Success = False
            Ret.LastException = ex
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Turns each row of dt into one Strings.boMails record with state 1. When the row lists
    ''' documents, it also adds one Strings.boMailsAttachm record per resolved document. When dm is
    ''' given, every record is created through it and so joins its transaction; otherwise the mail
    ''' entity is built without a DataManager. A missing sender, recipient, subject or HTML column
    ''' throws ArgumentException, and every failure is rethrown wrapped with Strings.errMailData01.
    ''' </summary>
    Private Shared Function CreateMail(dt As DataTable, dm As DataManager, aConftoken As ConfToken) As Boolean

        Try
            ' Recorremos el datatable y montamos el mail en el bol
            'Recorremos la collection insertando 

            Dim mAttachmentsTotal As New Collection
            Dim blnThereAttachments As Boolean = False

            For Each row As DataRow In dt.Rows

                ' Reset per row, so a row without documents does not reuse the attachment list of
                ' an earlier row.
                blnThereAttachments = False

                Dim em As EntityObject
                If dm Is Nothing Then
                    em = New EntityObject(Strings.boMails, aConftoken)
                Else
                    em = New EntityObject(Strings.boMails, aConftoken, dm)
                End If
                ' Transfiero los valores al formato    email[Strings.fld] = Row(Strings.fld)
                ' Ver los campos de la tabla MailPlantillas
                If dt.Columns.Contains(Strings.fldAliasMailFrom) Then
                    em(Strings.fldAliasMailFrom) = row(Strings.fldAliasMailFrom)
                End If
                If dt.Columns.Contains(Strings.fldSender) Then
                    em(Strings.fldSender) = row(Strings.fldSender)
                Else
                    Throw New ArgumentException(Strings.errMailData09)
                End If

                If dt.Columns.Contains(Strings.fldSendto) Then
                    ' Every occurrence of Strings.blank is removed from the recipient list; CC and
                    ' BCC get the same treatment below and are copied only when non-blank.
                    em(Strings.fldSendto) = row(Strings.fldSendto).Replace(Strings.blank, Strings.emptystring)
                Else
                    Throw New ArgumentException(Strings.errMailData10)
                End If
                If dt.Columns.Contains(Strings.fldSendcc) AndAlso Not Utilities.General.Util.IsBlank(row(Strings.fldSendcc)) Then
                    em(Strings.fldSendcc) = row(Strings.fldSendcc).Replace(Strings.blank, Strings.emptystring)
                End If
                If dt.Columns.Contains(Strings.fldSendcco) AndAlso Not Utilities.General.Util.IsBlank(row(Strings.fldSendcco)) Then
                    em(Strings.fldSendcco) = row(Strings.fldSendcco).Replace(Strings.blank, Strings.emptystring)
                End If
                If dt.Columns.Contains(Strings.fldSubject) Then
                    em(Strings.fldSubject) = row(Strings.fldSubject)
                Else
                    Throw New ArgumentException(Strings.errMailData11)
                End If

                If dt.Columns.Contains(Strings.fldTextHtml) Then
                    em(Strings.fldTextHtml) = row(Strings.fldTextHtml)
                Else
                    Throw New ArgumentException(Strings.errMailData13)
                End If

                If dt.Columns.Contains(Strings.fldIduser) Then
                    em(Strings.fldIduser) = row(Strings.fldIduser)
                End If

                If dt.Columns.Contains(Strings.fldSenderName) Then
                    em(Strings.fldSenderName) = row(Strings.fldSenderName)
                End If

                If dt.Columns.Contains(Strings.fldDtinbox) Then
                    em(Strings.fldDtinbox) = row(Strings.fldDtinbox)
                End If

                If dt.Columns.Contains(Strings.fldCodOrig) Then
                    em(Strings.fldCodOrig) = row(Strings.fldCodOrig)
                End If

                If dt.Columns.Contains(Strings.fldNumIdOrig) Then
                    em(Strings.fldNumIdOrig) = row(Strings.fldNumIdOrig)
                End If

                If dt.Columns.Contains(Strings.fldDocuments) AndAlso Not Utilities.General.Util.IsBlank(row(Strings.fldDocuments).ToString) Then
                    ' Document names are separated by '|', so "a.pdf|b.pdf" looks up two names in
                    ' one query run through the mail entity's own DataManager.
                    mAttachmentsTotal = CreateMailAttachments(row(Strings.fldDocuments).ToString.Split("|"c), em)
                    blnThereAttachments = True

                End If

                ' State 1 is set on every created mail before it is saved.
                em(Strings.fldstate) = 1
                ' The mail has to be saved before its attachments, because each attachment record
                ' copies the mail id read from em after this Update.
                If Not em.Update() Then Throw New InvalidOperationException(em.LastException.Message, em.LastException)

                If blnThereAttachments Then

                    ' One attachment record is created per document the lookup found; listed names
                    ' with no match get none.
                    For Each att As mAttachment In mAttachmentsTotal
                        Dim ea As New EntityObject(Strings.boMailsAttachm, aConftoken, dm)
                        ea(Strings.fldIdMail) = em(Strings.fldMailId)
                        ea(Strings.fldAttPath) = att.path
                        ea(Strings.fldAttName) = att.Name
                        ea.Insert()
                    Next

                End If
            Next row
            Return True
        Catch ex As Exception

            ' Wraps every failure, including the ArgumentExceptions above, so the caller sees
            ' Strings.errMailData01 with the cause as InnerException.
            Throw New InvalidOperationException(Strings.errMailData01, ex)
        End Try
    End Function

    ''' <summary>
    ''' Looks up the listed documents with one IN query built from Strings.sqlGetDocumentsPath and
    ''' returns an mAttachment per result row. Each path is mapped through the entity's ConfToken,
    ''' and each name is cut from the stored document value. Any error returns Nothing instead of
    ''' throwing.
    ''' </summary>
    Private Shared Function CreateMailAttachments(names As String(), entity As EntityObject) As Collection

        Dim sIn As New Text.StringBuilder
        Dim mAttachments As New Collection
        Dim sql As String
        Dim dt As DataTable

        Try

            For Each s As String In names
                ' Single quotes inside a name are doubled so each value stays one SQL literal; for
                ' example, O'Neil.pdf is appended as O''Neil.pdf between the quote constants.
                sIn.Append(Strings.sqlQuote & s.Replace("'", "''") & Strings.sqlQuoteComma)
            Next

            ' Removes the final character, the trailing separator from the last
            ' Strings.sqlQuoteComma. String.Split always returns at least one element, so the list
            ' holds at least one name.
            sql = String.Format(Strings.sqlGetDocumentsPath, sIn.ToString.Substring(0, sIn.Length - 1))
            dt = entity.DataManager.DataTable(sql)

            For Each drow As DataRow In dt.Rows
                Dim mAtt As New mAttachment
                ' The path is derived from the document value through ConfToken.MapDocumentPath
                ' rather than read from a path column.
                mAtt.path = entity.ConfToken.MapDocumentPath(drow(Strings.fldIdDocuVer).ToString)
                ' The display name is the text after the last Strings.char_; a value without that
                ' character gets an empty name.
                Dim p As Integer = drow(Strings.fldIdDocuVer).ToString.LastIndexOf(Strings.char_)
                If p >= 0 Then
                    mAtt.Name = drow(Strings.fldIdDocuVer).ToString.Substring(p + 1)
                Else
                    mAtt.Name = Strings.emptystring
                End If
                mAttachments.Add(mAtt)
            Next

            Return mAttachments

        Catch ex As Exception

            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Same pattern as CreateMail for Strings.boSms records. The mobile number and text are
    ''' required. User, sender name and origin fields are copied only when their columns exist.
    ''' State is set to 1, and a failed Update throws. Every failure is rethrown wrapped with
    ''' Strings.errSmsData03.
    ''' </summary>
    Private Shared Function CreateSms(dt As DataTable, dm As DataManager, aConftoken As ConfToken) As Boolean

        Try
            ' Recorremos el datatable y montamos el mail en el bol
            'Recorremos la collection insertando 

            For Each row As DataRow In dt.Rows

                Dim em As EntityObject
                If dm Is Nothing Then
                    em = New EntityObject(Strings.boSms, aConftoken)
                Else
                    em = New EntityObject(Strings.boSms, aConftoken, dm)
                End If

                ' Transfiero los valores al formato    email[Strings.fld] = Row(Strings.fld)
                ' Ver los campos de la tabla MailPlantillas
                If dt.Columns.Contains(Strings.fldMobile) Then
                    em(Strings.fldMobile) = row(Strings.fldMobile)
                Else
                    Throw New ArgumentException(Strings.errSmsData01)
                End If
                If dt.Columns.Contains(Strings.fldSmsText) Then
                    em(Strings.fldSmsText) = row(Strings.fldSmsText)
                Else
                    Throw New ArgumentException(Strings.errSmsData02)
                End If

                If dt.Columns.Contains(Strings.fldIduser) Then
                    em(Strings.fldIduser) = row(Strings.fldIduser)
                End If

                If dt.Columns.Contains(Strings.fldSenderName) Then
                    em(Strings.fldSenderName) = row(Strings.fldSenderName)
                End If

                If dt.Columns.Contains(Strings.fldCodOrig) Then
                    em(Strings.fldCodOrig) = row(Strings.fldCodOrig)
                End If

                If dt.Columns.Contains(Strings.fldNumIdOrig) Then
                    em(Strings.fldNumIdOrig) = row(Strings.fldNumIdOrig)
                End If

                em(Strings.fldstate) = 1
                If Not em.Update() Then Throw New InvalidOperationException(em.LastException.Message, em.LastException)

            Next row

            Return True

        Catch ex As Exception

            Throw New InvalidOperationException(Strings.errSmsData03, ex)
        End Try
    End Function

    ''' <summary>
    ''' Creates one Strings.boNoti record per row of dt. For notices whose Strings.fldNotCheck value
    ''' is false, it also links recipients. Seven columns are required and throw ArgumentException
    ''' when absent; the rest are copied only when present. Failures are rethrown wrapped with
    ''' Strings.errNotiInsert.
    ''' </summary>
    Public Shared Function InsertNotices(dt As DataTable, dtu As DataTable, dm As DataManager, aConftoken As ConfToken) As Boolean

        Try

            For Each row As DataRow In dt.Rows

                Dim bn As EntityObject
                If dm Is Nothing Then
                    bn = New EntityObject(Strings.boNoti, aConftoken)
                Else
                    bn = New EntityObject(Strings.boNoti, aConftoken, dm)
                End If

                If dt.Columns.Contains(Strings.fldNotdest) Then
                    bn(Strings.fldNotdest) = row(Strings.fldNotdest)
                Else
                    Throw New ArgumentException(Strings.errNoti01)
                End If
                If dt.Columns.Contains(Strings.fldNottype) Then
                    bn(Strings.fldNottype) = row(Strings.fldNottype)
                Else
                    Throw New ArgumentException(Strings.errNoti02)
                End If
                If dt.Columns.Contains(Strings.fldObservaciones) Then
                    bn(Strings.fldObservaciones) = row(Strings.fldObservaciones)
                Else
                    Throw New ArgumentException(Strings.errNoti03)
                End If
                If dt.Columns.Contains(Strings.fldNotmessage) Then
                    bn(Strings.fldNotmessage) = row(Strings.fldNotmessage)
                Else
                    Throw New ArgumentException(Strings.errNoti04)
                End If
                If dt.Columns.Contains(Strings.fldHref) Then
                    bn(Strings.fldHref) = row(Strings.fldHref)
                Else
                    Throw New ArgumentException(Strings.errNoti05)
                End If
                If dt.Columns.Contains(Strings.fldNotCheck) Then
                    bn(Strings.fldNotCheck) = row(Strings.fldNotCheck)
                Else
                    Throw New ArgumentException(Strings.errNoti06)
                End If
                If dt.Columns.Contains(Strings.fldTarget) Then
                    bn(Strings.fldTarget) = row(Strings.fldTarget)
                Else
                    Throw New ArgumentException(Strings.errNoti07)
                End If
                If dt.Columns.Contains(Strings.fldNotdate) Then
                    bn(Strings.fldNotdate) = row(Strings.fldNotdate)
                End If
                If dt.Columns.Contains(Strings.fldNotexpdate) Then
                    bn(Strings.fldNotexpdate) = row(Strings.fldNotexpdate)
                End If
                If dt.Columns.Contains(Strings.fldIdAval) Then
                    bn(Strings.fldIdAval) = row(Strings.fldIdAval)
                End If
                If dt.Columns.Contains(Strings.fldNotseen) Then
                    bn(Strings.fldNotseen) = row(Strings.fldNotseen)
                End If
                If dt.Columns.Contains(Strings.fldFecForig) Then
                    bn(Strings.fldFecForig) = row(Strings.fldFecForig)
                End If
                If dt.Columns.Contains(Strings.fldOrgprior) Then
                    bn(Strings.fldOrgprior) = row(Strings.fldOrgprior)
                End If
                If dt.Columns.Contains(Strings.fldIdRel) Then
                    bn(Strings.fldIdRel) = row(Strings.fldIdRel)
                End If
                If dt.Columns.Contains(Strings.fldCUni) Then
                    bn(Strings.fldCUni) = row(Strings.fldCUni)
                End If
                If dt.Columns.Contains(Strings.fldReasign) Then
                    bn(Strings.fldReasign) = row(Strings.fldReasign)
                End If
                If dt.Columns.Contains(Strings.fldNoanimation) Then
                    bn(Strings.fldNoanimation) = row(Strings.fldNoanimation)
                End If
                If dt.Columns.Contains(Strings.fldHtmlticker) Then
                    bn(Strings.fldHtmlticker) = row(Strings.fldHtmlticker)
                End If
                If dt.Columns.Contains(Strings.fldCodOrig) Then
                    bn(Strings.fldCodOrig) = row(Strings.fldCodOrig)
                End If
                If dt.Columns.Contains(Strings.fldNumIdOrig) Then
                    bn(Strings.fldNumIdOrig) = row(Strings.fldNumIdOrig)
                End If
                If dt.Columns.Contains(Strings.fldStartTime) Then
                    bn(Strings.fldStartTime) = row(Strings.fldStartTime)
                End If
                If dt.Columns.Contains(Strings.fldEndTime) Then
                    bn(Strings.fldEndTime) = row(Strings.fldEndTime)
                End If
                If dt.Columns.Contains(Strings.fldStartPulse) Then
                    bn(Strings.fldStartPulse) = row(Strings.fldStartPulse)
                End If
                If dt.Columns.Contains(Strings.fldEndPulse) Then
                    bn(Strings.fldEndPulse) = row(Strings.fldEndPulse)
                End If
                If dt.Columns.Contains(Strings.fldRepeat) Then
                    bn(Strings.fldRepeat) = row(Strings.fldRepeat)
                End If
                If dt.Columns.Contains(Strings.fldPulseon) Then
                    bn(Strings.fldPulseon) = row(Strings.fldPulseon)
                End If

                ' The publication date is always the time of this run and is never taken from the
                ' row.
                bn(Strings.fldNotpubdate) = Now

                If bn.Update Then
                    ' Read after Update, so it holds whatever identifier the save left on the
                    ' notice.
                    Dim NoticeId As String = bn(Strings.fldNotident).ToString
                    ' Strings.fldNotCheck is a required column, so it exists here; a DBNull value
                    ' makes CBool throw, and that error is wrapped like the others.
                    If Not CBool(row(Strings.fldNotCheck)) Then
                        ' Inserto los usuarios 
                        If dt.Columns.Contains(Strings.fldidCheckc) Then
                            ' Recipients come from the first source found, in order: a
                            ' Strings.fldidCheckc list in the notice row, a Strings.fldIduser list
                            ' in the notice row, then the separate table dtu.
                            InsertNoticeUsers(NoticeId, CStr(row(Strings.fldidCheckc)), dm, aConftoken, True)
                        ElseIf dt.Columns.Contains(Strings.fldIduser) Then
                            InsertNoticeUsers(NoticeId, CStr(row(Strings.fldIduser)), dm, aConftoken, False)
                        ElseIf dtu.Columns.Contains(Strings.fldidCheckc) OrElse dtu.Columns.Contains(Strings.fldIduser) Then
                            ' The whole dtu table is linked to this notice, so with two notice
                            ' rows every recipient row is inserted twice, once per notice.
                            InsertNoticeUsers(dtu, NoticeId, dm, aConftoken)
                        End If

                    End If

                Else

                    Throw New InvalidOperationException(bn.LastException.Message, bn.LastException)

                End If
            Next row
            Return True
        Catch ex As Exception

            Throw New InvalidOperationException(Strings.errNotiInsert, ex)
        End Try
    End Function

    ''' <summary>
    ''' Splits a semicolon-separated list and saves one Strings.boEntNotiUser record per value, tied
    ''' to NoticeId. With isCheck, the value goes into Strings.fldidCheckc and the user id is looked
    ''' up through ResolveCheckUserId. Otherwise the value is the user id itself. A blank list saves
    ''' nothing and returns True.
    ''' </summary>
    Private Shared Function InsertNoticeUsers(NoticeId As String, stringAcks As String, dm As DataManager, aConftoken As ConfToken, isCheck As Boolean) As Boolean

        Try
            If Not Utilities.General.Util.IsBlank(stringAcks) Then

                ' Split keeps empty entries, so "7;;9" yields three values; with isCheck the empty
                ' one resolves to "-1".
                Dim Acks As String() = stringAcks.Split(";"c)

                For Each s As String In Acks

                    Dim bneu As EntityObject
                    If dm Is Nothing Then
                        bneu = New EntityObject(Strings.boEntNotiUser, aConftoken)
                    Else
                        bneu = New EntityObject(Strings.boEntNotiUser, aConftoken, dm)
                    End If

                    bneu(Strings.fldNotident) = NoticeId

                    If isCheck Then
                        bneu(Strings.fldidCheckc) = s
                        ' The lookup uses its own DataManager on Strings.dBJalsaliaAdmin, so it is
                        ' not part of dm's transaction.
                        bneu(Strings.fldIduser) = ResolveCheckUserId(s)
                    Else
                        bneu(Strings.fldIduser) = s
                    End If

                    If Not bneu.Update Then Throw New InvalidOperationException(bneu.LastException.Message, bneu.LastException)

                Next

            End If

            Return True

        Catch ex As Exception

            Throw New InvalidOperationException(Strings.errNotiUs01, ex)
        End Try
    End Function

    ''' <summary>
    ''' Saves one recipient record for NoticeId per row of dtu. When both id columns are present,
    ''' the user id resolved from Strings.fldidCheckc replaces the one copied from
    ''' Strings.fldIduser; with neither, the record carries only the notice id.
    ''' </summary>
    Public Shared Function InsertNoticeUsers(dtu As DataTable, NoticeId As String, dm As DataManager, aConftoken As ConfToken) As Boolean

        Try

            For Each row As DataRow In dtu.Rows

                Dim bneu As EntityObject
                If dm Is Nothing Then
                    bneu = New EntityObject(Strings.boEntNotiUser, aConftoken)
                Else
                    bneu = New EntityObject(Strings.boEntNotiUser, aConftoken, dm)
                End If

                bneu(Strings.fldNotident) = NoticeId

                If dtu.Columns.Contains(Strings.fldIduser) Then
                    bneu(Strings.fldIduser) = row(Strings.fldIduser)
                End If
                If dtu.Columns.Contains(Strings.fldidCheckc) Then
                    bneu(Strings.fldidCheckc) = row(Strings.fldidCheckc)
                    ' Replaces any value set from Strings.fldIduser just above.
                    bneu(Strings.fldIduser) = ResolveCheckUserId(CStr(row(Strings.fldidCheckc)))
                End If

                If Not bneu.Update Then Throw New InvalidOperationException(bneu.LastException.Message, bneu.LastException)

            Next row

            Return True

        Catch ex As Exception

            Throw New InvalidOperationException(Strings.errNotiUs01, ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps a check identifier to a user id with the query Strings.sqlGetUserId on the
    ''' Strings.dBJalsaliaAdmin connection. A blank identifier returns "-1" without querying. Single
    ''' quotes are doubled before the value goes into the SQL, and any failure is rethrown wrapped
    ''' with Strings.errGetCheckUserId.
    ''' </summary>
    Private Shared Function ResolveCheckUserId(idCheckc As String) As String

        Dim dm As New DataManager(Strings.dBJalsaliaAdmin)
        Dim sql As String
        Dim retId As String = CStr(-1)
        Try

            If Not Utilities.General.Util.IsBlank(idCheckc) Then

                sql = String.Format(Strings.sqlGetUserId, idCheckc.Replace("'", "''"))
                retId = CStr(dm.GetValue(sql))

            End If

            Return retId

        Catch ex As Exception

            Throw New InvalidOperationException(Strings.errGetCheckUserId, ex)
        End Try

    End Function

#Region " Cron Triggers"
    ''' <summary>
    ''' Verifies if a cron expression validate or not
    ''' </summary>
    Public Shared Function CheckCronExpression(cronExpression As String, Ret As ProcessManager.ProcessHelper) As Boolean

        ' Quartz's CronExpression.ValidateExpression throws on an invalid expression, so the Catch
        ' is the invalid path. On both paths Ret.Success is True, and the verdict travels in the
        ' return value and in Ret.Data under Strings.fldIsValidCronExpr. When the expression is
        ' invalid, the parse message is also stored under Strings.fldCronenExprLastExc.
        Try

            Quartz.CronExpression.ValidateExpression(cronExpression)
            Ret.Data.Add(Strings.fldIsValidCronExpr, True)
            Ret.Success = True
            Return True

        Catch ex As Exception

            Ret.Success = True
            Ret.Data.Add(Strings.fldIsValidCronExpr, False)
            Ret.Data.Add(Strings.fldCronenExprLastExc, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Checks insert permission first, then the expression in Strings.fldCronExpresion, and only
    ''' then saves through InsertProcess with the standard update type. It returns False at the
    ''' first failed check, with the cause in Ret.LastException.
    ''' </summary>
    Public Shared Function InsertCronTrigger(Entity As EntityObject, Ret As ProcessHelper) As Boolean

        Try


            If Not Entity.CanInsert Then
                ' Ret.Success is not set on this path; only the return value and LastException
                ' report the refusal.
                Ret.LastException = New LocalizedException(Strings.ProcCronErrInsCanInsert, LocalizedException.SeverityTypes.Information)
                Return False
            End If

            If Not CheckCronExpression(CStr(Entity(Strings.fldCronExpresion)), Ret) Then
                ' CheckCronExpression stored this message in Ret.Data just before, and it adds
                ' that key only when validation fails.
                Ret.LastException = New Exception(CStr(Ret.Data(Strings.fldCronenExprLastExc)))
                Ret.Success = False
                Return False
            End If

            If Entity.InsertProcess(Entity.TableName, Objects.Settings.ObjectSettings.eUpdateType.Standard, Strings.emptystring) Then

                Ret.Success = True
                Return True

            Else

                Ret.Success = False
                Ret.LastException = Entity.LastException
                Return False

            End If

        Catch ex As Exception

            Ret.Success = False
            Ret.LastException = ex
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Same sequence as InsertCronTrigger, using update permission and UpdateProcess, so an edited
    ''' expression is validated before it is saved.
    ''' </summary>
    Public Shared Function UpdateCronTrigger(Entity As EntityObject, Ret As ProcessHelper) As Boolean

        Try

            If Not Entity.CanUpdate Then
                Ret.LastException = New LocalizedException(Strings.ProcCronErrUpdCanUpdate, LocalizedException.SeverityTypes.Information)
                Return False
            End If

            If Not CheckCronExpression(CStr(Entity(Strings.fldCronExpresion)), Ret) Then
                Ret.LastException = New Exception(CStr(Ret.Data(Strings.fldCronenExprLastExc)))
                Ret.Success = False
                Return False
            End If

            If Entity.UpdateProcess(Objects.Settings.ObjectSettings.eUpdateType.Standard, Strings.emptystring) Then

                Ret.Success = True
                Return True

            Else

                Ret.Success = False
                Ret.LastException = Entity.LastException
                Return False

            End If

        Catch ex As Exception

            Ret.Success = False
            Ret.LastException = ex
            Return False

        End Try

    End Function

#End Region

End Class
