' Builds a user's profile from one stored procedure result. The profile holds a web and a mobile
' interface description, each with layout settings, navigation nodes, script resources and
' plugins, plus a fallback start-up page name. The constructor stores the profile name and calls
' LoadProfile. LoadProfile opens one data manager, fills both interfaces, loads scripts for each
' interface level, then loads plugins, and closes the manager. ActiveInterface chooses between the
' two interfaces from the current HTTP request through IsMobile. The object can round-trip through
' ISerializable under resource-named keys and can be rendered as JSON.
Imports System.Runtime.Serialization
Imports System.Web

Namespace User.Interface
    ''' <summary>
    ''' GetObjectData and the protected constructor must use the same four keys; a new field needs
    ''' updating in both.
    ''' </summary>
    <Serializable>
    Public Class UserProfile
        Implements ISerializable

#Region "Private members"
        ''' <summary>
        ''' Passed as the profile parameter to the complete-profile stored procedure.
        ''' </summary>
        Private mProfileName As String
        Private mWebInterface As New UserNavigateNodes.UserInterface
        ''' <summary>
        ''' Starts as a separate instance, but LoadProfile may point it at the web instance when the
        ''' result has no mobile row. Both fields then name one object, and LoadPlugins checks for
        ''' that.
        ''' </summary>
        Private mMobileInterface As New UserNavigateNodes.UserInterface
        ''' <summary>
        ''' Kept unless the default start-up page table yields a row, and returned by
        ''' DefaultStartUpPageName when the active interface has no page of its own.
        ''' </summary>
        Private mDefaultStartUpPageName As String = My.Resources.General.Default_Start_Up_setup
#End Region

