Imports System.Web.UI
Imports OBRIVIA.Configuration
Imports OBRIVIA.Data
Imports OBRIVIA.Objects
Imports OBRIVIA.Web
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.Cryptography
Imports OBRIVIA.Processing.ProcessManager
Imports Newtonsoft.Json
Imports OBRIVIA.Utilities
Imports System.Data.SqlClient
Imports System.Web



''' <summary>
''' Handles the payment gateway's posted notification: it decodes the merchant parameters, finds the
''' matching "Pending" log row, decrypts the stored payment entity and object, and checks the posted
''' signature before acting. When the response code is 0–99, or the entity's TragBuildPMT setting is
''' false, it runs the entity's configured process flow against a rebuilt EntityObject. The log row
''' moves through "Response" to "OK" or "Error", and the three helper functions hold every database
''' call apart from the exception log.
''' </summary>
Public Class RedSys
    Inherits System.Web.UI.Page

    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Shows the text of the process flow's exception when that run fails; nothing else sets it.
    ''' </summary>
    Protected WithEvents InfoText As System.Web.UI.WebControls.Label

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' This manager is used only by the catch block to write the exception log.
        Dim DM As New DataManager(Global.Resources.StringTable.CachedText23())
        Dim Helper As New ProcessHelper

        Try
            Dim RedSysHandler As New RedsysAPI
            Dim Encrypt As New Encryption
            Dim PaymentObject As String

            Dim version As String = Request.Form.Get("Ds_SignatureVersion")
            Dim parameters As String = Request.Form.Get("Ds_MerchantParameters")
            Dim signature As String = Request.Form.Get("Ds_Signature")

            ' Ds_Order and Ds_Response must both be present; a missing key throws
            ' KeyNotFoundException, which is logged by the catch block.
            Dim parametersJSON As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(RedSysHandler.decodeMerchantParameters(parameters))
            Dim TokenId As String = String.Empty
            Dim MerchantOrder As String = parametersJSON("Ds_Order").ToString
            Dim ResponseCode As String = parametersJSON("Ds_Response").ToString


            Dim RedSysLogTable As New DataTable
            ' Only rows still in "Pending" status match, so a repeated or unknown order finds
            ' nothing and the request ends without any change.
            GetRedSysLogInfo(MerchantOrder, "Pending", RedSysLogTable)

            If RedSysLogTable.Rows.Count > 0 Then
                TokenId = RedSysLogTable.Rows(0)("TokenId").ToString()


                ' The decrypted Data holds the entity name and the payment object joined by "(#)",
                ' with empty pieces dropped; fewer than two pieces throws on the next lines and
                ' goes to the catch.
                Dim PaymentDecodedArray() As String = Encrypt.DeCryptHTML(If(Not Util.IsBlank(RedSysLogTable), RedSysLogTable.Rows(0)("Data").ToString, String.Empty)).Split(New String() {"(#)"}, StringSplitOptions.RemoveEmptyEntries)
                Dim PaymentEntityName As String = PaymentDecodedArray(0)
                PaymentObject = PaymentDecodedArray(1).ToString.Replace("<Header></Header>", String.Empty).Replace("<Body></Body>", String.Empty)

                Dim TokenObject As String = If(Not Util.IsBlank(RedSysLogTable), RedSysLogTable.Rows(0)("TokenObject").ToString, String.Empty)

                Dim EntityObjectRedSysSettings As New DataTable

                GetRedSysSettings(PaymentEntityName, EntityObjectRedSysSettings)

                'GOALS
                Dim RedSysGoal As String = If(Not Util.IsBlank(EntityObjectRedSysSettings), EntityObjectRedSysSettings.Rows(0)("ProcessFlow").ToString, String.Empty)
                ' The setting's text must convert to Boolean; any other value throws into the
                ' catch.
                Dim RedTragBuildPMT As Boolean = If(Not Util.IsBlank(EntityObjectRedSysSettings), CBool(EntityObjectRedSysSettings.Rows(0)("TragBuildPMT").ToString), False)

                Dim RedSysEnv As String = Config.AppSettings("RedSysEnvironment").Value
                Dim MerchantSigntureNotif = RedSysHandler.createMerchantSignatureNotif(RedSysEnv, parameters)
                ' A missing or mismatched signature returns before any log update, so the row
                ' stays "Pending".
                If MerchantSigntureNotif Is Nothing OrElse Not MerchantSigntureNotif.Equals(signature) Then Return

                ' Records the response code with status "Response" before any process runs, so a
                ' failure later still leaves the code stored.
                updateRedSysLog(TokenId, ResponseCode, "Response", String.Empty)

                ' Codes 0–99 count as approved, e.g. "0000" gives 0; "0190" gives 190, which runs
                ' the flow only when TragBuildPMT is false. A non-numeric code throws.
                If (CInt(ResponseCode) >= 0 AndAlso CInt(ResponseCode) <= 99) OrElse (Not RedTragBuildPMT) Then

                    Dim TokenConf As Tokens.ConfToken = GlobalVars.CreateConfToken(TokenObject)
                    Dim RedSysSysPayObj As New EntityObject(PaymentEntityName, PaymentObject, TokenConf)

                    If Not Util.IsBlank(RedSysGoal) Then

                        ' run the GOAL
                        Dim params() As KeyValuePairs = {New KeyValuePairs("ProcessParameter", ResponseCode)}
                        ' The flow receives the raw response code as "ProcessParameter", so it can
                        ' tell approval from refusal when TragBuildPMT is false.
                        Dim ProcessResult As ProcessHelper = New Processing.ProcessManager(RedSysGoal, TokenConf).run(RedSysSysPayObj, params, True)

                        If Not ProcessResult.Success Then
                            InfoText.Text = ProcessResult.LastException.ToString()
                            updateRedSysLog(TokenId, ResponseCode, "Error", ProcessResult.LastException.ToString())
                        Else
                            ' A flow that succeeds on a refused payment is still logged as
                            ' "Error".
                            If CInt(ResponseCode) >= 0 AndAlso CInt(ResponseCode) <= 99 Then
                                updateRedSysLog(TokenId, ResponseCode, "OK", String.Empty)
                            Else
                                updateRedSysLog(TokenId, ResponseCode, "Error", String.Empty)
                            End If
                        End If
                    Else
                        ' An entity with no ProcessFlow ends in "Error" even when the payment was
                        ' approved.
                        updateRedSysLog(TokenId, ResponseCode, "Error", String.Empty)
                    End If

                Else
                    updateRedSysLog(TokenId, ResponseCode, "Error", String.Empty)
                End If

            End If

        Catch ex As Exception
            ' Single quotes in the message are doubled because it is placed straight into the SQL
            ' text.
            DM.ExecuteSql(String.Format("insert into z_Steward_Log(SolutionId, EntityId, Message, Date) VALUES('QuateLix', '{0}', '{1}', GETDATE())", "RedSys Error", ex.Message.Replace("'", "''")))
        End Try
    End Sub

    ''' <summary>
    ''' Returns the entity's RedSys settings through ObjectInfo; the Boolean result is always True
    ''' and carries no success information.
    ''' </summary>
    Public Function GetRedSysSettings(ByVal ObjectName As String, ByRef ObjectInfo As DataTable) As Boolean

        Dim DM As New DataManager(Global.Resources.StringTable.CachedText23(), False)
        Dim listDbParameters As New List(Of System.Data.Common.DbParameter)

        listDbParameters.Add(DM.Parameter("@EntityId", ObjectName))
        ObjectInfo = DM.DataTable("CALL gs_RedSys_GetSettings(@EntityId)", listDbParameters)
        Return True
    End Function

    ''' <summary>
    ''' Fills RedSysLog with the log rows for the order in the given status; the caller reads only
    ''' the first row.
    ''' </summary>
    Public Function GetRedSysLogInfo(ByVal MerchantOrder As String, ByVal StatusId As String, ByRef RedSysLog As DataTable) As Boolean

        Dim DM As New DataManager(Global.Resources.StringTable.CachedText23(), False)
        Dim listDbParameters As New List(Of System.Data.Common.DbParameter)
        listDbParameters.Add(DM.Parameter("@MerchantOrder", MerchantOrder))
        listDbParameters.Add(DM.Parameter("@StatusId", StatusId))
        RedSysLog = DM.DataTable("CALL gs_RedSys_GetLogInfo(@MerchantOrder, @StatusId)", listDbParameters)
        Return True
    End Function

    Public Function updateRedSysLog(ByVal transactionId As String, ByVal responseCode As String, ByVal StatusId As String, ByVal ErrorMsg As String) As Boolean

        Dim DM As New DataManager(Global.Resources.StringTable.CachedText23(), False)
        Dim listDbParameters As New List(Of System.Data.Common.DbParameter)

        listDbParameters.Add(DM.Parameter("@ReturnCode", responseCode))
        listDbParameters.Add(DM.Parameter("@MerchantOrder", transactionId))
        listDbParameters.Add(DM.Parameter("@StatusId", StatusId))
        listDbParameters.Add(DM.Parameter("@ErrorMessage", ErrorMsg))

        DM.ExecuteSql("CALL gs_RedSys_UpdLogFinalReq(@ReturnCode, @MerchantOrder, @StatusId, @ErrorMessage)", listDbParameters)
        Return True

    End Function

End Class
