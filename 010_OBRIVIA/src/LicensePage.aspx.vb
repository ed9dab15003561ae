' Serves the license administration page. On each request it fills the license type and rate
' drop-downs from enum descriptions. At PreRender it hides every status panel and re-shows only
' those that fit the current state, which it reads from the license manager returned by
' Global_asax.GetSharedCache. Button handlers change that state (replace, activate, register,
' refresh) or set ViewState flags such as Renewing, and the PreRender pass then draws the result,
' so the handlers touch few controls themselves. HasConnection is probed once, cached in
' ViewState, and splits the rendering into connected and offline layouts, while Page_Init
' redirects any other identity away before Load.
Imports AppAccessors.LicenseManager
Imports Resources
Imports System.Drawing
Imports System.Net
Imports System.ComponentModel
Imports System.Security.Permissions
Imports System.Linq
Imports System.Web
Imports System.Web.UI.WebControls
Imports OBRIVIA.Utilities
Imports OBRIVIA.Web.UI

Public Class LicensePage
    Inherits System.Web.UI.Page

#Region "Propierties"

    ''' <summary>
    ''' Created anew in LicensePage_Load on every request and not kept in view state, so LicenseId
    ''' can read it only after Load has run.
    ''' </summary>
    Private m_dataManager As OBRIVIA.Data.DataManager = Nothing
    Const SS_RENEWING As String = "Renewing"
    Const SS_LICENSEID As String = "LicenseId"
    Const SS_CONNECTION As String = "HasConnection"
    Const SS_REGISTERED As String = "UserHasRegistered"

    ''' <summary>
    ''' Set by btnModify and cleared by btnRefreshLicenseData; it is kept in ViewState so it
    ''' survives postbacks, and it reads as False until first set. While True, PreRender skips the
    ''' activated-license view and shows the request layout.
    ''' </summary>
    Public Property Renewing As Boolean
        Get
            If (ViewState(StringTable.CachedText360()) Is Nothing) Then
                Return False
            End If
            Return CBool(ViewState(StringTable.CachedText360()))
        End Get
        Set(value As Boolean)
            ViewState(StringTable.CachedText360()) = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by ViewState and False until btnActivate_Click sets it after RegisterContact
    ''' succeeds; PreRender uses it only to choose the status text in the online not-activated
    ''' layout.
    ''' </summary>
    Public Property UserHasRegistererd As Boolean
        Get
            If (ViewState(StringTable.CachedText361()) Is Nothing) Then
                Return False
            End If
            Return CBool(ViewState(StringTable.CachedText361()))
        End Get
        Set(value As Boolean)
            ViewState(StringTable.CachedText361()) = value
        End Set
    End Property

    ''' <summary>
    ''' Loaded lazily: the first read fetches the id from m_dataManager and stores it in ViewState,
    ''' so later reads and postbacks reuse that copy without the data manager; a set replaces it.
    ''' </summary>
    Public Property LicenseId As String
        Get
            If (ViewState(StringTable.CachedText362()) Is Nothing) Then
                ' m_dataManager must already exist here, which holds when this is first read from
                ' PreRender, after LicensePage_Load.
                Dim newLicenseId As String = m_dataManager.GetValue(StringTable.CachedText363()).ToString()
                ViewState(StringTable.CachedText362()) = newLicenseId
                Return newLicenseId
            End If
            Return CStr(ViewState(StringTable.CachedText362()))
        End Get
        Set(value As String)
            ViewState(StringTable.CachedText362()) = value
        End Set
    End Property

    Public Const CURL_LICENSESERVER As String = "https://activation-server.example"

    ''' <summary>
    ''' La primera vez que se ejecuta hace un llamada para comprobar la conexion.
    ''' </summary>
    Public Property HasConnection As Boolean
        Get
            ' Probes only while nothing is cached. PreRender reads this property several times, so
            ' caching keeps it to one network attempt, and the result then persists across
            ' postbacks until the setter replaces it.
            If ViewState(StringTable.CachedText364()) Is Nothing Then
                Dim result As Boolean = False
                Try
                    ' The web request is tried only when the server reports an available network;
                    ' otherwise result stays False without any call.
                    If AppAccessors.WebAccessors.GetServerComputer().Network.IsAvailable Then
                        'Intentamos ver la url del license server
                        Using client As New WebClient()
                            ' Opening the stream is the whole test: nothing is read, and both
                            ' Using blocks release the stream and the client straight away.
                            Using stream As System.IO.Stream = client.OpenRead(StringTable.CachedText365())
                                result = True
                            End Using
                        End Using
                    End If
                Catch ex As Exception
                    ' Any failure of the availability check or the request counts as no
                    ' connection, so the page still renders the offline layout.
                    result = False
                End Try
                ViewState(StringTable.CachedText364()) = result
                Return result
            End If
            Return CBool(ViewState(StringTable.CachedText364()))
        End Get
        Set(value As Boolean)
            ViewState(StringTable.CachedText364()) = value
        End Set
    End Property
#End Region

#Region "Form"
    Protected Sub LicensePage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Built first in Load because LicenseId and the request payload in PreRender both depend
        ' on it.
        m_dataManager = New OBRIVIA.Data.DataManager(StringTable.CachedText23(), False, Nothing)
        ' The lists keep their items in view state across postbacks, so they are filled only on
        ' the first request. Types must be loaded before rates because LoadLicenseRates filters by
        ' the selected type.
        If (cboLicenseType.Items.Count = 0) Then
            LoadLicenseTypes()
        End If
        If (cboLicenseRate.Items.Count = 0) Then
            LoadLicenseRates()
        End If
        ' The default user count depends on the selected type value: 2 gives "3" and any other
        ' value gives "0". Text the user already entered is left untouched.
        If (txtUsers.Text.Length = 0) Then
            If (CInt(cboLicenseType.SelectedValue) = 2) Then
                txtUsers.Text = CStr(3)
            Else
                txtUsers.Text = CStr(0)
            End If
        End If

        ' Runs on every Load so the module list matches the license as it stands at the start of
        ' the request; handlers that change the license call it again.
        LoadModules()
    End Sub

    ''' <summary>
    ''' Fills the type list from LicenseModel. Each member's DescriptionAttribute text becomes the
    ''' item text, and its underlying integer becomes the item value.
    ''' </summary>
    Private Sub LoadLicenseTypes()

        Dim licenseTypesEnum As [Type] = GetType(AppAccessors.LicenseManager.LicenseModel)
        Dim noAvalibleTypes As Array = [Enum].GetNames(licenseTypesEnum)
        Dim noAvalibleType As String
        Dim selectedId As Integer = -1
        Dim itemName As String
        Dim itemValue As Integer
        For Each noAvalibleType In noAvalibleTypes
            ' Casts the first custom attribute of the field, so every LicenseModel member needs a
            ' DescriptionAttribute as its first attribute or this cast throws.
            itemName = CType(licenseTypesEnum.GetField(noAvalibleType).GetCustomAttributes(False).First(), DescriptionAttribute).Description
            itemValue = CInt(licenseTypesEnum.GetField(noAvalibleType).GetRawConstantValue())
            ' The first name returned by GetNames becomes the default selection.
            If selectedId = -1 Then selectedId = itemValue
            cboLicenseType.Items.Add(New ListItem(itemName, itemValue.ToString))
        Next
        cboLicenseType.SelectedValue = CStr(selectedId)
    End Sub

    ''' <summary>
    ''' Rebuilds the rate list for the selected license type from LicensePlan, whose descriptions
    ''' pack three comma-separated fields.
    ''' </summary>
    Private Sub LoadLicenseRates()
        Dim licenseRateEnum As System.Type = GetType(AppAccessors.LicenseManager.LicensePlan)
        Dim noAvalibleRates As Array = System.Enum.GetNames(licenseRateEnum)
        Dim noAvalibleRate As String

        Dim selectedId As Integer = -1

        ' Cleared first because this runs again on every type change; without it, rates from
        ' earlier types would pile up.
        cboLicenseRate.Items.Clear()

        For Each noAvalibleRate In noAvalibleRates
            Dim aux() As String
            ' aux(0) is a license type value, aux(1) the display text, and aux(2) a flag that must
            ' equal 1. With type 1 selected, "1,Yearly,1" is listed as "Yearly", while
            ' "1,Yearly,0" and "2,Yearly,1" are skipped. A description with fewer than three
            ' fields throws once aux(0) matches.
            aux = CType(licenseRateEnum.GetField(noAvalibleRate).GetCustomAttributes(False).First(), DescriptionAttribute).Description.Split(CChar(","))
            Dim itemId As Integer = CInt(licenseRateEnum.GetField(noAvalibleRate).GetRawConstantValue())
            If (CInt(aux(0)) = CInt(cboLicenseType.SelectedValue) AndAlso CInt(aux(2)) = 1) Then
                If selectedId = -1 Then selectedId = itemId
                cboLicenseRate.Items.Add(New ListItem(aux(1), itemId.ToString()))
            End If
        Next
        ' The first matching rate becomes the default; if nothing matched, selectedId is still -1
        ' here.
        cboLicenseRate.SelectedValue = CStr(selectedId)
    End Sub

    ''' <summary>
    ''' Runs at PreRender, after Load and any click or change handler, so the panels show what those
    ''' handlers just did. Every panel is hidden first, then re-shown according to the connection,
    ''' the license flag (with Renewing off), the second flag and the validity check.
    ''' </summary>
    Private Sub LoadActualLicense(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreRender
        pnlUnlicensed.Visible = False
        pnlRequested.Visible = False
        notActivatedPanel.Visible = False
        activatedPanel.Visible = False
        invalidPanel.Visible = False
        validPanel.Visible = False
        lblOfflineUnlicensedMsg.Visible = False
        lblOnlineUnlicensedMsg.Visible = False
        pnlRequestedOnline.Visible = False
        pnlRequestedOffline.Visible = False
        btnGotoSetLicense.Visible = False
        btnGetLicense.Visible = False
        pnlActivationNotRegistered.Visible = False
        pnlActivationRegistered.Visible = False
        ' The colour is reset on every request; only the invalid-license branches turn it red.
        lblStatus.ForeColor = Color.White

        ' Connected layout. The offline Else further down repeats the activated view but forces
        ' the activation-code route and always builds the request text.
        If (HasConnection) Then
            'existe conexion a internet
            Dim licenseEvaluatex As AppAccessors.LicenseManager = CType(Context.ApplicationInstance, Global_asax).GetSharedCache(Nothing)


            ' Renewing forces the request layout even when the license flag is set, which is how
            ' btnModify reaches the renewal form.
            If (CBool(licenseEvaluatex.GetLicenseValue(StringTable.CachedText154(), Nothing)) AndAlso Not Renewing) Then
                If (CBool(CType(Context.ApplicationInstance, Global_asax).GetSharedCache(Nothing).GetLicenseValue(StringTable.CachedText366(), Nothing))) Then
                    ' Set before the validity check, so in this online branch the activated panel
                    ' stays visible for both the valid and the invalid outcome.
                    activatedPanel.Visible = True
                    Dim activateContent As AppAccessors.LicenseManager
                    Dim licenseEvaluate1 As AppAccessors.LicenseManager = CType(Context.ApplicationInstance, Global_asax).GetSharedCache(Nothing)
                    Dim [error] As String = Nothing
                    ' [error] goes in with the flag query, and its text afterwards is what the
                    ' Else branch shows as the invalid reason.
                    If (CBool(licenseEvaluate1.GetLicenseValue(StringTable.CachedText155(), [error]))) Then
                        validPanel.Visible = True
                        activatedPanel.Visible = True
                        lblStatus.Text = StringTable.CachedText367()
                        activateContent = CType(Context.ApplicationInstance, Global_asax).GetSharedCache(Nothing)
                        txtActivatedId.Text = CStr(activateContent.GetLicenseValue(StringTable.CachedText362(), Nothing))
                        txtActivatedCode.Text = CStr(activateContent.GetLicenseValue(StringTable.CachedText368(), Nothing))
                        txtActivatedType.Text = CStr(activateContent.GetLicenseValue(StringTable.CachedText369(), Nothing))
                        txtActivatedUsers.Text = CStr(activateContent.GetLicenseValue(StringTable.CachedText370(), Nothing))
                        ' The rate and end-date panel is hidden only when the stored type value
                        ' equals 2.
                        pnlActivatedNonEvaluation.Visible = CInt(activateContent.GetLicenseValue(StringTable.CachedText371(), Nothing)) <> 2
                        If (pnlActivatedNonEvaluation.Visible) Then
                            txtActivatedRate.Text = CStr(activateContent.GetLicenseValue(StringTable.CachedText372(), Nothing))

                            ' When no end date is stored, the box gets CachedText56, so CDate is
                            ' never applied to Nothing.
                            If (activateContent.GetLicenseValue(StringTable.CachedText373(), Nothing) IsNot Nothing) Then
                                txtActivatedEndDate.Text = CDate(activateContent.GetLicenseValue(StringTable.CachedText373(), Nothing)).ToString()
                            Else
                                txtActivatedEndDate.Text = StringTable.CachedText56()
                            End If
                        End If
                        activateContent = Nothing


                    Else
                        invalidPanel.Visible = True
                        lblStatus.Text = StringTable.CachedText374()
                        lblStatus.ForeColor = Color.Red
                        txtInvalidReason.Text = [error]
                    End If

                    ' This branch lies inside the HasConnection check, so the refresh button is
                    ' shown here; the offline copy of this line hides it.
                    btnRefresh.Visible = HasConnection
                Else
                    ' Not yet activated. The two checkboxes decide the sub-form: existing
                    ' registration or new contact, and whether an activation code is already at
                    ' hand.
                    notActivatedPanel.Visible = True
                    lblOnlineUnlicensedMsg.Visible = True
                    If UserHasRegistererd Then
                        lblStatus.Text = StringTable.CachedText375()
                    Else
                        lblStatus.Text = StringTable.CachedText376()
                    End If
                    pnlActivationRegistered.Visible = Me.chkActivationRegistered.Checked
                    pnlActivationNotRegistered.Visible = Not Me.chkActivationRegistered.Checked

                    'no se ha emitido el codigo de activacion
                    If Not chkActivationCode.Checked Then
                        notRequestedPanel.Visible = True
                        requestedPanel.Visible = False
                        btnActivate.Text = StringTable.CachedText377()
                    Else
                        notRequestedPanel.Visible = False
                        requestedPanel.Visible = True
                        btnActivate.Text = StringTable.CachedText378()
                        ' The first read of LicenseId here loads it from the data manager and
                        ' caches it in ViewState.
                        txtLicenseId.Text = LicenseId
                    End If


                End If
            Else
                ' Request layout, reached when the license flag is unset or Renewing is True.
                Dim licenseUsers As String = StringTable.CachedText56()
                btnGotoSetLicense.Visible = False
                btnGetLicense.Visible = True
                'Does the user have a license?
                If (CBool(CType(Context.ApplicationInstance, Global_asax).GetSharedCache(Nothing).GetLicenseValue(StringTable.CachedText379(), Nothing)) OrElse chkLicenseData.Checked) Then
                    ' Shown when the license manager reports the flag or chkLicenseData is ticked,
                    ' which btnModify and btnGotoSetLicense both do.
                    pnlRequested.Visible = True
                    lblStatus.Text = StringTable.CachedText380()
                    ' This block runs only after HasConnection was True, so the online panel is
                    ' the one that shows.
                    If (HasConnection) Then
                        pnlRequestedOnline.Visible = True
                    Else
                        pnlRequestedOffline.Visible = True
                    End If
                Else
                    pnlUnlicensed.Visible = True
                    If (Renewing) Then
                        lblStatus.Text = StringTable.CachedText380()
                    Else
                        lblStatus.Text = StringTable.CachedText381()
                    End If
                    ' Both lists must hold a selection that converts to an integer, which is then
                    ' taken as the enum value.
                    Dim type As LicenseModel = CInt(cboLicenseType.SelectedValue)
                    Dim rate As LicensePlan = CInt(cboLicenseRate.SelectedValue)
                    ' Evaluation gets the same rules as in LoadLicenseInterface, but here every
                    ' other type shows both the users box and the rate list.
                    If (type = LicenseModel.Evaluation) Then
                        lblUsers.Visible = False
                        txtUsers.Visible = False
                        lblLicenseRate.Visible = False
                        cboLicenseRate.Visible = False
                        pnlRequestCredentials.Visible = False
                    Else
                        lblUsers.Visible = True
                        txtUsers.Visible = True
                        lblLicenseRate.Visible = True
                        cboLicenseRate.Visible = True
                        pnlRequestCredentials.Visible = True
                    End If
                    ' Company and phone are asked for only on a first request, not when renewing.
                    lblRequestCompanyName.Visible = Not Renewing
                    lblRequestPhoneNumber.Visible = Not Renewing
                    txtRequestCompanyName.Visible = Not Renewing
                    txtRequestPhoneNumber.Visible = Not Renewing
                    licenseUsers = txtUsers.Text
                    ' Online, the payload is built only when a user count is entered, and CInt
                    ' throws if that text is not a whole number.
                    If licenseUsers.Length > 0 Then

                        Dim elvavelDicionaty As New Dictionary(Of String, Object)
                        elvavelDicionaty.Add(StringTable.CachedText171(), txtRequestMail.Text)
                        elvavelDicionaty.Add(StringTable.CachedText63(), txtRequestPassword.Text)
                        elvavelDicionaty.Add(StringTable.CachedText382(), txtRequestCompanyName.Text)
                        elvavelDicionaty.Add(StringTable.CachedText186(), txtRequestPhoneNumber.Text)

                        ' The payload combines type, rate, user count, the renewal flag, the four
                        ' request fields keyed by StringTable entries, and a server path mapped
                        ' from CachedText383.
                        txtRequest.Text = AppAccessors.LicenseManager.BuildActivationPayload(m_dataManager, type, rate, CInt(licenseUsers), Renewing, elvavelDicionaty, Server.MapPath(StringTable.CachedText383()))
                    End If

                End If

            End If
        Else
            'no hay conexion a internet
            Dim licenseEvaluatex As AppAccessors.LicenseManager = CType(Context.ApplicationInstance, Global_asax).GetSharedCache(Nothing)


            ' Offline layout: the same activated-license checks as the connected branch.
            If (CBool(licenseEvaluatex.GetLicenseValue(StringTable.CachedText154(), Nothing)) AndAlso Not Renewing) Then
                If (CBool(CType(Context.ApplicationInstance, Global_asax).GetSharedCache(Nothing).GetLicenseValue(StringTable.CachedText366(), Nothing))) Then
                    Dim activateContent As AppAccessors.LicenseManager
                    Dim licenseEvaluate1 As AppAccessors.LicenseManager = CType(Context.ApplicationInstance, Global_asax).GetSharedCache(Nothing)
                    Dim [error] As String = Nothing
                    If (CBool(licenseEvaluate1.GetLicenseValue(StringTable.CachedText155(), [error]))) Then
                        validPanel.Visible = True
                        activatedPanel.Visible = True
                        lblStatus.Text = StringTable.CachedText367()
                        activateContent = CType(Context.ApplicationInstance, Global_asax).GetSharedCache(Nothing)
                        txtActivatedId.Text = CStr(activateContent.GetLicenseValue(StringTable.CachedText362(), Nothing))
                        txtActivatedCode.Text = CStr(activateContent.GetLicenseValue(StringTable.CachedText368(), Nothing))
                        txtActivatedType.Text = CStr(activateContent.GetLicenseValue(StringTable.CachedText369(), Nothing))
                        txtActivatedUsers.Text = CStr(activateContent.GetLicenseValue(StringTable.CachedText370(), Nothing))
                        pnlActivatedNonEvaluation.Visible = CInt(activateContent.GetLicenseValue(StringTable.CachedText371(), Nothing)) <> 2
                        If (pnlActivatedNonEvaluation.Visible) Then
                            txtActivatedRate.Text = CStr(activateContent.GetLicenseValue(StringTable.CachedText372(), Nothing))

                            If (activateContent.GetLicenseValue(StringTable.CachedText373(), Nothing) IsNot Nothing) Then
                                txtActivatedEndDate.Text = CDate(activateContent.GetLicenseValue(StringTable.CachedText373(), Nothing)).ToString()
                            Else
                                txtActivatedEndDate.Text = StringTable.CachedText56()
                            End If
                        End If
                        activateContent = Nothing

                    Else
                        invalidPanel.Visible = True
                        lblStatus.Text = StringTable.CachedText374()
                        lblStatus.ForeColor = Color.Red
                        txtInvalidReason.Text = [error]
                    End If
                    ' HasConnection is False in this branch, so the refresh button is hidden.
                    btnRefresh.Visible = HasConnection
                Else
                    notActivatedPanel.Visible = True
                    lblStatus.Text = StringTable.CachedText376()
                    ' Offline, both choice boxes are hidden and the code route is forced. The next
                    ' lines leave both registration panels hidden and always show requestedPanel
                    ' with LicenseId.
                    Me.chkActivationRegistered.Visible = False
                    Me.chkActivationCode.Visible = False
                    Me.pnlActivationRegistered.Visible = True

                    Me.chkActivationCode.Checked = True
                    pnlActivationRegistered.Visible = False
                    pnlActivationNotRegistered.Visible = False

                    'no se ha emitido el codigo de activacion
                    If Not chkActivationCode.Checked Then
                        notRequestedPanel.Visible = True
                        requestedPanel.Visible = False
                        btnActivate.Text = StringTable.CachedText377()
                    Else
                        notRequestedPanel.Visible = False
                        requestedPanel.Visible = True
                        btnActivate.Text = StringTable.CachedText378()
                        txtLicenseId.Text = LicenseId
                    End If


                End If
            Else
                Dim licenseUsers As String = StringTable.CachedText56()

                'Does the user have a license?
                If (CBool(CType(Context.ApplicationInstance, Global_asax).GetSharedCache(Nothing).GetLicenseValue(StringTable.CachedText379(), Nothing)) OrElse chkLicenseData.Checked) Then
                    pnlRequested.Visible = True
                    lblStatus.Text = StringTable.CachedText384()
                    ' HasConnection is False here, so only the offline request panel shows.
                    pnlRequestedOnline.Visible = HasConnection
                    pnlRequestedOffline.Visible = Not HasConnection
                Else
                    pnlUnlicensed.Visible = True
                    lblOfflineUnlicensedMsg.Visible = True
                    If (Renewing) Then
                        lblStatus.Text = StringTable.CachedText380()
                    Else
                        lblStatus.Text = StringTable.CachedText381()
                    End If
                    Dim type As LicenseModel = CInt(cboLicenseType.SelectedValue)
                    Dim rate As LicensePlan = CInt(cboLicenseRate.SelectedValue)
                    ' With no connection, the credentials panel is hidden and the raw request text
                    ' box is shown.
                    pnlRequestCredentials.Visible = HasConnection
                    txtRequest.Visible = Not HasConnection

                    ' Runs before txtUsers is read, so for PerUsers, PerObjects and PerFee the
                    ' users box has just been set to CachedText56, and that is what is read below;
                    ' Evaluation keeps the entered value.
                    LoadLicenseInterface()

                    licenseUsers = txtUsers.Text
                    ' Unlike the connected branch, the payload is always built here, and a
                    ' zero-length count is replaced by CachedText349 before CInt.
                    If licenseUsers.Length = 0 Then
                        licenseUsers = StringTable.CachedText349()
                    End If
                    Dim elvavelDicionaty As New Dictionary(Of String, Object)
                    elvavelDicionaty.Add(StringTable.CachedText171(), txtRequestMail.Text)
                    elvavelDicionaty.Add(StringTable.CachedText63(), txtRequestPassword.Text)
                    elvavelDicionaty.Add(StringTable.CachedText382(), txtRequestCompanyName.Text)
                    elvavelDicionaty.Add(StringTable.CachedText186(), txtRequestPhoneNumber.Text)

                    txtRequest.Text = AppAccessors.LicenseManager.BuildActivationPayload(m_dataManager, type, rate, CInt(licenseUsers), Renewing, elvavelDicionaty, Server.MapPath(StringTable.CachedText383()))

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides the module label and box, then shows them only when the license value is a list with
    ''' at least one entry, joined with CachedText386. A non-null value must be a List(Of String) or
    ''' the CType throws.
    ''' </summary>
    Private Sub LoadModules()
        lblModules.Visible = False
        txtModules.Visible = False
        Dim modules As Object = CType(Context.ApplicationInstance, Global_asax).GetSharedCache(Nothing).GetLicenseValue(StringTable.CachedText385(), Nothing)
        If (modules IsNot Nothing AndAlso CType(modules, List(Of String)).Count > 0) Then
            lblModules.Visible = True
            txtModules.Visible = True
            txtModules.Text = String.Join(StringTable.CachedText386(), CType(modules, List(Of String)))

        End If
    End Sub

#End Region

    ''' <summary>
    ''' Sets visibility for the selected type. PerUsers and the per-object and per-fee types also
    ''' reset the users box, so a type change discards an entered count. Values outside these cases
    ''' leave everything as it was.
    ''' </summary>
    Private Sub LoadLicenseInterface()

        Select Case CInt(cboLicenseType.SelectedValue)
            Case LicenseModel.Evaluation
                lblUsers.Visible = False
                txtUsers.Visible = False
                lblLicenseRate.Visible = False
                cboLicenseRate.Visible = False
                pnlRequestCredentials.Visible = False
            Case LicenseModel.PerUsers
                lblUsers.Visible = True
                txtUsers.Visible = True
                lblLicenseRate.Visible = True
                cboLicenseRate.Visible = True
                pnlRequestCredentials.Visible = True
                txtUsers.Text = StringTable.CachedText56()
            Case LicenseModel.PerObjects, LicenseModel.PerFee
                lblUsers.Visible = False
                txtUsers.Visible = False
                lblLicenseRate.Visible = True
                cboLicenseRate.Visible = True
                pnlRequestCredentials.Visible = True
                txtUsers.Text = StringTable.CachedText56()
            Case Else
                Exit Select
        End Select
    End Sub

    Private Sub LicenseType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboLicenseType.SelectedIndexChanged
        ' Rates are reloaded before visibility is adjusted, because the rate items depend on the
        ' type just chosen.
        If (TypeOf (sender) Is DropDownList) Then
            LoadLicenseRates()
            LoadLicenseInterface()
        End If
    End Sub
#Region "Buttons"
    ''' <summary>
    ''' Checks the input, then asks the license manager to replace the license using the request
    ''' text. Every failure, including the ArgumentExceptions thrown here on purpose, lands in the
    ''' Catch and is shown through DisplayErrorMessage, so the page still renders.
    ''' </summary>
    Private Sub btnGetLicense_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetLicense.Click
        Try
            Dim request As String = txtRequest.Text
            Dim licenseError As String = Nothing

            If (request.Length = 0) Then
                Throw New ArgumentException(StringTable.GetString387())
            End If
            ' Only the type with value 3 requires a mail address and a password.
            If (CInt(cboLicenseType.SelectedValue) = 3) Then
                If txtRequestMail.Text.Length = 0 Then
                    Throw New ArgumentException(StringTable.GetString388())
                End If
                If txtRequestPassword.Text.Length = 0 Then
                    Throw New ArgumentException(StringTable.GetString389())
                End If
            End If

            ' The text in licenseError is appended to the message when the replacement returns
            ' False.
            If False = CType(Context.ApplicationInstance, Global_asax).GetSharedCache(Nothing).ReplaceLicense(request, licenseError) Then
                Throw New InvalidOperationException(StringTable.GetString390() & licenseError)
            End If
        Catch ex As Exception
            OBRIVIA.Web.UI.Page.DisplayErrorMessage(Page, StringTable.GetString391(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Activates from the text pasted into txtLicenseData. An empty box or a False result becomes
    ''' an error message instead of an unhandled exception.
    ''' </summary>
    Private Sub btnSetLicenseData_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetLicenseData.Click
        Try
            Dim request As String = Me.txtLicenseData.Text
            If (request.Length = 0) Then
                Throw New ArgumentException(StringTable.GetString392())
            End If
            If False = CType(Context.ApplicationInstance, Global_asax).GetSharedCache(Nothing).ActivateLicense(request) Then
                Throw New InvalidOperationException(StringTable.GetString393())
            End If
        Catch ex As Exception
            OBRIVIA.Web.UI.Page.DisplayErrorMessage(Page, StringTable.GetString394(), ex.Message)
        End Try
    End Sub

    'relaiza la activacion online
    Private Sub btnActivate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnActivate.Click
        ' Three routes. With chkActivationCode ticked, the entered code goes to SetAssignedUser.
        ' With chkActivationRegistered ticked, the existing account's credentials are submitted.
        ' Otherwise a new contact is checked field by field and registered. Every thrown error is
        ' shown through the shared Catch.
        Try
            Dim errorActivate As String = Nothing
            If chkActivationCode.Checked Then
                If False = CType(Context.ApplicationInstance, Global_asax).GetSharedCache(Nothing).SetAssignedUser(txtLicenseCode.Text, errorActivate) Then
                    Throw New InvalidOperationException(errorActivate)
                End If
            Else
                'Comprobar credenciales primero/registro gratuito
                If chkActivationRegistered.Checked Then
                    If txtEmail.Text.Length = 0 Then
                        Throw New ArgumentException(StringTable.GetString395())
                    End If
                    If txtPassword.Text.Length = 0 Then
                        Throw New ArgumentException(StringTable.GetString396())
                    End If
                    If CType(Context.ApplicationInstance, Global_asax).GetSharedCache(Nothing).SubmitRegistration(txtEmail.Text, txtPassword.Text) Then
                        ' On success the form switches to code entry, so the next PreRender shows
                        ' requestedPanel with LicenseId, and Return skips the LoadModules call
                        ' below.
                        Me.chkActivationCode.Checked = True
                        Return
                    Else
                        Throw New InvalidOperationException(StringTable.GetString397())
                    End If

                Else
                    If txtActivateMail.Text.Length = 0 Then
                        Throw New ArgumentException(StringTable.GetString395())
                    End If
                    If txtActivatePassword.Text.Length = 0 Then
                        Throw New ArgumentException(StringTable.GetString396())
                    End If
                    If txtActivatePassword.Text <> txtActivateConfirmPassword.Text Then
                        Throw New ArgumentException(StringTable.GetString398())
                    End If
                    If txtActivateCompanyName.Text.Length = 0 Then
                        Throw New ArgumentException(StringTable.GetString399())
                    End If
                    If txtActivatePhoneNumber.Text.Length = 0 Then
                        Throw New ArgumentException(StringTable.GetString400())
                    End If
                    If False = CType(Context.ApplicationInstance, Global_asax).GetSharedCache(Nothing).RegisterContact(txtActivateMail.Text, txtActivatePassword.Text, txtActivateCompanyName.Text, txtActivatePhoneNumber.Text, errorActivate) Then
                        Throw New InvalidOperationException(errorActivate)
                    Else
                        ' On success the form moves to the registered route with the mail
                        ' prefilled, and UserHasRegistererd changes the status text in PreRender.
                        Me.chkActivationRegistered.Checked = True
                        Me.txtEmail.Text = txtActivateMail.Text
                        Me.UserHasRegistererd = True

                    End If
                End If
            End If
            ' Reached after the code route and after a new registration. Load filled the modules
            ' before this handler ran, so they are read again here.
            LoadModules()
        Catch ex As Exception
            OBRIVIA.Web.UI.Page.DisplayErrorMessage(Page, StringTable.GetString401(), ex.Message)
        End Try
    End Sub

#End Region
    Private Sub chkLicenseData_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkLicenseData.CheckedChanged
        Try
            ' Resets the request text to CachedText56 whenever the box toggles; PreRender then
            ' rebuilds it in the unlicensed layout.
            txtRequest.Text = StringTable.CachedText56()
        Catch ex As Exception
            OBRIVIA.Web.UI.Page.DisplayErrorMessage(Page, StringTable.GetString402(), ex.Message)
        End Try
    End Sub

    Private Sub btnReturn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReturn.Click
        ' With endResponse False the redirect does not abort the thread, so the rest of the page
        ' lifecycle, PreRender included, still runs.
        Response.Redirect(StringTable.CachedText219(), False)
    End Sub

    Private Sub btnModify_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnModify.Click
        ' With chkLicenseData and Renewing both set, PreRender skips the activated view and shows
        ' the requested-license panel.
        chkLicenseData.Checked = True
        Renewing = True
        LoadModules()
    End Sub

    Private Sub btnGotoSetLicense_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGotoSetLicense.Click
        chkLicenseData.Checked = True
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefresh.Click
        ' Load already filled the modules from the previous license state, so they are reloaded
        ' after the refresh.
        CType(Context.ApplicationInstance, Global_asax).GetSharedCache(Nothing).RefreshLicense()
        LoadModules()

    End Sub

    Private Sub btnRefreshLicenseData_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefreshLicenseData.Click
        ' Undoes btnModify: clearing both flags lets PreRender return to the activated-license
        ' view if the refreshed license allows it.
        Renewing = False
        CType(Context.ApplicationInstance, Global_asax).GetSharedCache(Nothing).RefreshLicense()
        chkLicenseData.Checked = False
        LoadModules()
    End Sub
    ''' <summary>
    ''' Runs at Init, before Load and any handler, so no other work happens for an identity that is
    ''' absent or whose lower-cased name differs from CachedText47.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        'exluimos accesos directos al formulario de licencia.
        If General.Security.getIdentity(Context.User) Is Nothing OrElse General.Security.getIdentity(Context.User).Name.ToString().ToLower() <> StringTable.CachedText47() Then
            ' The single-argument Redirect ends the response, so the rest of the request never
            ' runs for such users.
            Response.Redirect(StringTable.CachedText108())
        End If
    End Sub

End Class