#Region "Public Properties"

        Public ReadOnly Property WebInterface As UserNavigateNodes.UserInterface
            Get
                Return mWebInterface
            End Get
        End Property
        Public ReadOnly Property MobileInterface As UserNavigateNodes.UserInterface
            Get
                Return mMobileInterface
            End Get
        End Property

        ''' <summary>
        ''' Evaluated on every read from HttpContext.Current, so outside a request it returns the
        ''' web interface.
        ''' </summary>
        Public ReadOnly Property ActiveInterface As UserNavigateNodes.UserInterface
            Get
                If IsMobile() Then
                    Return mMobileInterface
                Else
                    Return mWebInterface
                End If
            End Get
        End Property

        ''' <summary>
        ''' Example: on a mobile request whose mobile interface has no start-up page name by
        ''' Util.IsBlank, the profile-level default from mDefaultStartUpPageName is returned.
        ''' </summary>
        Public ReadOnly Property DefaultStartUpPageName As String
            Get
                If Not OBRIVIA.Utilities.General.Util.IsBlank(ActiveInterface.StartUpPageName) Then
                    Return (ActiveInterface.StartUpPageName)
                End If
                Return mDefaultStartUpPageName
            End Get
        End Property

        ''' <summary>
        ''' Uses Json.NET's default settings on this instance.
        ''' </summary>
        Public ReadOnly Property ToJSon As String
            Get
                Return Newtonsoft.Json.JsonConvert.SerializeObject(Me)
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Failures from LoadProfile arrive already wrapped in a LocalizedException and are wrapped
        ''' again here with the profile name and user id.
        ''' </summary>
        Public Sub New(ProfileName As String, aUserSecurityConfig As Security.UserSecurityConfig)
            Try
                mProfileName = ProfileName
                LoadProfile(aUserSecurityConfig)
            Catch ex As Exception
                Throw New Exceptions.LocalizedException(ex, My.Resources.Errors.Error_Getting_Profile_for_name___user_id__, New String() {ProfileName, aUserSecurityConfig.UserId})
            End Try
        End Sub

#Region "Serialization Implementation"
        Protected Overridable Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue(My.Resources.Cls_Facade.ProfileName, mProfileName)
            info.AddValue(My.Resources.Cls_Facade.WebInterface, mWebInterface)
            info.AddValue(My.Resources.Cls_Facade.MobileInterface, mMobileInterface)
            info.AddValue(My.Resources.Cls_Facade.DefaultStartUpPageName, mDefaultStartUpPageName)
        End Sub

        ''' <summary>
        ''' Restores the fields only; LoadProfile is not called, so no database work happens on
        ''' deserialization.
        ''' </summary>
        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            mProfileName = info.GetString(My.Resources.Cls_Facade.ProfileName)
            mWebInterface = CType(info.GetValue(My.Resources.Cls_Facade.WebInterface, GetType(UserNavigateNodes.UserInterface)), UserNavigateNodes.UserInterface)
            mMobileInterface = CType(info.GetValue(My.Resources.Cls_Facade.MobileInterface, GetType(UserNavigateNodes.UserInterface)), UserNavigateNodes.UserInterface)
            mDefaultStartUpPageName = info.GetString(My.Resources.Cls_Facade.DefaultStartUpPageName)
        End Sub
#End Region

#Region "Private methods"

        ''' <summary>
        ''' One DataManager serves the profile query, navigation node loading, script resources and
        ''' plugins. The Finally block closes it on every path. If ExecuteStoredResult returns
        ''' False, nothing is loaded and the fields keep their initial values.
        ''' </summary>
        Private Sub LoadProfile(aUserSecurityConfig As Security.UserSecurityConfig)
            Dim loParameters As New OBRIVIA.Utilities.General.BaseCollection
            Dim lds As New DataSet
            Dim loDataManager As New OBRIVIA.Data.DataManager(My.Resources.Cls_Facade.ObriviaInternalConnectionString, False, Nothing)
            Try
                loParameters.Add(My.Resources.Cls_Facade.ProfileName, mProfileName)
                If loDataManager.ExecuteStoredResult(My.Resources.Cls_Facade.spGetCompleteProfile, loParameters, lds, My.Resources.Cls_Facade.spGetCompleteProfileOutput) Then
                    ' Each table is read through row zero, so an empty table throws before IsBlank
                    ' runs, and the Catch below wraps that exception.
                    If Not Utilities.General.Util.IsBlank(lds.Tables(My.Resources.Cls_Facade.Default_StartUp_Page).Rows(0)) Then
                        Dim row As DataRow = lds.Tables(My.Resources.Cls_Facade.Default_StartUp_Page).Rows(0)
                        mDefaultStartUpPageName = row(My.Resources.Cls_Facade.pageName).ToString()
                    End If
                    If Not Utilities.General.Util.IsBlank(lds.Tables(My.Resources.Cls_Facade.WebInterfaceTable).Rows(0)) Then
                        Dim row As DataRow = lds.Tables(My.Resources.Cls_Facade.WebInterfaceTable).Rows(0)
                        With mWebInterface
                            .InterfaceName = row(My.Resources.Cls_Facade.InterfaceName).ToString()
                            .Logo = row(My.Resources.Cls_Facade.Logo).ToString()
                            .Skin = row(My.Resources.Cls_Facade.Skin).ToString()
                            .Script = row(My.Resources.Cls_Facade.Script).ToString()
                            .Style = row(My.Resources.Cls_Facade.Style).ToString()
                            .MainNavigateId = row(My.Resources.Cls_Facade.MainNavigateId).ToString()
                            .NavigateId = row(My.Resources.Cls_Facade.NavigateId).ToString()
                            ' The start-up page column is optional; when it is absent, the
                            ' interface keeps whatever StartUpPageName it already had.
                            If lds.Tables(My.Resources.Cls_Facade.WebInterfaceTable).Columns.Contains(My.Resources.Cls_Facade.StartUpPage) Then
                                .StartUpPageName = row(My.Resources.Cls_Facade.StartUpPage).ToString()
                            End If
                            ' CInt throws if the column holds DBNull or a non-numeric value, which
                            ' aborts the whole load.
                            .DefaultPageSize = CInt(row(My.Resources.Cls_Facade.DefaultPageSize))
                            .DefaultDropDownRows = CInt(row(My.Resources.Cls_Facade.DefaultDropDownRows))
                            ' Navigation nodes are filtered by the user's security config and use
                            ' the shared, still-open data manager.
                            .LoadMainNavigateNodes(aUserSecurityConfig, loDataManager)
                            .LoadNavigateNodes(aUserSecurityConfig, loDataManager)
                            ' Negative3 is the level LoadResources maps to
                            ' mWebInterface.JSCollection; it writes through the field, not the
                            ' With target.
                            LoadResources(Host.InterfaceLevel.Negative3, loDataManager)
                        End With
                    End If
                    If Not Utilities.General.Util.IsBlank(lds.Tables(My.Resources.Cls_Facade.MobileInterfaceTable).Rows(0)) Then
                        Dim row As DataRow = lds.Tables(My.Resources.Cls_Facade.MobileInterfaceTable).Rows(0)
                        With mMobileInterface
                            .InterfaceName = row(My.Resources.Cls_Facade.InterfaceName).ToString()
                            .Logo = row(My.Resources.Cls_Facade.Logo).ToString()
                            .Skin = row(My.Resources.Cls_Facade.Skin).ToString()
                            .Script = row(My.Resources.Cls_Facade.Script).ToString()
                            .Style = row(My.Resources.Cls_Facade.Style).ToString()
                            .MainNavigateId = row(My.Resources.Cls_Facade.MainNavigateId).ToString()
                            .NavigateId = row(My.Resources.Cls_Facade.NavigateId).ToString()
                            If lds.Tables(My.Resources.Cls_Facade.MobileInterfaceTable).Columns.Contains(My.Resources.Cls_Facade.StartUpPage) Then
                                .StartUpPageName = row(My.Resources.Cls_Facade.StartUpPage).ToString()
                            End If
                            .DefaultPageSize = CInt(row(My.Resources.Cls_Facade.DefaultPageSize))
                            .DefaultDropDownRows = CInt(row(My.Resources.Cls_Facade.DefaultDropDownRows))
                            .LoadMainNavigateNodes(aUserSecurityConfig, loDataManager)
                            .LoadNavigateNodes(aUserSecurityConfig, loDataManager)
                            ' Negative2 makes LoadResources append to
                            ' mMobileInterface.JSCollection.
                            LoadResources(Host.InterfaceLevel.Negative2, loDataManager)
                        End With
                    Else
                        ' With no mobile row, mobile requests get the same object as the web
                        ' interface, including its scripts and navigation.
                        mMobileInterface = mWebInterface
                    End If

                    ' Runs after the mobile decision so the reference check in LoadPlugins sees
                    ' whether the interfaces are shared.
                    LoadPlugins(loDataManager)

                End If

            Catch ex As Exception
                Throw New Exceptions.LocalizedException(ex, My.Resources.Errors.Error_Loading_the_User_Profile_for_the_user__profile_name__, New String() {mProfileName})
            Finally
                If loDataManager IsNot Nothing Then loDataManager.Close()
                lds.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Runs the interface script procedure for one level and appends each row's JS value in
        ''' result order. For levels other than Negative3 and Negative2, the rows are read and
        ''' discarded.
        ''' </summary>
        Private Sub LoadResources(aeInterface As Host.InterfaceLevel, loDataManager As OBRIVIA.Data.DataManager)
            Dim loParameters As New OBRIVIA.Utilities.General.BaseCollection
            Dim loDT As New DataTable
            Try
                loParameters.Add(My.Resources.Cls_Facade.eInterface, aeInterface)
                If loDataManager.ExecuteStoredResult(My.Resources.Cls_Facade.spGetInterfaceJS, loParameters, loDT) Then
                    If aeInterface = Host.InterfaceLevel.Negative3 Then
                        For Each lrow As DataRow In loDT.Rows
                            mWebInterface.JSCollection.Add(lrow(My.Resources.Cls_Facade.JS).ToString())
                        Next
                    ElseIf aeInterface = Host.InterfaceLevel.Negative2 Then
                        For Each lrow As DataRow In loDT.Rows
                            mMobileInterface.JSCollection.Add(lrow(My.Resources.Cls_Facade.JS).ToString())
                        Next
                    End If
                End If
            Catch ex As Exception
                Throw New Exceptions.LocalizedException(ex, My.Resources.Errors.Error_Loading_Resources__eInterface_, New String() {aeInterface.ToString})
            Finally
                loDT.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Calls the plugin procedure with no parameters, so every plugin row applies to both
        ''' interfaces.
        ''' </summary>
        Private Sub LoadPlugins(loDataManager As OBRIVIA.Data.DataManager)
            Dim loParameters As New OBRIVIA.Utilities.General.BaseCollection
            Dim loDT As New DataTable
            Try
                If loDataManager.ExecuteStoredResult(My.Resources.Cls_Facade.spGetPlugins, loParameters, loDT) Then
                    For Each loRow As DataRow In loDT.Rows
                        Dim plugin As New UserNavigateNodes.plugin
                        plugin.Path = loRow(My.Resources.Cls_Facade.path).ToString
                        ' The database value is converted straight to ePluginType and Boolean;
                        ' unexpected values throw and are wrapped below.
                        plugin.type = CType(loRow(My.Resources.Cls_Facade.type), UserNavigateNodes.ePluginType)
                        plugin.Bundle = CBool(loRow(My.Resources.Cls_Facade.bundle))
                        plugin.Id = loRow(My.Resources.Cls_Facade.PlugInId).ToString()
                        mWebInterface.Plugins.Add(plugin)
                        ' When mobile and web are one instance, this skip prevents the same plugin
                        ' being added twice to one list. Otherwise both lists hold the same plugin
                        ' object.
                        If mMobileInterface IsNot mWebInterface Then mMobileInterface.Plugins.Add(plugin)
                    Next
                End If
            Catch ex As Exception
                ' Raised with High severity and no message arguments, unlike the other wrappers
                ' here.
                Throw New Exceptions.LocalizedException(ex, My.Resources.Errors.Error_loading_the_plugins, Exceptions.LocalizedException.SeverityTypes.High, Nothing)
            Finally
                loDT.Dispose()
            End Try

        End Sub
#End Region

        ''' <summary>
        ''' Returns True when the lowercased user agent contains the Android resource text or
        ''' ASP.NET browser capabilities flag a mobile device. Any exception, such as a request with
        ''' no user agent, yields False.
        ''' </summary>
        Public Function IsMobile() As Boolean
            Try
                If HttpContext.Current Is Nothing Then Return False
                Dim browser As HttpBrowserCapabilities = HttpContext.Current.Request.Browser
                ' Or does not short-circuit, so the browser flag is read even when the user agent
                ' already matched.
                Return (HttpContext.Current.Request.UserAgent.ToLower().Contains(My.Resources.Cls_Facade.Android) Or browser.IsMobileDevice)
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class
End Namespace
