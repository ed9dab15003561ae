Imports OBRIVIA.Data
Imports OBRIVIA.Utilities.SQL
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Security
Imports Resources

Namespace Security

    ''' <summary>
    ''' Holds one user's security context: identity fields read by Load, the context variables used
    ''' in text substitution, and ten lazily loaded permission collections (objects, properties,
    ''' processes, reports, menu nodes, master tables, modules, filter properties, templates,
    ''' pages). The CanXxx methods answer permission questions from those collections. When a name
    ''' has no entry, access is allowed, so only names the database returns can be restricted. The
    ''' class also supports binary serialization through ISerializable so it can be stored and
    ''' restored with its loaded caches.
    ''' </summary>
    <Serializable()>
    Public Class UserSecurityConfig
        Implements System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' The identity fields below are filled by Load from the single user row and are not
        ''' changed afterwards, except _profileName through ChangeProfile. UserId and RoleId are
        ''' sent as the two parameters of every Load*Security query, so Load must have run before
        ''' any security accessor is used.
        ''' </summary>
        Private _userId As String
        Private _userName As String
        Private _roleId As String
        Private _roleName As String
        Private _cultureId As String
        Private _email As String
        Private _profileName As String
        ''' <summary>
        ''' Profile checks this flag and creates the profile object only on its first read.
        ''' ChangeProfile sets it to True after building a replacement, so the lazy path does not
        ''' rebuild over it.
        ''' </summary>
        Private _profileLoaded As Boolean = False
        Private _profile As User.[Interface].UserProfile
        Private _userFullName As String
        Private _isAdministrator As Boolean
        Private _isDesigner As Boolean
        Private _isLocked As Boolean
        Private _reference As String
        Private _subReference As String
        ''' <summary>
        ''' This starting value is kept only when Load's result set has no mode column. When the
        ''' column exists, Load overwrites it with the row value.
        ''' </summary>
        Private _mode As String = StringTable.GetString52()
        ''' <summary>
        ''' Name/value pairs built by LoadContextVars: fixed user fields first, then custom
        ''' variables computed by SQL. ReplaceVars, ParseDefaultVars, ContextVarsToXML and the
        ''' DefaultVar indexer all read this same collection.
        ''' </summary>
        Private _defaultVars As BaseCollection
        ''' <summary>
        ''' The collection passed to the public constructor. SQLMeetConstrains and
        ''' LoadCustomContextVars look up secondary connections in it by id. The entry under
        ''' GetString1 supplies _connectionString and _dbType.
        ''' </summary>
        Private _connectionStrings As UserConnectionCollection
        ''' <summary>
        ''' Each category uses a Loaded flag plus a collection. While the flag is False, the
        ''' matching accessor calls its loader. The loader sets the flag only after all three result
        ''' tables are processed, so a failed load leaves it False and the next access tries again.
        ''' The field initializers create the collections, so none starts as Nothing.
        ''' </summary>
        Private _objectSecurityLoaded As Boolean
        Private _objectSecurity As New Objects.Security.UserObjectSecurityCollection
        Private _propertySecurityLoaded As Boolean
        Private _propertySecurity As New Objects.Security.UserObjectPropertySecurityCollection
        Private _processSecurityLoaded As Boolean
        Private _processSecurity As New Objects.Security.UserProcessSecurityCollection
        Private _reportSecurityLoaded As Boolean
        Private _reportSecurity As New Objects.Security.UserReportSecurityCollection
        Private _nodeSecurityLoaded As Boolean
        Private _nodeSecurity As New UserNodeSecurityCollection
        Private _masterTablesSecurityLoaded As Boolean
        Private _masterTablesSecurity As New UserMasterTableSecurityCollection
        Private _moduleSecurityLoaded As Boolean
        Private _filterPropertySecurityLoaded As Boolean
        Private _templateSecurityLoaded As Boolean
        Private _moduleSecurity As New UserModuleSecurityCollection
        Private _filterPropertySecurity As New UserFilterPropertySecurityCollection
        ''' <summary>
        ''' Unlike the typed collections, template entries live in a general BaseCollection keyed by
        ''' template name. They hold UserTemplateSecurity values, which CanViewTemplate casts back
        ''' when reading.
        ''' </summary>
        Private _templateSecurity As New BaseCollection
        Private _pageSecurityLoaded As Boolean
        Private _pageSecurity As New UserPageSecurityCollection
        ''' <summary>
        ''' Copied from the connection entry named by GetString1 in the public constructor. Load,
        ''' LoadCustomContextVars and every Load*Security method open their DataManager with these
        ''' two values.
        ''' </summary>
        Private _connectionString As String
        Private _dbType As eDBType
        ''' <summary>
        ''' Set by Load only when the user row has the matching column. Otherwise it keeps the
        ''' Boolean default of False.
        ''' </summary>
        Public WebAPIAuthorized As Boolean
        ''' <summary>
        ''' Created by Load only when its column exists and is not blank. Otherwise it stays
        ''' Nothing, so callers that send mail must expect Nothing.
        ''' </summary>
        Public EmailAccountSettings As EmailAccount
        'Variables
        Private Shared _masterTablesLock As New Object
        ''' <summary>
        ''' There is one lock object per security category, ten in all. They are Shared, so two
        ''' instances loading the same category for different users wait for each other. Loads of
        ''' different categories do not block one another. Each lock wraps the whole database round
        ''' trip and collection fill of its loader.
        ''' </summary>
        Private Shared _moduleLock As New Object
        Private Shared _filterPropertyLock As New Object
        Private Shared _processLock As New Object
        Private Shared _propertyLock As New Object
        Private Shared _objectLock As New Object
        Private Shared _pageLock As New Object
        Private Shared _reportLock As New Object
        Private Shared _templateLock As New Object
        Private Shared _nodeLock As New Object

#Region "Serialization"

        ''' <summary>
        ''' Writes identity fields, context variables, connection data and eight of the permission
        ''' collections with their loaded flags into the SerializationInfo, each under a StringTable
        ''' key. The collections are stored as object graphs, so their types and EmailAccount must
        ''' themselves be serializable or serialization fails here.
        ''' </summary>
        Public Overridable Shadows Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            'Public properties
            info.AddValue(StringTable.GetString321(), _userId)
            info.AddValue(StringTable.GetString15(), _userName)
            info.AddValue(StringTable.GetString16(), _roleId)
            info.AddValue(StringTable.GetString17(), _roleName)
            info.AddValue(StringTable.GetString18(), _cultureId)
            info.AddValue(StringTable.GetString19(), _email)
            info.AddValue(StringTable.GetString20(), _profileName)
            info.AddValue(StringTable.GetString21(), _profileLoaded)
            info.AddValue(StringTable.GetString22(), _profile)
            info.AddValue(StringTable.GetString23(), _userFullName)
            'Private properties
            info.AddValue(StringTable.GetString24(), _defaultVars)
            info.AddValue(StringTable.GetString25(), _connectionStrings)
            ' These three Booleans are stored as Boolean values. The deserialization constructor
            ' reads them back with GetString and converts them with CBool.
            info.AddValue(StringTable.GetString26(), _isAdministrator)
            info.AddValue(StringTable.GetString27(), _isLocked)
            info.AddValue(StringTable.GetString28(), _isDesigner)
            info.AddValue(StringTable.GetString29(), _reference)
            info.AddValue(StringTable.GetString30(), _subReference)
            info.AddValue(StringTable.GetString31(), _mode)

            'Checks
            info.AddValue(StringTable.GetString32(), _objectSecurityLoaded)
            info.AddValue(StringTable.GetString33(), _objectSecurity)
            info.AddValue(StringTable.GetString34(), _propertySecurityLoaded)
            info.AddValue(StringTable.GetString35(), _propertySecurity)
            info.AddValue(StringTable.GetString36(), _processSecurityLoaded)
            info.AddValue(StringTable.GetString37(), _processSecurity)
            info.AddValue(StringTable.GetString38(), _reportSecurityLoaded)
            info.AddValue(StringTable.GetString39(), _reportSecurity)
            info.AddValue(StringTable.GetString40(), _nodeSecurityLoaded)
            info.AddValue(StringTable.GetString41(), _nodeSecurity)
            info.AddValue(StringTable.GetString42(), _masterTablesSecurityLoaded)
            info.AddValue(StringTable.GetString43(), _masterTablesSecurity)
            info.AddValue(StringTable.GetString44(), _moduleSecurityLoaded)
            info.AddValue(StringTable.GetString45(), _filterPropertySecurityLoaded)
            info.AddValue(StringTable.GetString46(), _moduleSecurity)
            info.AddValue(StringTable.GetString55(), _filterPropertySecurity)
            info.AddValue(StringTable.GetString47(), _pageSecurityLoaded)
            info.AddValue(StringTable.GetString48(), _pageSecurity)

            'Used to Connect to the database
            info.AddValue(StringTable.GetString49(), _connectionString)
            ' The enum is stored as its Integer value, and the deserialization constructor reads
            ' it back as Integer.
            info.AddValue(StringTable.GetString50(), CInt(_dbType))

            'Used for mail messages
            info.AddValue(StringTable.GetString51(), EmailAccountSettings)
        End Sub

        'El constructor para deserialización que debe ser protected
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                       ByVal context As System.Runtime.Serialization.StreamingContext)

            'Public properties
            _userId = info.GetString(StringTable.GetString321())
            ' Reads values in the same grouping as GetObjectData writes them. Any key renamed on
            ' one side must be renamed on the other, or GetString/GetValue throws
            ' SerializationException for the missing name.
            _userName = info.GetString(StringTable.GetString15())
            _roleId = info.GetString(StringTable.GetString16())
            _roleName = info.GetString(StringTable.GetString53())
            _cultureId = info.GetString(StringTable.GetString18())
            _email = info.GetString(StringTable.GetString19())
            _profileName = info.GetString(StringTable.GetString20())
            _profileLoaded = info.GetBoolean(StringTable.GetString21())
            _profile = CType(info.GetValue(StringTable.GetString22(), GetType(User.[Interface].UserProfile)), User.[Interface].UserProfile)
            _userFullName = info.GetString(StringTable.GetString23())
            'Private properties
            _defaultVars = CType(info.GetValue(StringTable.GetString24(), GetType(BaseCollection)), BaseCollection)
            _connectionStrings = CType(info.GetValue(StringTable.GetString25(), GetType(UserConnectionCollection)), UserConnectionCollection)
            ' GetString asks the formatter converter to turn the stored Boolean into text. CBool
            ' then parses that text back, so a Boolean written as True comes back True.
            _isAdministrator = CBool(info.GetString(StringTable.GetString26()))
            _isLocked = CBool(info.GetString(StringTable.GetString27()))
            _isDesigner = CBool(info.GetString(StringTable.GetString28()))
            _reference = info.GetString(StringTable.GetString29())
            _subReference = info.GetString(StringTable.GetString30())
            _mode = info.GetString(StringTable.GetString31())

            'Checks
            _objectSecurityLoaded = CBool(info.GetString(StringTable.GetString32()))
            _objectSecurity = CType(info.GetValue(StringTable.GetString33(), GetType(Objects.Security.UserObjectSecurityCollection)), Objects.Security.UserObjectSecurityCollection)
            _propertySecurityLoaded = CBool(info.GetString(StringTable.GetString34()))
            _propertySecurity = CType(info.GetValue(StringTable.GetString35(), GetType(Objects.Security.UserObjectPropertySecurityCollection)), Objects.Security.UserObjectPropertySecurityCollection)
            _processSecurityLoaded = CBool(info.GetString(StringTable.GetString36()))
            _processSecurity = CType(info.GetValue(StringTable.GetString37(), GetType(Objects.Security.UserProcessSecurityCollection)), Objects.Security.UserProcessSecurityCollection)
            _reportSecurityLoaded = CBool(info.GetString(StringTable.GetString38()))
            _reportSecurity = CType(info.GetValue(StringTable.GetString39(), GetType(Objects.Security.UserReportSecurityCollection)), Objects.Security.UserReportSecurityCollection)
            _nodeSecurityLoaded = CBool(info.GetString(StringTable.GetString40()))
            _nodeSecurity = CType(info.GetValue(StringTable.GetString41(), GetType(UserNodeSecurityCollection)), UserNodeSecurityCollection)
            _masterTablesSecurityLoaded = CBool(info.GetString(StringTable.GetString42()))
            _masterTablesSecurity = CType(info.GetValue(StringTable.GetString43(), GetType(UserMasterTableSecurityCollection)), UserMasterTableSecurityCollection)
            _moduleSecurityLoaded = CBool(info.GetString(StringTable.GetString54()))
            _moduleSecurity = CType(info.GetValue(StringTable.GetString46(), GetType(UserModuleSecurityCollection)), UserModuleSecurityCollection)
            _filterPropertySecurityLoaded = CBool(info.GetString(StringTable.GetString45()))
            _filterPropertySecurity = CType(info.GetValue(StringTable.GetString55(), GetType(UserFilterPropertySecurityCollection)), UserFilterPropertySecurityCollection)
            _pageSecurityLoaded = CBool(info.GetString(StringTable.GetString47()))
            _pageSecurity = CType(info.GetValue(StringTable.GetString48(), GetType(UserPageSecurityCollection)), UserPageSecurityCollection)

            'Used to Connect to the database
            _connectionString = info.GetString(StringTable.GetString49())
            ' GetValue returns the stored Integer boxed. Assigning it to the eDBType field relies
            ' on VB's implicit Integer-to-enum conversion.
            _dbType = CInt(info.GetValue(StringTable.GetString50(), GetType(Integer)))

            'Used for mail messages
            EmailAccountSettings = CType(info.GetValue(StringTable.GetString51(), GetType(EmailAccount)), EmailAccount)
        End Sub

        'Constructor para serialización
        Protected Sub New()

        End Sub
#End Region

        ' Public Security.UserSecurityConfig()
        ' ----------------------------------------------------------------
        ' Class Constructor
        ' ----------------------------------------------------------------
        Public Sub New(ByVal ConnectionStrings As UserConnectionCollection, ByVal UserName As String)

            ' Never assigned in this constructor, so the Close call in the Catch block below does
            ' nothing.
            Dim lDM As DataManager = Nothing

            ' The order of these steps matters. The connection fields must be set before Load,
            ' because Load opens its DataManager from them. Load must finish before
            ' LoadContextVars, because the context variables copy Reference, RoleName, UserId and
            ' the other fields Load fills.
            Try
                'Initializes parameters
                'Connection strings collection references length
                _connectionStrings = ConnectionStrings
                'SQL connection references length used in the load functions
                _connectionString = ConnectionStrings.Item(StringTable.GetString1()).ConnString
                _dbType = ConnectionStrings.Item(StringTable.GetString1()).DBType
                _userName = UserName

                ' Passes _userName, which UserName also returns, so the name Load sends as a
                ' parameter and the one in its error messages are the same.
                Load(_userName)

                'Fill Default vars
                _defaultVars = LoadContextVars(ConnectionStrings)

            Catch ex As Exception
                If Not lDM Is Nothing Then lDM.Close()
                ' Any failure (missing connection entry, unknown user, context variable error)
                ' reaches callers as a LocalizedException with message GetString56 wrapping the
                ' original exception.
                Throw New LocalizedException(ex, StringTable.GetString56(), LocalizedException.SeverityTypes.Error, Nothing)
            End Try

        End Sub

#Region "Properties"

        ' Public Property ToJSon()
        ' ----------------------------------------------------------------
        ' JSON Read
        ' ----------------------------------------------------------------
        Public ReadOnly Property ToJSon As String
            Get
                'Serailize to json
                Return Newtonsoft.Json.JsonConvert.SerializeObject(Me)
            End Get
        End Property

        ' Public Sub UserId()
        ' ----------------------------------------------------------------
        ' User Id Read
        ' ----------------------------------------------------------------
        Public ReadOnly Property UserId() As String
            Get

                ' Holds the GetString103 column that Load read from the user row. Every
                ' Load*Security method calls UserId.ToString for its parameter, so a Nothing value
                ' there would throw inside the loader.
                Try
                    'Return the user name
                    UserId = _userId
                Catch
                    UserId = StringTable.GetString52()
                End Try

            End Get
        End Property

        ' Public Sub UserName()
        ' ----------------------------------------------------------------
        ' User Name Read
        ' ----------------------------------------------------------------
        Public ReadOnly Property UserName() As String
            Get

                ' Set by the constructor before Load runs. Load sends it as the lookup parameter
                ' and also stores it as a context variable.
                Try
                    'Return the user name
                    UserName = _userName
                Catch
                    UserName = StringTable.GetString52()
                End Try

            End Get
        End Property

        ' Public Sub UserFullName()
        ' ----------------------------------------------------------------
        ' User Full Name Read
        ' ----------------------------------------------------------------
        Public ReadOnly Property UserFullName() As String
            Get

                ' Filled from the GetString23 column. LoadContextVars stores it under GetString173
                ' for substitution.
                Try
                    'Return the user full name
                    UserFullName = _userFullName
                Catch
                    UserFullName = StringTable.GetString52()
                End Try

            End Get
        End Property

        ' Public Sub Profile()
        ' ----------------------------------------------------------------
        ' Profile Read
        ' ----------------------------------------------------------------
        Public ReadOnly Property Profile() As User.[Interface].UserProfile
            Get

                'If it is necessary load the profile
                If Not _profileLoaded Then
                    ' Passes Me so the new profile can read this configuration. The object is
                    ' created once and reused until ChangeProfile replaces it.
                    _profile = New User.[Interface].UserProfile(_profileName, Me)
                    _profileLoaded = True
                End If

                Return _profile

            End Get
        End Property

        ' Public Sub ChangeProfile()
        ' ----------------------------------------------------------------
        ' Profile Change
        ' ----------------------------------------------------------------
        Public Sub ChangeProfile(ByVal NewProfile As String)

            ' A caller that is not an administrator, or is locked, gets no exception: the call
            ' returns and the profile is unchanged. Only failures while building the new profile
            ' raise the GetString57 error.
            Try

                'Only administrator
                If Me.IsAdministrator And Me.IsLocked = False Then

                    'New profile settings
                    _profileName = NewProfile
                    'Re-create the profile
                    _profile = New User.[Interface].UserProfile(_profileName, Me)
                    _profileLoaded = True

                End If

            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString57(), LocalizedException.SeverityTypes.Error, Nothing)
            End Try

        End Sub

        ' Public Sub IsAdministrator()
        ' ----------------------------------------------------------------
        ' Administrator?
        ' ----------------------------------------------------------------
        Public ReadOnly Property IsAdministrator() As Boolean
            Get
                ' ChangeProfile and SetSecurity both use this flag, together with IsLocked, to
                ' decide whether the caller may change settings.
                Try
                    Return _isAdministrator
                Catch
                    Return False
                End Try
            End Get
        End Property
        ' Public Sub IsLocked()
        ' ----------------------------------------------------------------
        ' User locked?
        ' ----------------------------------------------------------------
        Public ReadOnly Property IsLocked() As Boolean
            Get
                ' False when the user row has no lock column, since Load assigns False in that
                ' case.
                Try
                    Return _isLocked
                Catch
                    Return False
                End Try
            End Get
        End Property
        ' Public Sub IsDesigner()
        ' ----------------------------------------------------------------
        ' Designer?
        ' ----------------------------------------------------------------
        Public ReadOnly Property IsDesigner() As Boolean
            Get
                Try
                    Return _isDesigner
                Catch
                    Return False
                End Try
            End Get
        End Property


        ' Public Sub RoleName()
        ' ----------------------------------------------------------------
        ' Role Name Read
        ' ----------------------------------------------------------------
        Public ReadOnly Property RoleName() As String
            Get
                ' Read from the GetString17 column by Load. It is also placed among the context
                ' variables, so it can appear in smart filters and custom variable sentences.
                Try
                    RoleName = _roleName
                Catch
                    RoleName = StringTable.GetString52()
                End Try
            End Get
        End Property

        ' Public Sub CultureId()
        ' ----------------------------------------------------------------
        ' CuntureId Read
        ' ----------------------------------------------------------------
        Public ReadOnly Property CultureId() As String
            Get
                ' LoadContextVars stores this value twice: once as-is, and once as its first two
                ' characters.
                Try
                    CultureId = _cultureId
                Catch
                    CultureId = StringTable.GetString58()
                End Try
            End Get
        End Property

        ' Public Sub Email()
        ' ----------------------------------------------------------------
        ' Email Read
        ' ----------------------------------------------------------------
        Public ReadOnly Property Email() As String
            Get
                Try
                    Email = _email
                Catch
                    Email = StringTable.GetString52()
                End Try
            End Get
        End Property

        ' Public Sub RoleId()
        ' ----------------------------------------------------------------
        ' Role Id Read
        ' ----------------------------------------------------------------
        Public ReadOnly Property RoleId() As String
            Get
                ' Sent with UserId as the second parameter of each permission query, so role-level
                ' rules returned by the stored procedures depend on this value.
                Try
                    'Return the Role identifier
                    RoleId = _roleId
                Catch
                    RoleId = StringTable.GetString52()
                End Try
            End Get
        End Property


        ' Public Sub DefaultVars()
        ' ----------------------------------------------------------------
        ' Default Vars Read
        ' ----------------------------------------------------------------
        Default Public ReadOnly Property DefaultVar(ByVal aVariable As String) As String
            Get
                'returns the default var
                Return _defaultVars.Item(aVariable).ToString
            End Get
        End Property

        ' Public Sub DefaultVars()
        ' ----------------------------------------------------------------
        ' Default Vars Read
        ' ----------------------------------------------------------------
        Public ReadOnly Property DefaultVars() As BaseCollection
            Get
                ' Returns the field itself, so a caller's additions or changes to the collection
                ' are seen by ReplaceVars and ParseDefaultVars. RefreshCustomContextVars relies on
                ' this when handed this collection.
                Return _defaultVars
            End Get
        End Property


        ' Public Sub ConnectionStrings()
        ' ----------------------------------------------------------------
        ' Default Connection String collection Read
        ' ----------------------------------------------------------------
        Public ReadOnly Property ConnectionStrings() As UserConnectionCollection
            Get
                ' SQLMeetConstrains uses this collection to open a connection for an object's
                ' ConnStringId when no DataManager is supplied.
                Return _connectionStrings
            End Get
        End Property

        ' Public Sub Reference()
        ' ----------------------------------------------------------------
        ' Reference Read
        ' ----------------------------------------------------------------
        Public ReadOnly Property Reference() As String
            Get
                'returns the reference
                Return _reference
            End Get
        End Property
        ' Public Sub SubReference()
        ' ----------------------------------------------------------------
        ' SubReference Read
        ' ----------------------------------------------------------------
        Public ReadOnly Property SubReference() As String
            Get
                'returns the SubReference
                Return _subReference
            End Get
        End Property

        ' Public Sub Mode()
        ' ----------------------------------------------------------------
        ' Mode Read
        ' ----------------------------------------------------------------
        Public ReadOnly Property Mode() As String
            Get
                'returns the mode
                Return _mode
            End Get
        End Property


        ' Public Sub ObjectSecurity()
        ' ----------------------------------------------------------------
        ' Object Security Read
        ' ----------------------------------------------------------------
        Public ReadOnly Property ObjectSecurity() As Objects.Security.UserObjectSecurityCollection
            Get
                ' Every object-level check (view, update, insert, delete, print, collection
                ' filters) goes through this property. The first such check for a user triggers
                ' LoadObjectSecurity under the shared object lock, and later checks read the
                ' cached collection.
                If Not _objectSecurityLoaded Then LoadObjectSecurity()
                Return _objectSecurity
            End Get
        End Property

        ' Public Sub Reload()
        ' ----------------------------------------------------------------
        ' Reload User Configuration
        ' ----------------------------------------------------------------
        Public Sub Reload()

            ' Only the object security cache is rebuilt here. The other nine categories keep
            ' whatever they loaded earlier.
            Try
                'Clear the common objects collection cache
                _objectSecurity.Clear()

                ' The collection is cleared first because the loader only replaces the names it
                ' receives. Without the clear, an object the database no longer returns would keep
                ' its old entry.
                LoadObjectSecurity()

            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString59(), LocalizedException.SeverityTypes.Error, Nothing)
            End Try

        End Sub

        ' Friend Function GetPropertySecurity()
        ' ----------------------------------------------------------------
        ' Property Security Read
        ' ----------------------------------------------------------------
        Friend Function GetPropertySecurity() As Objects.Security.UserObjectPropertySecurityCollection
            ' Used by CanViewProperty and CanEditProperty. The first call loads all property rules
            ' for the user and role in one query.
            If Not _propertySecurityLoaded Then LoadPropertySecurity()
            Return _propertySecurity
        End Function

        ' Friend Function GetProcessSecurity()
        ' ----------------------------------------------------------------
        ' Process Security Read
        ' ----------------------------------------------------------------
        Friend Function GetProcessSecurity() As Objects.Security.UserProcessSecurityCollection
            ' Used by CanRunProcess. Entries are keyed by object name plus process name.
            If Not _processSecurityLoaded Then LoadProcessSecurity()
            Return _processSecurity
        End Function

        ' Friend Function GetReportSecurity()
        ' ----------------------------------------------------------------
        ' Report Security Read
        ' ----------------------------------------------------------------
        Friend Function GetReportSecurity() As Objects.Security.UserReportSecurityCollection
            ' Used by CanPrintReport. A report missing from the collection is printable.
            If Not _reportSecurityLoaded Then LoadReportSecurity()
            Return _reportSecurity
        End Function

        ' Friend Function GetNodeSecurity()
        ' ----------------------------------------------------------------
        ' Menu Security Read
        ' ----------------------------------------------------------------
        Friend Function GetNodeSecurity() As UserNodeSecurityCollection
            ' The node collection is filled by LoadMenuSecurity, the only loader that sets
            ' _nodeSecurityLoaded.
            If Not _nodeSecurityLoaded Then LoadMenuSecurity()
            Return _nodeSecurity
        End Function

        ' Public Sub MasterTablesSecurity()
        ' ----------------------------------------------------------------
        ' Master tables Security Read
        ' ----------------------------------------------------------------
        Public ReadOnly Property MasterTablesSecurity() As UserMasterTableSecurityCollection
            Get
                ' Backs the five CanXxxMasterTable methods. A table with no entry is fully
                ' accessible.
                If Not _masterTablesSecurityLoaded Then LoadMasterTablesSecurity()
                Return _masterTablesSecurity
            End Get
        End Property

        ' Friend Function GetModuleSecurity()
        ' ----------------------------------------------------------------
        ' Module Security Read
        ' ----------------------------------------------------------------
        Friend Function GetModuleSecurity() As UserModuleSecurityCollection
            ' Backs CanViewModule and CanViewObjectModule. Entries may carry a view filter built
            ' by the module loader.
            If Not _moduleSecurityLoaded Then LoadModuleSecurity()
            Return _moduleSecurity
        End Function

        ' Friend Function GetFilterPropertySecurity()
        ' ----------------------------------------------------------------
        ' Filter Property Security Read
        ' ----------------------------------------------------------------
        Friend Function GetFilterPropertySecurity() As UserFilterPropertySecurityCollection
            ' Backs CanViewFilterProperty. Entries are keyed by search id, object name and
            ' property name together.
            If Not _filterPropertySecurityLoaded Then LoadFilterPropertySecurity()
            Return _filterPropertySecurity
        End Function

        ' Friend Function GetTemplateSecurity()
        ' ----------------------------------------------------------------
        ' Template Security Read
        ' ----------------------------------------------------------------
        Friend Function GetTemplateSecurity() As BaseCollection
            ' Backs CanViewTemplate. A failed load leaves the flag False, so the next call queries
            ' again.
            If Not _templateSecurityLoaded Then LoadTemplateSecurity()
            Return _templateSecurity
        End Function

        ' Friend Function GetPageSecurity()
        ' ----------------------------------------------------------------
        ' Page Security Read
        ' ----------------------------------------------------------------
        Friend Function GetPageSecurity() As UserPageSecurityCollection
            ' Backs CanViewPage.
            If Not _pageSecurityLoaded Then LoadPageSecurity()
            Return _pageSecurity
        End Function

#End Region

#Region "Methods"

        ' Public Sub ParseDefaultVars()
        ' ----------------------------------------------------------------
        ' Default Vars
        ' ----------------------------------------------------------------
        Public Function ParseDefaultVars(ByVal str As String) As String

            ' Starts from the input, so with no context variables only the five date/time tokens
            ' below can change the text.
            Dim lRetVal As String = str

            ' Unlike ReplaceVars, substituted values are inserted without doubling single quotes,
            ' and a variable missing from _defaultVars leaves its token untouched.
            Try

                'First check the context variables
                For Each lVar As KeyValuePair(Of String, Object) In _defaultVars
                    ' The token is the variable name wrapped in GetString60 and GetString61, the
                    ' same wrapping ReplaceVars and LoadCustomContextVars look for. A stored value
                    ' of Nothing makes ToString throw, which the Catch turns into returning the
                    ' original text.
                    lRetVal = Util.ReplaceStr(lRetVal, StringTable.GetString60() & lVar.Key & StringTable.GetString61(), lVar.Value.ToString)
                Next

                'Now check context variables
                lRetVal = Util.ReplaceStr(lRetVal, StringTable.GetString62(), Format(Now, StringTable.GetString63()))
                ' Each of these date/time tokens is replaced by the current time formatted with
                ' its paired pattern string. A token absent from the text leaves it unchanged.
                lRetVal = Util.ReplaceStr(lRetVal, StringTable.GetString64(), Format(Now, StringTable.GetString65()))
                lRetVal = Util.ReplaceStr(lRetVal, StringTable.GetString66(), Format(Now, StringTable.GetString67()))
                lRetVal = Util.ReplaceStr(lRetVal, StringTable.GetString68(), Format(Now, StringTable.GetString69()))
                lRetVal = Util.ReplaceStr(lRetVal, StringTable.GetString70(), Format(Now, StringTable.GetString71()))

                ' Reached only if every replacement succeeded. Partial substitutions are never
                ' returned, because the Catch returns the untouched argument.
                Return lRetVal

            Catch ex As Exception
                ' Any exception during substitution yields the input unchanged, so callers cannot
                ' tell a failure from text that simply had no tokens.
                Return str
            End Try

        End Function

        ' Public Sub ContextVarsToXML()
        ' ----------------------------------------------------------------
        ' Default Vars
        ' ----------------------------------------------------------------
        Public Function ContextVarsToXML() As String

            Dim lStringBuilder As New System.Text.StringBuilder
            ' The writer appends into lStringBuilder. The builder's text is only complete after
            ' the writer is closed below.
            Dim lXmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(lStringBuilder)

            Try

                'create xml element
                lXmlWriter.WriteStartElement(StringTable.GetString72())

                'First check the context variables
                For Each lVar As KeyValuePair(Of String, Object) In _defaultVars
                    'Write the row
                    lXmlWriter.WriteStartElement(StringTable.GetString73())
                    ' One child element per context variable, in the collection's enumeration
                    ' order. The variable name goes in the GetString74 attribute.
                    lXmlWriter.WriteAttributeString(StringTable.GetString74(), lVar.Key)
                    ' Dates are written with the GetString76 pattern under InvariantCulture, so
                    ' the XML is the same whatever the current thread culture. Other values use
                    ' their plain ToString, which for numbers follows the current culture.
                    If TypeOf (lVar.Value) Is Date Then
                        lXmlWriter.WriteAttributeString(StringTable.GetString75(), CDate(lVar.Value).ToString(StringTable.GetString76(), System.Globalization.CultureInfo.InvariantCulture))
                    Else
                        lXmlWriter.WriteAttributeString(StringTable.GetString75(), lVar.Value.ToString)
                    End If
                    lXmlWriter.WriteEndElement()
                Next

                'Close Context
                lXmlWriter.WriteEndElement()

                'Close 
                lXmlWriter.Flush()
                ' Closing flushes the remaining buffered output into the builder. Reading the
                ' builder before this could return truncated XML.
                lXmlWriter.Close()
                'Return xml
                Return lStringBuilder.ToString

            Catch ex As Exception
                ' On failure the exception text is returned in place of XML through the same
                ' String result, so a caller parsing the output would see a parse error rather
                ' than this exception.
                Return ex.Message
            Finally
                ' Runs after a successful Close as well. Disposing a writer that is already closed
                ' is allowed.
                lXmlWriter.Dispose()
            End Try

        End Function


        ' Public Function CanViewPage()
        ' ----------------------------------------------------------------
        ' Can view Page?
        ' ----------------------------------------------------------------
        Public Function CanViewPage(ByVal PageName As String) As Boolean

            ' Rules are opt-in. For example, a page name not returned by the page security query
            ' gives True, while a listed page returns its stored CanView flag.
            Try

                'If there is no security, user can view the page
                If Not GetPageSecurity().Contains(PageName) Then Return True

                'In other case check the security
                Return GetPageSecurity().Item(PageName).CanView

            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString77(), PageName)
            End Try

        End Function

        ' Public Function CanViewModule()
        ' ----------------------------------------------------------------
        ' Can view module?
        ' ----------------------------------------------------------------
        Public Function CanViewModule(ByVal ModuleName As String) As Boolean

            ' Same opt-in rule as pages. The stored module filter is ignored here; only
            ' CanViewObjectModule evaluates it.
            Try

                'If there is no security, user can view the module
                If Not GetModuleSecurity().Contains(ModuleName) Then Return True

                'In other case check the security
                Return GetModuleSecurity().Item(ModuleName).CanView

            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString78(), ModuleName)
            End Try

        End Function

        ' Public Function CanViewObjectModule()
        ' ----------------------------------------------------------------
        ' Can view module?
        ' ----------------------------------------------------------------
        Public Function CanViewObjectModule(ByVal ObjectSettings As Objects.Settings.IObjectSettings, ByVal ObjectWhere As String, ByVal ModuleName As String, ByVal lDm As DataManager) As Boolean

            ' Decides in three steps. An unlisted module gives True. A listed module with a blank
            ' filter returns its CanView flag. Otherwise the filter, after context variables are
            ' substituted, is tested against the record described by ObjectWhere, and CanView is
            ' not consulted.
            Try

                'If there is no security, user can view the module
                If Not GetModuleSecurity().Contains(ModuleName) Then Return True

                'In other case check the security
                Dim lModuleSecurity As UserModuleSecurity = GetModuleSecurity().Item(ModuleName)

                'If the smart filter does not exists, returns the configuration
                If Util.IsBlank(lModuleSecurity._viewFilter) Then Return lModuleSecurity._canView

                'In other case, check the smart filter
                Return SQLStatementMeetsConstraints(ReplaceVars(lModuleSecurity._viewFilter), ObjectSettings, ObjectWhere, lDm, Nothing)

            Catch ex As Exception
                ' Reports the object name, not the module name, in the error.
                Throw New LocalizedException(ex, StringTable.GetString79(), ObjectSettings.ObjectName)
            End Try

        End Function

        ' Public Function CanViewTemplate()
        ' ----------------------------------------------------------------
        ' Can view template?
        ' ----------------------------------------------------------------
        Public Function CanViewTemplate(ByVal TemplateId As String) As Boolean

            ' Templates are looked up through the collection's Keys because _templateSecurity is a
            ' plain BaseCollection. The stored value is cast to UserTemplateSecurity to read its
            ' flag.
            Try

                'If there is no security, user can view the template
                If Not GetTemplateSecurity().Keys.Contains(TemplateId) Then Return True

                'In other case check the security
                Return CType(GetTemplateSecurity().Item(TemplateId), UserTemplateSecurity)._canView

            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString79(), TemplateId)
            End Try

        End Function

        ''' <summary>
        ''' Not wrapped in Try, so loader or lookup errors reach the caller unwrapped. The lookup
        ''' key joins the three parts with GetString14 and must match the key the filter property
        ''' collection builds when entries are added.
        ''' </summary>
        Public Function CanViewFilterProperty(ByVal SearchId As String, ByVal ObjectName As String, ByVal PropertyName As String) As Boolean

            'If there is no security, user can view the property
            If Not GetFilterPropertySecurity().Contains(SearchId, ObjectName, PropertyName) Then Return True

            'In other case return security
            Return GetFilterPropertySecurity().Item(SearchId & StringTable.GetString14() & ObjectName & StringTable.GetString14() & PropertyName).CanView

        End Function

        ' Public Function CanUpdateObject()
        ' ----------------------------------------------------------------
        ' Can update OBJECT
        ' ----------------------------------------------------------------
        Public Function CanUpdateObject(ByVal ObjectSettings As Objects.Settings.IObjectSettings, ByVal ObjectWhere As String, ByVal lDm As DataManager) As Boolean

            ' For example, a listed object with update False returns False at once. With update
            ' True and a blank update filter it returns True. With a filter, the answer depends on
            ' whether the current record still satisfies that filter.
            Try

                'If there is no object security, user can update the object security
                If Not ObjectSecurity.Contains(ObjectSettings.ObjectName) Then Return True

                'In other case, returns the object security
                Dim lRetVal As Objects.Security.UserObjectSecurity = ObjectSecurity.Item(ObjectSettings.ObjectName)

                'If user can't update the object, return false
                If Not lRetVal._CanUpdate Then Return lRetVal._CanUpdate

                'If the smart filter does not exists, returns the global configuration
                If Util.IsBlank(lRetVal._updateSmartFilter) Then Return lRetVal._CanUpdate

                'In other case, check the smart filter
                Return SQLStatementMeetsConstraints(ReplaceVars(lRetVal._updateSmartFilter), ObjectSettings, ObjectWhere, lDm, Nothing)


            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString80(), ObjectSettings.ObjectName.ToUpper)
            End Try

        End Function

        ' Public Function CanInsertObject()
        ' ----------------------------------------------------------------
        ' Can Insert OBJECT
        ' ----------------------------------------------------------------
        Public Function CanInsertObject(ByVal ObjectSettings As Objects.Settings.IObjectSettings, ByVal ObjectWhere As String, ByVal lDm As DataManager, Optional ByVal dataSentence As String = Nothing) As Boolean

            ' dataSentence lets the caller supply the statement describing the new data. When it
            ' is given, SQLStatementMeetsConstraints applies the insert filter to that statement
            ' instead of to the object's table plus ObjectWhere.
            Try

                'If there is no object security, user can insert the object security
                If Not ObjectSecurity.Contains(ObjectSettings.ObjectName) Then Return True

                'In other case, returns the object security
                Dim lRetVal As Objects.Security.UserObjectSecurity = ObjectSecurity.Item(ObjectSettings.ObjectName)

                'If user can't insert the object, return false
                If Not lRetVal._CanInsert Then Return lRetVal._CanInsert

                'If the smart filter does not exists, returns the global configuration
                If Util.IsBlank(lRetVal._insertSmartFilter) Then Return lRetVal._CanInsert

                'In other case, check the smart filter
                Return SQLStatementMeetsConstraints(ReplaceVars(lRetVal._insertSmartFilter), ObjectSettings, ObjectWhere, lDm, dataSentence)

            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString81(), ObjectSettings.ObjectName)
            End Try

        End Function

        ' Public Function CanDeleteObject()
        ' ----------------------------------------------------------------
        ' Can Delete OBJECT
        ' ----------------------------------------------------------------
        Public Function CanDeleteObject(ByVal ObjectSettings As Objects.Settings.IObjectSettings, ByVal ObjectWhere As String, ByVal lDm As DataManager) As Boolean

            ' Same sequence as update: the flag vetoes, a blank filter accepts, and otherwise the
            ' delete filter decides for the specific record.
            Try

                'If there is no object security, user can delete the object security
                If Not ObjectSecurity.Contains(ObjectSettings.ObjectName) Then Return True

                'In other case, returns the object security
                Dim lRetVal As Objects.Security.UserObjectSecurity = ObjectSecurity.Item(ObjectSettings.ObjectName)

                'If user can't delete the object, return false
                If Not lRetVal._CanDelete Then Return lRetVal._CanDelete

                'If the smart filter does not exists, returns the global configuration
                If Util.IsBlank(lRetVal._deleteSmartFilter) Then Return lRetVal._CanDelete

                'In other case, check the smart filter
                Return SQLStatementMeetsConstraints(ReplaceVars(lRetVal._deleteSmartFilter), ObjectSettings, ObjectWhere, lDm, Nothing)

            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString82(), ObjectSettings.ObjectName)
            End Try

        End Function

        ' Public Function CanViewObject()
        ' ----------------------------------------------------------------
        ' Can view OBJECT
        ' ----------------------------------------------------------------
        Public Function CanViewObject(ByVal ObjectSettings As Objects.Settings.IObjectSettings, ByVal ObjectWhere As String, ByVal lDm As DataManager) As Boolean

            ' The object-level setting wins before any user rule. When ObjectSettings.CanView is
            ' False, the result is False even for objects absent from ObjectSecurity.
            Try

                'If user can't view the object return false
                If Not ObjectSettings.CanView Then Return False

                'If there is no object security, user can view the object
                If Not ObjectSecurity.Contains(ObjectSettings.ObjectName) Then Return True

                'In other case, returns the object security
                Dim lRetVal As Objects.Security.UserObjectSecurity = ObjectSecurity.Item(ObjectSettings.ObjectName)

                'If the smart filter does not exists, returns the global configuration
                If Util.IsBlank(lRetVal._viewSmartFilter) Then Return lRetVal._Visible

                'In other case, check the smart filter
                Return SQLStatementMeetsConstraints(ReplaceVars(lRetVal._viewSmartFilter), ObjectSettings, ObjectWhere, lDm, Nothing)

            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString79(), ObjectSettings.ObjectName)
            End Try

        End Function

        ' Public Function GetObjectViewFilterx()
        ' ----------------------------------------------------------------
        ' Returns the view filter
        ' ----------------------------------------------------------------
        Public Function GetObjectViewFilterx(ByVal SecurityObjectSettings As Objects.Settings.IObjectSettings) As String

            ' Three possible results. GetString52 means no restriction (object unlisted, or no
            ' collection filter). GetString83 is returned when the collection is hidden. Otherwise
            ' the collection filter is returned with context variables substituted.
            Try

                'If there is no object security, returns no filter
                If Not ObjectSecurity.Contains(SecurityObjectSettings.ObjectName) Then Return StringTable.GetString52()

                'In other case, returns the object security
                Dim lObjectSecurity As Objects.Security.UserObjectSecurity = ObjectSecurity.Item(SecurityObjectSettings.ObjectName)

                'If user can't view the collection
                If Not lObjectSecurity._CollectionVisible Then Return StringTable.GetString83()

                'If there is no view filter, returns no filter
                If Util.IsBlank(lObjectSecurity._collectionViewSmartFilter) Then Return StringTable.GetString52()

                'In other case, returns the view filter
                Return ReplaceVars(lObjectSecurity._collectionViewSmartFilter)

            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString84(), SecurityObjectSettings.ObjectName)
            End Try

        End Function

        ' Public Function CanViewCollection()
        ' ----------------------------------------------------------------
        ' Can view Collection
        ' ----------------------------------------------------------------
        Public Function CanViewCollection(ByVal ObjectName As String) As Boolean

            ' Only the collection visibility flag is used. Any collection filter is ignored here
            ' and is applied through GetObjectViewFilterx or GetCollectionVisibleFilter.
            Try

                'If there is no object security, user can see the object security
                If Not ObjectSecurity.Contains(ObjectName) Then Return True

                'In other case, returns the object security
                Dim lRetVal As Objects.Security.UserObjectSecurity = ObjectSecurity.Item(ObjectName)

                'Returns the global configuration
                Return lRetVal._CollectionVisible


            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString85() & ObjectName.ToUpper, LocalizedException.SeverityTypes.Error, Nothing)
            End Try

        End Function

        ' Public Function CanPrintObject()
        ' ----------------------------------------------------------------
        ' Can Print OBJECT
        ' ----------------------------------------------------------------
        Public Function CanPrintObject(ByVal ObjectSettings As Objects.Settings.IObjectSettings) As Boolean

            ' Print permission has no filter, so the stored flag is the whole answer for listed
            ' objects.
            Try

                'If there is no object security, user can print the object
                If Not ObjectSecurity.Contains(ObjectSettings.ObjectName) Then Return True

                'In other case, returns the object security
                Return Me.ObjectSecurity.Item(ObjectSettings.ObjectName)._Printable

            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString86(), ObjectSettings.ObjectName)
            End Try

        End Function

        ' Public Function CanViewMasterTable()
        ' ----------------------------------------------------------------
        ' Can view Master table
        ' ----------------------------------------------------------------
        Public Function CanViewMasterTable(ByVal TableName As String) As Boolean

            ' Master table rules carry no filters. Each CanXxxMasterTable method returns True for
            ' unlisted tables and the matching stored flag otherwise.
            Try

                'If there is no object security, user can see the table
                If Not MasterTablesSecurity.Contains(TableName) Then Return True

                'In other case, returns the table security
                Dim lRetVal As UserMasterTableSecurity = MasterTablesSecurity.Item(TableName)

                'If the view filter does not exists, returns the global configuration
                Return lRetVal.CanView

            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString87(), TableName.ToUpper)
            End Try

        End Function

        ' Public Function CanEditMasterTable()
        ' ----------------------------------------------------------------
        ' Can Edid Master table
        ' ----------------------------------------------------------------
        Public Function CanEditMasterTable(ByVal TableName As String) As Boolean

            ' Editing maps to the entry's CanUpdate flag, which the loader reads from the
            ' GetString142 column rather than the update column used for objects.
            Try

                'If there is no object security, user can edit the table
                If Not MasterTablesSecurity.Contains(TableName) Then Return True

                'In other case, returns the table security
                Dim lRetVal As UserMasterTableSecurity = MasterTablesSecurity.Item(TableName)

                'If the view filter does not exists, returns the global configuration
                Return lRetVal.CanUpdate

            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString88(), TableName.ToUpper)
            End Try

        End Function

        ' Public Function CanInsertMasterTable()
        ' ----------------------------------------------------------------
        ' Can Insert Master table
        ' ----------------------------------------------------------------
        Public Function CanInsertMasterTable(ByVal TableName As String) As Boolean

            ' Returns the stored insert flag for listed tables.
            Try

                'If there is no object security, user can insert the table
                If Not MasterTablesSecurity.Contains(TableName) Then Return True

                'In other case, returns the table security
                Dim lRetVal As UserMasterTableSecurity = MasterTablesSecurity.Item(TableName)

                'If the view filter does not exists, returns the global configuration
                Return lRetVal.CanInsert

            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString89(), TableName.ToUpper)
            End Try

        End Function

        ' Public Function CanDeleteMasterTable()
        ' ----------------------------------------------------------------
        ' Can Delete Master table
        ' ----------------------------------------------------------------
        Public Function CanDeleteMasterTable(ByVal TableName As String) As Boolean

            ' Returns the stored delete flag for listed tables.
            Try

                'If there is no object security, user can delete the table
                If Not MasterTablesSecurity.Contains(TableName) Then Return True

                'In other case, returns the table security
                Dim lRetVal As UserMasterTableSecurity = MasterTablesSecurity.Item(TableName)

                'If the view filter does not exists, returns the global configuration
                Return lRetVal.CanDelete

            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString90(), TableName.ToUpper)
            End Try

        End Function

        ' Public Function CanPrintMasterTable()
        ' ----------------------------------------------------------------
        ' Can Print Master table
        ' ----------------------------------------------------------------
        Public Function CanPrintMasterTable(ByVal TableName As String) As Boolean

            ' Returns the stored print flag for listed tables.
            Try

                'If there is no object security, user can print the table
                If Not MasterTablesSecurity.Contains(TableName) Then Return True

                'In other case, returns the table security
                Dim lRetVal As UserMasterTableSecurity = MasterTablesSecurity.Item(TableName)

                'If the view filter does not exists, returns the global configuration
                Return lRetVal.CanPrint

            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString91(), TableName.ToUpper)
            End Try

        End Function

        ' Public Function GetCollectionVisibleFilter()
        ' ----------------------------------------------------------------
        ' Returns the filter which all the objects of a determinated type are visibles
        ' ----------------------------------------------------------------
        Public Function GetCollectionVisibleFilter(ByVal ChildObjectName As String) As String

            ' Differs from GetObjectViewFilterx only in skipping the blank-filter check. A blank
            ' collection filter passes through ReplaceVars, which returns it unchanged because it
            ' holds no token.
            Try

                'If there is no object security, returns no filter
                If Not ObjectSecurity.Contains(ChildObjectName) Then Return StringTable.GetString52()

                'In other case, returns the object security
                Dim lRetVal As Objects.Security.UserObjectSecurity = ObjectSecurity.Item(ChildObjectName)

                'If user can't view the collection
                If Not lRetVal._CollectionVisible Then Return StringTable.GetString83()

                'In other case, returns the global configuration
                Return ReplaceVars(lRetVal._collectionViewSmartFilter)


            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString92(), ChildObjectName.ToUpper)
            End Try

        End Function

        ' Public Function CanViewProperty()
        ' ----------------------------------------------------------------
        ' Can view Property
        ' ----------------------------------------------------------------
        Public Function CanViewProperty(ByVal objectName As String, ByVal PropertyName As String) As Boolean

            'If there is no object security, user can see the property
            If Not GetPropertySecurity().Contains(objectName, PropertyName) Then Return True

            'In other case, returns the property security
            Return Me.GetPropertySecurity().GetProperty(objectName, PropertyName)._canView

        End Function

        ' Public Function CanEditProperty()
        ' ----------------------------------------------------------------
        ' Can edit Property
        ' ----------------------------------------------------------------
        Public Function CanEditProperty(ByVal objectName As String, ByVal PropertyName As String) As Boolean

            'If there is no object security, user can edit the property
            If Not GetPropertySecurity().Contains(objectName, PropertyName) Then Return True

            'In other case, returns the property security
            Return Me.GetPropertySecurity().GetProperty(objectName, PropertyName)._canUpdate

        End Function

        ' Public Function CanRunProcess()
        ' ----------------------------------------------------------------
        ' Can run process
        ' ----------------------------------------------------------------
        Public Function CanRunProcess(ByVal ObjectSettings As Objects.Settings.IObjectSettings, ByVal ProcessName As String) As Boolean

            'If there is no object security, user can run the process
            If Not GetProcessSecurity().Contains(ObjectSettings.ObjectName, ProcessName) Then Return True

            'In other case, returns the process security
            Return Me.GetProcessSecurity().GetProcess(ObjectSettings.ObjectName, ProcessName)._isAllowed

        End Function

        ' Public Function CanPrintReport()
        ' ----------------------------------------------------------------
        ' Can print report
        ' ----------------------------------------------------------------
        Public Function CanPrintReport(ByVal ReportName As String) As Boolean


            'If there is no report security, user can print the report
            If Not GetReportSecurity().Contains(ReportName) Then Return True

            'In other case, returns the report security
            Return Me.GetReportSecurity().GetReport(ReportName)._canPrint


        End Function

        ' Public Function SetSecurity()
        ' ----------------------------------------------------------------
        ' Set security
        ' ----------------------------------------------------------------
        Public Function SetSecurity(ByVal SecurityType As String, ByVal SecurityKey As String, ByVal SecurityKey2 As String, ByVal SecurityItem As String, ByVal SecurityItemValue As String, ByVal SecurityId As String, ByVal SecurityKey3 As String) As Boolean

            ' Writes one security setting through a stored procedure. The in-memory collections of
            ' this instance are not touched, so the cached answers stay as they were until a
            ' reload.
            Dim lDm As DataManager = Nothing
            Dim lParameters As New BaseCollection

            Try

                'Only administrator and no locked
                If Not Me.IsAdministrator Or Me.IsLocked Then Throw New LocalizedException(StringTable.GetString93(), LocalizedException.SeverityTypes.Error, Nothing)

                ' Opened from the GetString1 identifier with the (String, Boolean, Nothing)
                ' constructor, not from _connectionString and _dbType like the loaders.
                lDm = New DataManager(StringTable.GetString1(), False, Nothing)

                lParameters.Add(StringTable.GetString94(), SecurityType)
                lParameters.Add(StringTable.GetString95(), SecurityKey)
                ' Blank second and third keys are sent as the GetString52 value, so the procedure
                ' always receives a value for both parameters.
                lParameters.Add(StringTable.GetString96(), IIf(Util.IsBlank(SecurityKey2), StringTable.GetString52(), SecurityKey2))
                lParameters.Add(StringTable.GetString97(), IIf(Util.IsBlank(SecurityKey3), StringTable.GetString52(), SecurityKey3))
                lParameters.Add(StringTable.GetString98(), SecurityItem)
                ' The item value arrives as text and is converted here. Text CBool cannot parse
                ' throws, and the Catch reports it as the GetString102 error.
                lParameters.Add(StringTable.GetString99(), CBool(SecurityItemValue))
                lParameters.Add(StringTable.GetString100(), SecurityId)

                ' A False result means the DataManager caught the failure itself. Its
                ' LastException is rethrown so the Catch can wrap it with the procedure context.
                If lDm.ExecuteStored(StringTable.GetString101(), lParameters) Then

                    Return True

                Else

                    Throw lDm.LastException

                End If

            Catch ex As Exception
                ' Every failure, including the permission refusal above, is rewrapped as a
                ' GetString102 LocalizedException with the original as its inner exception.
                Throw New LocalizedException(ex, StringTable.GetString102(), LocalizedException.SeverityTypes.Error, Nothing)

            Finally

                ' Runs on success and on failure, so the connection opened for this call is closed
                ' in both cases.
                If Not lDm Is Nothing Then lDm.Close()

            End Try

        End Function

#End Region

#Region "Load Security"

        ' Private Sub LoadObjectSecurity()
        ' ----------------------------------------------------------------
        ' Load Object security info from table  
        ' ----------------------------------------------------------------
        Private Sub LoadObjectSecurity()
            ' Loads object permissions from one stored procedure that returns three tables,
            ' applied in order. The first table's rows are stored as they are. The second table's
            ' rows are merged per object across the rules returned for the user and role. The
            ' third table's rows are stored last. Because each stored entry replaces an existing
            ' one with the same name, the third table overrides the second, which overrides the
            ' first.
            SyncLock _objectLock

                Dim lDM As DataManager = Nothing
                Dim lParameters As New BaseCollection
                Dim lData As New System.Data.DataSet

                Try

                    ' Opens a new connection for this load only. The Finally block closes it on
                    ' every exit path.
                    lDM = New DataManager(_connectionString, _dbType, 0)

                    'Load the properties flaged as system
                    lParameters.Add(StringTable.GetString103(), UserId.ToString)
                    ' Both parameters come from fields filled by Load, so calling this before Load
                    ' has run sends Nothing-based values or throws.
                    lParameters.Add(StringTable.GetString16(), RoleId.ToString)
                    ' A False result means the procedure failed. Control then falls to the Throw
                    ' after this block, because the success path leaves through Exit Sub.
                    If lDM.ExecuteStoredResult(StringTable.GetString104(), lParameters, lData, StringTable.GetString105()) Then

                        ' Each row of this table becomes an entry with its own flags and filters,
                        ' one column per permission, without merging.
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString106()).Rows
                            LoadObjectSecurity(lRow.Item(StringTable.GetString107()).ToString,
                                    CBool(lRow.Item(StringTable.GetString108())),
                                    lRow.Item(StringTable.GetString109()).ToString,
                                    CBool(lRow.Item(StringTable.GetString110()).ToString),
                                    lRow.Item(StringTable.GetString111()).ToString,
                                    CBool(lRow.Item(StringTable.GetString112())),
                                    lRow.Item(StringTable.GetString113()).ToString,
                                    CBool(lRow.Item(StringTable.GetString114())),
                                    lRow.Item(StringTable.GetString115()).ToString,
                                    CBool(lRow.Item(StringTable.GetString116())),
                                    lRow.Item(StringTable.GetString117()).ToString,
                                    CBool(lRow.Item(StringTable.GetString118())))
                        Next

                        ' Accumulators for the object currently being merged. For each permission
                        ' there is a granted flag, a combined filter, and a done flag that stops
                        ' further merging once an unfiltered grant is seen.
                        Dim lLastObjectName As String = StringTable.GetString52()
                        Dim lObjectViewDone As Boolean = False
                        Dim lLastRoleViewSmartFilter As String = StringTable.GetString52()
                        Dim lRoleViewDone As Boolean = False

                        Dim lObjectUpdateDone As Boolean = False
                        Dim lLastRoleUpdateSmartFilter As String = StringTable.GetString52()
                        Dim lRoleUpdateDone As Boolean = False

                        Dim lObjectInsertDone As Boolean = False
                        Dim lLastRoleInsertSmartFilter As String = StringTable.GetString52()
                        Dim lRoleInsertDone As Boolean = False

                        Dim lObjectDeleteDone As Boolean = False
                        Dim lLastRoleDeleteSmartFilter As String = StringTable.GetString52()
                        Dim lRoleDeleteDone As Boolean = False

                        Dim lObjectCollectionViewDone As Boolean = False
                        Dim lLastRoleCollectionSmartFilter As String = StringTable.GetString52()
                        Dim lRoleCollectionViewDone As Boolean = False

                        Dim lLastRoleViewCollection As Boolean = False
                        Dim lObjectDone As Boolean = False

                        ' Rows are grouped by comparing each object name with the previous row's.
                        ' The merge is therefore only correct if rows for one object arrive
                        ' together. If an object's rows were split, the later group would replace
                        ' the earlier one instead of merging with it.
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString119()).Rows

                            'Check if there is another object
                            If lLastObjectName <> StringTable.GetString52() AndAlso lLastObjectName <> lRow.Item(StringTable.GetString107()).ToString Then

                                'Add the security for the last object
                                LoadObjectSecurity(lLastObjectName,
                                                        lObjectCollectionViewDone,
                                                        lLastRoleCollectionSmartFilter,
                                                        lObjectViewDone,
                                                        lLastRoleViewSmartFilter,
                                                        lObjectUpdateDone,
                                                        lLastRoleUpdateSmartFilter,
                                                        lObjectDeleteDone,
                                                        lLastRoleDeleteSmartFilter,
                                                        lObjectInsertDone,
                                                        lLastRoleInsertSmartFilter,
                                                        lLastRoleViewCollection)

                                'reset the settings for the next object
                                lObjectViewDone = False
                                ' Every accumulator is reset here so no permission or filter leaks
                                ' from the previous object into the next.
                                lLastRoleViewSmartFilter = StringTable.GetString52()
                                lRoleViewDone = False
                                lObjectUpdateDone = False
                                lLastRoleUpdateSmartFilter = StringTable.GetString52()
                                lRoleUpdateDone = False
                                lObjectInsertDone = False
                                lLastRoleInsertSmartFilter = StringTable.GetString52()
                                lRoleInsertDone = False
                                lObjectDeleteDone = False
                                lLastRoleDeleteSmartFilter = StringTable.GetString52()
                                lRoleDeleteDone = False
                                lObjectCollectionViewDone = False
                                lLastRoleCollectionSmartFilter = StringTable.GetString52()
                                lRoleCollectionViewDone = False
                                lLastRoleViewCollection = False
                                lObjectDone = False

                            End If

                            'Look for the permissions
                            If Not lRoleViewDone Then

                                ' Merge rule, shown for view. Suppose rows for one object grant
                                ' view with filter F1, then with filter F2. The combined filter
                                ' becomes GetString121&F1&GetString122, then GetString120, then
                                ' GetString121&F2&GetString122. A later row granting view with a
                                ' blank filter clears the filter and sets done, so later rows are
                                ' ignored. Rows that deny view change nothing. If no row grants
                                ' view, the flag stays False.
                                If CBool(lRow.Item(StringTable.GetString110())) AndAlso Util.IsBlank(lRow.Item(StringTable.GetString111()).ToString) Then

                                    lObjectViewDone = True
                                    lLastRoleViewSmartFilter = StringTable.GetString52()
                                    lRoleViewDone = True

                                ElseIf CBool(lRow.Item(StringTable.GetString110())) Then

                                    ' The separator goes in only between parts, so one filtered
                                    ' grant produces a single wrapped condition with no leading
                                    ' separator.
                                    If Not Util.IsBlank(lLastRoleViewSmartFilter) Then lLastRoleViewSmartFilter &= StringTable.GetString120()
                                    lLastRoleViewSmartFilter &= StringTable.GetString121() & lRow.Item(StringTable.GetString111()).ToString & StringTable.GetString122()
                                    lObjectViewDone = True

                                End If

                            End If

                            ' Update permission merges by the same rule as view, using the update
                            ' flag and filter columns.
                            If Not lRoleUpdateDone Then

                                If CBool(lRow.Item(StringTable.GetString112())) AndAlso Util.IsBlank(lRow.Item(StringTable.GetString113()).ToString) Then

                                    lObjectUpdateDone = True
                                    lLastRoleUpdateSmartFilter = StringTable.GetString52()
                                    lRoleUpdateDone = True

                                ElseIf CBool(lRow.Item(StringTable.GetString112())) Then

                                    If Not Util.IsBlank(lLastRoleUpdateSmartFilter) Then lLastRoleUpdateSmartFilter &= StringTable.GetString120()
                                    lLastRoleUpdateSmartFilter &= StringTable.GetString121() & lRow.Item(StringTable.GetString113()).ToString & StringTable.GetString122()
                                    lObjectUpdateDone = True

                                End If

                            End If

                            ' Insert permission merges by the same rule, using the insert columns.
                            If Not lRoleInsertDone Then

                                If CBool(lRow.Item(StringTable.GetString116())) AndAlso Util.IsBlank(lRow.Item(StringTable.GetString117()).ToString) Then

                                    lObjectInsertDone = True
                                    lLastRoleInsertSmartFilter = StringTable.GetString52()
                                    lRoleInsertDone = True

                                ElseIf CBool(lRow.Item(StringTable.GetString116())) Then

                                    If Not Util.IsBlank(lLastRoleInsertSmartFilter) Then lLastRoleInsertSmartFilter &= StringTable.GetString120()
                                    lLastRoleInsertSmartFilter &= StringTable.GetString121() & lRow.Item(StringTable.GetString117()).ToString & StringTable.GetString122()
                                    lObjectInsertDone = True

                                End If

                            End If

                            ' Delete permission merges by the same rule, using the delete columns.
                            If Not lRoleDeleteDone Then

                                If CBool(lRow.Item(StringTable.GetString114())) AndAlso Util.IsBlank(lRow.Item(StringTable.GetString115()).ToString) Then

                                    lObjectDeleteDone = True
                                    lLastRoleDeleteSmartFilter = StringTable.GetString52()
                                    lRoleDeleteDone = True

                                ElseIf CBool(lRow.Item(StringTable.GetString114())) Then

                                    If Not Util.IsBlank(lLastRoleDeleteSmartFilter) Then lLastRoleDeleteSmartFilter &= StringTable.GetString120()
                                    lLastRoleDeleteSmartFilter &= StringTable.GetString121() & lRow.Item(StringTable.GetString115()).ToString & StringTable.GetString122()
                                    lObjectDeleteDone = True

                                End If

                            End If

                            ' Collection visibility merges by the same rule, using the collection
                            ' flag and filter columns.
                            If Not lRoleCollectionViewDone Then

                                If CBool(lRow.Item(StringTable.GetString108())) AndAlso Util.IsBlank(lRow.Item(StringTable.GetString109()).ToString) Then

                                    lObjectCollectionViewDone = True
                                    lLastRoleCollectionSmartFilter = StringTable.GetString52()
                                    lRoleCollectionViewDone = True

                                ElseIf CBool(lRow.Item(StringTable.GetString108())) Then

                                    If Not Util.IsBlank(lLastRoleCollectionSmartFilter) Then lLastRoleCollectionSmartFilter &= StringTable.GetString120()
                                    lLastRoleCollectionSmartFilter &= StringTable.GetString121() & lRow.Item(StringTable.GetString109()).ToString & StringTable.GetString122()
                                    lObjectCollectionViewDone = True

                                End If

                            End If

                            ' Print has no filter, so the first row granting it decides, and the
                            ' object's print flag stays True.
                            If Not lObjectDone AndAlso CBool(lRow.Item(StringTable.GetString118())) Then

                                lLastRoleViewCollection = True
                                lObjectDone = True

                            End If

                            'ok, save it for the next loop
                            lLastObjectName = lRow.Item(StringTable.GetString107()).ToString

                        Next

                        'Check last object                       
                        If lLastObjectName <> StringTable.GetString52() Then
                            ' The loop only stores an object when the next name differs, so the
                            ' final object must be stored here. An empty second table leaves the
                            ' name at GetString52 and stores nothing.
                            LoadObjectSecurity(lLastObjectName,
                                    lObjectCollectionViewDone,
                                    lLastRoleCollectionSmartFilter,
                                    lObjectViewDone,
                                    lLastRoleViewSmartFilter,
                                    lObjectUpdateDone,
                                    lLastRoleUpdateSmartFilter,
                                    lObjectDeleteDone,
                                    lLastRoleDeleteSmartFilter,
                                    lObjectInsertDone,
                                    lLastRoleInsertSmartFilter,
                                    lLastRoleViewCollection)
                        End If

                        'Load the properties flaged as system
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString123()).Rows
                            ' Stored after the merged entries, so any object also present here
                            ' ends with exactly this row's settings.
                            LoadObjectSecurity(lRow.Item(StringTable.GetString107()).ToString,
                                    CBool(lRow.Item(StringTable.GetString108())),
                                    lRow.Item(StringTable.GetString109()).ToString,
                                    CBool(lRow.Item(StringTable.GetString110()).ToString),
                                    lRow.Item(StringTable.GetString111()).ToString,
                                    CBool(lRow.Item(StringTable.GetString112())),
                                    lRow.Item(StringTable.GetString113()).ToString,
                                    CBool(lRow.Item(StringTable.GetString114())),
                                    lRow.Item(StringTable.GetString115()).ToString,
                                    CBool(lRow.Item(StringTable.GetString116())),
                                    lRow.Item(StringTable.GetString117()).ToString,
                                    CBool(lRow.Item(StringTable.GetString118())))
                        Next

                        'Checks
                        _objectSecurityLoaded = True

                        ' Leaves before the Throw below. The Finally block still disposes the
                        ' dataset and closes the connection.
                        Exit Sub

                    End If

                    ' Reached only when ExecuteStoredResult returned False, carrying the
                    ' DataManager's recorded error up to the Catch.
                    Throw lDM.LastException

                Catch lEx As Exception
                    ' Unlike the other loaders, which raise LocalizedException, object security
                    ' failures surface as System.Data.DataException with the original as
                    ' InnerException.
                    Throw New System.Data.DataException(StringTable.GetString124(), lEx)
                Finally

                    ' Runs on every path, so the dataset is released even when row conversion such
                    ' as CBool on a bad value throws mid-loop.
                    lData.Dispose()

                    'close de connection
                    If lDM IsNot Nothing Then lDM.Close()

                End Try

            End SyncLock
        End Sub

        ' Private Sub LoadObjectSecurity()
        ' ----------------------------------------------------------------
        ' Load Object security info from table  
        ' ----------------------------------------------------------------
        Private Sub LoadObjectSecurity(ByVal ObjectName As String,
                                       ByVal CanViewCollection As Boolean, ByVal CollectionViewSmartFilter As String,
                                       ByVal CanView As Boolean, ByVal ViewSmartFilter As String,
                                       ByVal CanUpdate As Boolean, ByVal UpdateSmartFilter As String,
                                       ByVal CanDelete As Boolean, ByVal DeleteSmartFilter As String,
                                       ByVal CanInsert As Boolean, ByVal InsertSmartFilter As String,
                                       ByVal CanPrint As Boolean)

            ' Builds one entry from already merged values. Removing a same-named entry before
            ' adding is what lets later tables and Reload overwrite earlier settings without a
            ' duplicate-key conflict.
            Dim lObjectItem As New Objects.Security.UserObjectSecurity

            'Generates the object
            lObjectItem._objectName = ObjectName
            lObjectItem._CanDelete = CanDelete
            lObjectItem._CanUpdate = CanUpdate
            lObjectItem._Visible = CanView
            lObjectItem._CanInsert = CanInsert
            lObjectItem._Printable = CanPrint
            lObjectItem._CollectionVisible = CanViewCollection

            lObjectItem._deleteSmartFilter = DeleteSmartFilter
            lObjectItem._updateSmartFilter = UpdateSmartFilter
            lObjectItem._viewSmartFilter = ViewSmartFilter
            lObjectItem._insertSmartFilter = InsertSmartFilter
            lObjectItem._collectionViewSmartFilter = CollectionViewSmartFilter

            'If exists remove it
            If _objectSecurity.Contains(ObjectName) Then _objectSecurity.Remove(ObjectName)

            'Add the element
            _objectSecurity.Add(lObjectItem)

        End Sub

        ' Private Sub LoadPropertySecurity()
        ' ----------------------------------------------------------------
        ' Load property security info from table  
        ' ----------------------------------------------------------------
        Private Sub LoadPropertySecurity()

            ' Property permissions follow the same three-table order as objects. The merge key is
            ' object name plus property name, and there are no filters: a property is viewable or
            ' editable if any merged row grants it.
            SyncLock _propertyLock

                Dim lDM As DataManager = Nothing
                Dim lParameters As New BaseCollection
                Dim lData As New System.Data.DataSet

                Try

                    lDM = New DataManager(_connectionString, _dbType, 0)

                    'Load the properties flaged as system
                    lParameters.Add(StringTable.GetString103(), UserId.ToString)
                    lParameters.Add(StringTable.GetString16(), RoleId.ToString)
                    If lDM.ExecuteStoredResult(StringTable.GetString125(), lParameters, lData, StringTable.GetString126()) Then

                        ' Stored unmerged, one entry per object and property pair.
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString127()).Rows
                            LoadPropertySecurity(lRow.Item(StringTable.GetString107()).ToString,
                                                 lRow.Item(StringTable.GetString128()).ToString,
                                                 CBool(lRow.Item(StringTable.GetString110())),
                                                 CBool(lRow.Item(StringTable.GetString112())))
                        Next

                        Dim lLastObjectName As String = StringTable.GetString52()
                        Dim lLastPropertyName As String = StringTable.GetString52()
                        Dim lLastRoleCanViewObject As Boolean = False
                        Dim lLastRoleCanUpdateObject As Boolean = False

                        ' A new group starts when either the object or the property name changes.
                        ' Rows must arrive sorted by both names for each pair to merge once.
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString119()).Rows

                            'Check if there is another object
                            If (lLastObjectName <> StringTable.GetString52() AndAlso lLastObjectName <> lRow.Item(StringTable.GetString107()).ToString) OrElse (lLastPropertyName <> StringTable.GetString52() AndAlso lLastPropertyName <> lRow.Item(StringTable.GetString128()).ToString) Then

                                'Add the security for the last object
                                LoadPropertySecurity(lLastObjectName,
                                                        lLastPropertyName,
                                                        lLastRoleCanViewObject,
                                                        lLastRoleCanUpdateObject)

                                'reset the settings for the next object
                                lLastRoleCanViewObject = False
                                ' Both flags are reset only after the previous pair has been
                                ' stored with its final values.
                                lLastRoleCanUpdateObject = False

                            End If

                            'Look for the permissions
                            lLastRoleCanViewObject = CBool(IIf(lLastRoleCanViewObject, lLastRoleCanViewObject, CBool(lRow.Item(StringTable.GetString110()))))
                            ' IIf keeps True once set. For example, rows with view False, True,
                            ' False for the same pair give True after the second row, and it stays
                            ' True.
                            lLastRoleCanUpdateObject = CBool(IIf(lLastRoleCanUpdateObject, lLastRoleCanUpdateObject, CBool(lRow.Item(StringTable.GetString112()))))

                            'ok, save it for the next loop
                            lLastPropertyName = lRow.Item(StringTable.GetString128()).ToString
                            lLastObjectName = lRow.Item(StringTable.GetString107()).ToString

                        Next

                        'Check last object                       
                        If lLastPropertyName <> StringTable.GetString52() Then
                            ' Stores the final pair, which the loop cannot store because no
                            ' following row signals a change.
                            LoadPropertySecurity(lLastObjectName,
                                                 lLastPropertyName,
                                                 lLastRoleCanViewObject,
                                                 lLastRoleCanUpdateObject)
                        End If

                        'Load the properties flaged as system
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString123()).Rows
                            ' Stored last, so these rows take precedence over merged values for
                            ' the same pair.
                            LoadPropertySecurity(lRow.Item(StringTable.GetString107()).ToString,
                                                 lRow.Item(StringTable.GetString128()).ToString,
                                                 CBool(lRow.Item(StringTable.GetString110())),
                                                 CBool(lRow.Item(StringTable.GetString112())))
                        Next

                        'checks
                        _propertySecurityLoaded = True

                        ' The property flag is set just before this exit, after all three tables
                        ' are applied.
                        Exit Sub

                    End If


                    Throw lDM.LastException

                Catch lEx As Exception
                    ' Failures are rewrapped with message GetString129. The loaded flag stays
                    ' False, so the next GetPropertySecurity call retries.
                    Throw New LocalizedException(lEx, StringTable.GetString129(), LocalizedException.SeverityTypes.Error, Nothing)
                Finally

                    lData.Dispose()

                    'close de connection
                    If lDM IsNot Nothing Then lDM.Close()

                End Try

            End SyncLock
        End Sub

        ' Private Sub LoadPropertySecurity()
        ' ----------------------------------------------------------------
        ' Load property security info from table  
        ' ----------------------------------------------------------------
        Private Sub LoadPropertySecurity(ByVal ObjectName As String, ByVal PropertyName As String, ByVal CanView As Boolean, ByVal CanUpdate As Boolean)

            ' The Remove and Add pair on the object and property key lets a later table replace an
            ' earlier entry for the same pair.
            Dim lDatasecurityItem As New Objects.Security.UserObjectPropertySecurity

            'Generates the object
            lDatasecurityItem._objectName = ObjectName
            lDatasecurityItem._propertyName = PropertyName
            lDatasecurityItem._canView = CanView
            lDatasecurityItem._canUpdate = CanUpdate

            'If exists remove it
            If _propertySecurity.Contains(ObjectName, PropertyName) Then _propertySecurity.Remove(ObjectName, PropertyName)

            'Add the element
            _propertySecurity.Add(lDatasecurityItem)

        End Sub

        ' Private Sub LoadProcessSecurity()
        ' ----------------------------------------------------------------
        ' Load process security info from table  
        ' ----------------------------------------------------------------
        Private Sub LoadProcessSecurity()

            ' Process permissions: three tables keyed by object name plus process name. The second
            ' table merges filters with the same rule as object view permissions.
            SyncLock _processLock

                Dim lDM As DataManager = Nothing
                Dim lParameters As New BaseCollection
                Dim lData As New System.Data.DataSet

                Try

                    lDM = New DataManager(_connectionString, _dbType, 0)

                    'Load the properties flaged as system
                    lParameters.Add(StringTable.GetString103(), UserId.ToString)
                    lParameters.Add(StringTable.GetString16(), RoleId.ToString)
                    If lDM.ExecuteStoredResult(StringTable.GetString130(), lParameters, lData, StringTable.GetString126()) Then

                        ' Each row is stored unmerged with its own run flag and filter.
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString127()).Rows
                            LoadProcessSecurity(lRow.Item(StringTable.GetString107()).ToString,
                                                lRow.Item(StringTable.GetString131()).ToString,
                                                CBool(lRow.Item(StringTable.GetString110())),
                                                lRow.Item(StringTable.GetString111()).ToString)
                        Next

                        Dim lLastObjectName As String = StringTable.GetString52()
                        Dim lLastProcessName As String = StringTable.GetString52()
                        Dim lLastRoleCanRun As Boolean = False
                        Dim lLastRoleSmartFilter As String = StringTable.GetString52()
                        Dim lRoleDone As Boolean = False

                        ' A change in either the object or the process name closes the current
                        ' group, so rows must be ordered by both.
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString119()).Rows

                            'Check if there is another process
                            If (lLastObjectName <> StringTable.GetString52() AndAlso lLastObjectName <> lRow.Item(StringTable.GetString107()).ToString) OrElse (lLastProcessName <> StringTable.GetString52() AndAlso lLastProcessName <> lRow.Item(StringTable.GetString131()).ToString) Then

                                'Add the security for the last process
                                LoadProcessSecurity(lLastObjectName, lLastProcessName, lLastRoleCanRun, lLastRoleSmartFilter)

                                'reset the settings for the next process
                                lLastRoleCanRun = False
                                ' The filter and done flag reset together so the next process
                                ' starts with no condition and accepts new grants.
                                lLastRoleSmartFilter = StringTable.GetString52()
                                lRoleDone = False

                            End If

                            'Look for the permissions
                            If Not lRoleDone Then

                                ' An unfiltered grant allows the process outright and stops
                                ' merging. A filtered grant adds its wrapped condition joined with
                                ' GetString120, exactly as for object permissions.
                                If CBool(lRow.Item(StringTable.GetString110())) AndAlso Util.IsBlank(lRow.Item(StringTable.GetString111()).ToString) Then

                                    lLastRoleCanRun = True
                                    lLastRoleSmartFilter = StringTable.GetString52()
                                    lRoleDone = True

                                ElseIf CBool(lRow.Item(StringTable.GetString110())) Then

                                    If Not Util.IsBlank(lLastRoleSmartFilter) Then lLastRoleSmartFilter &= StringTable.GetString120()
                                    lLastRoleSmartFilter &= StringTable.GetString121() & lRow.Item(StringTable.GetString111()).ToString & StringTable.GetString122()
                                    lLastRoleCanRun = True

                                End If

                            End If

                            'ok, save it for the next loop
                            lLastProcessName = lRow.Item(StringTable.GetString131()).ToString
                            lLastObjectName = lRow.Item(StringTable.GetString107()).ToString

                        Next

                        'Check last object                       
                        If lLastProcessName <> StringTable.GetString52() Then
                            ' Stores the last process group. This is skipped when the second table
                            ' was empty, because the process name is still GetString52.
                            LoadProcessSecurity(lLastObjectName, lLastProcessName, lLastRoleCanRun, lLastRoleSmartFilter)
                        End If

                        'Load the properties flaged as system
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString123()).Rows
                            ' Stored last, so these rows take precedence over merged values for
                            ' the same pair.
                            LoadProcessSecurity(lRow.Item(StringTable.GetString107()).ToString,
                                                lRow.Item(StringTable.GetString131()).ToString,
                                                CBool(lRow.Item(StringTable.GetString110())),
                                                lRow.Item(StringTable.GetString111()).ToString)
                        Next

                        'checks
                        _processSecurityLoaded = True

                        Exit Sub

                    End If

                    ' Reached only when the procedure call failed. The Catch wraps it with message
                    ' GetString132.
                    Throw lDM.LastException

                Catch lEx As Exception
                    Throw New LocalizedException(lEx, StringTable.GetString132(), LocalizedException.SeverityTypes.Error, Nothing)
                Finally
                    lData.Dispose()
                    'close de connection
                    If lDM IsNot Nothing Then lDM.Close()
                End Try

            End SyncLock
        End Sub

        ' Private Sub LoadProcessSecurity()
        ' ----------------------------------------------------------------
        ' Load process security info from table  
        ' ----------------------------------------------------------------
        Private Sub LoadProcessSecurity(ByVal ObjectName As String, ByVal ProcessName As String, ByVal CanRun As Boolean, ByVal SmartFilter As String)

            ' Stores one process rule, replacing any earlier entry for the same object and
            ' process.
            Dim lProcessSecurity As New Objects.Security.UserProcessSecurity

            'Generates the object
            lProcessSecurity._objectName = ObjectName
            lProcessSecurity._processName = ProcessName
            lProcessSecurity._isAllowed = CanRun
            ' A non-blank filter is wrapped once more in GetString121 and GetString122 around the
            ' whole combined condition. A merged filter of two conditions therefore ends up
            ' enclosed as one unit.
            lProcessSecurity._smartFilter = IIf(Not Util.IsBlank(SmartFilter), StringTable.GetString121() & SmartFilter & StringTable.GetString122(), StringTable.GetString52()).ToString

            'If exists remove it
            If _processSecurity.Contains(ObjectName, ProcessName) Then _processSecurity.Remove(ObjectName, ProcessName)

            'Add the element
            _processSecurity.Add(lProcessSecurity)

        End Sub

        ' Private Sub LoadReportSecurity()
        ' ----------------------------------------------------------------
        ' Load report security info from table  
        ' ----------------------------------------------------------------
        Private Sub LoadReportSecurity()

            ' Report permissions: three tables keyed by report name, holding a print flag only. A
            ' report becomes printable in the merged table if any of its rows grants it.
            SyncLock _reportLock

                Dim lDM As DataManager = Nothing
                Dim lData As New System.Data.DataSet
                Dim lParameters As New BaseCollection

                Try

                    lDM = New DataManager(_connectionString, _dbType, 0)

                    'Load the properties flaged as system
                    lParameters.Add(StringTable.GetString103(), UserId.ToString)
                    lParameters.Add(StringTable.GetString16(), RoleId.ToString)
                    If lDM.ExecuteStoredResult(StringTable.GetString133(), lParameters, lData, StringTable.GetString126()) Then

                        For Each lRow As DataRow In lData.Tables(StringTable.GetString127()).Rows
                            ' Each row is stored as is, using the GetString134 name column and the
                            ' print flag column.
                            LoadReportSecurity(lRow.Item(StringTable.GetString134()).ToString, CBool(lRow.Item(StringTable.GetString118())))
                        Next

                        Dim lLastObjectName As String = StringTable.GetString52()
                        Dim lLastRoleCanPrint As Boolean = False
                        Dim lObjectDone As Boolean = False

                        ' Groups consecutive rows by report name, so rows for one report must
                        ' arrive together.
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString119()).Rows

                            'Check if there is another object
                            If lLastObjectName <> StringTable.GetString52() AndAlso lLastObjectName <> lRow.Item(StringTable.GetString134()).ToString Then

                                'Add the security for the last object
                                LoadReportSecurity(lLastObjectName, lLastRoleCanPrint)

                                'reset the settings for the next object
                                lLastRoleCanPrint = False
                                lObjectDone = False

                            End If

                            'Look for the permissions
                            If Not lObjectDone AndAlso CBool(lRow.Item(StringTable.GetString118())) Then
                                ' The first granting row sets the flag and lObjectDone. Later rows
                                ' for the same report cannot turn it back to False.
                                lLastRoleCanPrint = True
                                lObjectDone = True
                            End If

                            'ok, save it for the next loop
                            lLastObjectName = lRow.Item(StringTable.GetString134()).ToString

                        Next

                        'Check last object                       
                        If lLastObjectName <> StringTable.GetString52() Then
                            ' Stores the final report's merged flag.
                            LoadReportSecurity(lLastObjectName, lLastRoleCanPrint)
                        End If

                        'Load the properties flaged as system
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString123()).Rows
                            ' Stored last, so these rows take precedence over merged values for
                            ' the same report.
                            LoadReportSecurity(lRow.Item(StringTable.GetString134()).ToString, CBool(lRow.Item(StringTable.GetString118())))
                        Next

                        _reportSecurityLoaded = True

                        Exit Sub

                    End If

                    Throw lDM.LastException

                Catch lEx As Exception
                    Throw New LocalizedException(lEx, StringTable.GetString135(), LocalizedException.SeverityTypes.Error, Nothing)
                Finally
                    lData.Dispose()
                    'close de connection
                    If lDM IsNot Nothing Then lDM.Close()
                End Try

            End SyncLock
        End Sub

        ' Private Sub LoadReportSecurity()
        ' ----------------------------------------------------------------
        ' Load report security info from table  
        ' ----------------------------------------------------------------
        Private Sub LoadReportSecurity(ByVal reportName As String, ByVal canPrint As Boolean)

            ' Replaces any earlier entry with the same report name, so later tables win.
            Dim lReportSecurity As New Objects.Security.UserReportSecurity

            'Generates the object
            lReportSecurity._reportName = reportName
            lReportSecurity._canPrint = canPrint

            'If exists remove it
            If _reportSecurity.Contains(reportName) Then _reportSecurity.Remove(reportName)

            'Add the element
            _reportSecurity.Add(lReportSecurity)

        End Sub

        ' Private Sub LoadMenuSecurity()
        ' ----------------------------------------------------------------
        ' Load menu security info from table  
        ' ----------------------------------------------------------------
        Private Sub LoadMenuSecurity()

            ' Menu node permissions: three tables keyed by the GetString137 node id, with a view
            ' flag only. Results are stored in _nodeSecurity, the collection returned by
            ' GetNodeSecurity.
            SyncLock _nodeLock

                Dim lDM As DataManager = Nothing
                Dim lData As New System.Data.DataSet
                Dim lParameters As New BaseCollection

                Try

                    lDM = New DataManager(_connectionString, _dbType, 0)

                    'Load the properties flaged as system
                    lParameters.Add(StringTable.GetString103(), UserId.ToString)
                    lParameters.Add(StringTable.GetString16(), RoleId.ToString)
                    If lDM.ExecuteStoredResult(StringTable.GetString136(), lParameters, lData, StringTable.GetString126()) Then

                        For Each lRow As DataRow In lData.Tables(StringTable.GetString127()).Rows
                            LoadMenuSecurity(lRow.Item(StringTable.GetString137()).ToString,
                                             CBool(lRow.Item(StringTable.GetString110())))
                        Next

                        Dim lLastMenuName As String = StringTable.GetString52()
                        Dim lLastRoleCanView As Boolean = False
                        Dim lObjectDone As Boolean = False

                        ' Merged like reports: consecutive rows per node, with view True if any
                        ' row grants it.
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString119()).Rows

                            'Check if there is another menu
                            If lLastMenuName <> StringTable.GetString52() AndAlso lLastMenuName <> lRow.Item(StringTable.GetString137()).ToString Then

                                'Add the security for the last menu
                                LoadMenuSecurity(lLastMenuName, lLastRoleCanView)

                                'reset the settings for the next object
                                lLastRoleCanView = False
                                lObjectDone = False

                            End If

                            'Look for the permissions
                            If Not lObjectDone AndAlso CBool(lRow.Item(StringTable.GetString110())) Then
                                lLastRoleCanView = True
                                lObjectDone = True
                            End If

                            'ok, save it for the next loop
                            lLastMenuName = lRow.Item(StringTable.GetString137()).ToString

                        Next

                        'Check last object                       
                        If lLastMenuName <> StringTable.GetString52() Then
                            ' Stores the last node group when the second table had rows.
                            LoadMenuSecurity(lLastMenuName, lLastRoleCanView)
                        End If

                        'Load the properties flaged as system
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString123()).Rows
                            ' Stored last, so these rows override merged values for the same node.
                            LoadMenuSecurity(lRow.Item(StringTable.GetString137()).ToString,
                                             CBool(lRow.Item(StringTable.GetString110())))
                        Next

                        _nodeSecurityLoaded = True

                        Exit Sub

                    End If

                    Throw lDM.LastException

                Catch lEx As Exception
                    Throw New LocalizedException(lEx, StringTable.GetString138(), LocalizedException.SeverityTypes.Error, Nothing)
                Finally
                    lData.Dispose()
                    'close de connection
                    If lDM IsNot Nothing Then lDM.Close()
                End Try

            End SyncLock
        End Sub


        ' Private Sub LoadMenuSecurity()
        ' ----------------------------------------------------------------
        ' Load menu security info from table  
        ' ----------------------------------------------------------------
        Private Sub LoadMenuSecurity(ByVal nodeId As String, ByVal canView As Boolean)

            ' The node's view flag is stored as its access flag.
            Dim lNodeSecurity As New UserNodeSecurity

            'Generates the object
            lNodeSecurity._nodeId = nodeId
            lNodeSecurity._canAccess = canView

            'If exists remove it
            If _nodeSecurity.Contains(nodeId) Then _nodeSecurity.Remove(nodeId)

            'Add the element
            _nodeSecurity.Add(lNodeSecurity)

        End Sub

        ' Private Sub LoadMasterTablesSecurity()
        ' ----------------------------------------------------------------
        ' Load Master tables security
        ' ----------------------------------------------------------------
        Private Sub LoadMasterTablesSecurity()
            ' Master table permissions have no merge step. Only the first and third tables are
            ' read, and each row carries five flags read directly from its columns.
            SyncLock _masterTablesLock

                Dim lDM As DataManager = Nothing
                Dim lData As New System.Data.DataSet
                Dim lMasterTableSecurity As UserMasterTableSecurity
                Dim lParameters As New BaseCollection

                Try

                    lDM = New DataManager(_connectionString, _dbType, 0)

                    'Load the properties flaged as system
                    lParameters.Add(StringTable.GetString103(), UserId.ToString)
                    lParameters.Add(StringTable.GetString16(), RoleId.ToString)
                    If lDM.ExecuteStoredResult(StringTable.GetString139(), lParameters, lData, StringTable.GetString140()) Then

                        ' Rows are added without a prior Remove, unlike the third-table loop
                        ' below.
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString127()).Rows
                            lMasterTableSecurity = New UserMasterTableSecurity
                            lMasterTableSecurity._tableName = lRow.Item(StringTable.GetString141()).ToString
                            lMasterTableSecurity._canView = CBool(lRow.Item(StringTable.GetString110()).ToString)
                            lMasterTableSecurity._canInsert = CBool(lRow.Item(StringTable.GetString116()).ToString)
                            ' The update flag comes from the GetString142 column, not from the
                            ' GetString112 column the other loaders use for update.
                            lMasterTableSecurity._canUpdate = CBool(lRow.Item(StringTable.GetString142()).ToString)
                            lMasterTableSecurity._canDelete = CBool(lRow.Item(StringTable.GetString114()).ToString)
                            lMasterTableSecurity._canPrint = CBool(lRow.Item(StringTable.GetString118()).ToString)
                            _masterTablesSecurity.Add(lMasterTableSecurity)
                        Next

                        'Load the properties flaged as system
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString123()).Rows

                            ' Same column mapping as above, but an existing entry with this table
                            ' name is removed first, so these rows override the first table.
                            lMasterTableSecurity = New UserMasterTableSecurity
                            lMasterTableSecurity._tableName = lRow.Item(StringTable.GetString141()).ToString
                            lMasterTableSecurity._canView = CBool(lRow.Item(StringTable.GetString110()).ToString)
                            lMasterTableSecurity._canInsert = CBool(lRow.Item(StringTable.GetString116()).ToString)
                            lMasterTableSecurity._canUpdate = CBool(lRow.Item(StringTable.GetString142()).ToString)
                            lMasterTableSecurity._canDelete = CBool(lRow.Item(StringTable.GetString114()).ToString)
                            lMasterTableSecurity._canPrint = CBool(lRow.Item(StringTable.GetString118()).ToString)
                            If _masterTablesSecurity.Contains(lRow.Item(StringTable.GetString141()).ToString) Then _masterTablesSecurity.Remove(lRow.Item(StringTable.GetString141()).ToString)

                            _masterTablesSecurity.Add(lMasterTableSecurity)

                        Next

                        'Checks
                        _masterTablesSecurityLoaded = True

                        Exit Sub

                    End If

                    Throw lDM.LastException

                Catch lEx As Exception
                    Throw New LocalizedException(lEx, StringTable.GetString143(), LocalizedException.SeverityTypes.Error, Nothing)
                Finally
                    lData.Dispose()
                    'close de connection
                    If lDM IsNot Nothing Then lDM.Close()
                End Try

            End SyncLock
        End Sub

        ' Private Sub LoadModuleSecurity()
        ' ----------------------------------------------------------------
        ' Load Module security info from table  
        ' ----------------------------------------------------------------
        Private Sub LoadModuleSecurity()
            ' Module permissions: three tables keyed by the GetString145 module name. The second
            ' table merges filtered view grants with the same rule as object view.
            SyncLock _moduleLock

                Dim lDM As DataManager = Nothing
                Dim lData As New System.Data.DataSet
                Dim lParameters As New BaseCollection

                Try

                    lDM = New DataManager(_connectionString, _dbType, 0)

                    'Load the properties flaged as system
                    lParameters.Add(StringTable.GetString103(), UserId.ToString)
                    lParameters.Add(StringTable.GetString16(), RoleId.ToString)
                    If lDM.ExecuteStoredResult(StringTable.GetString144(), lParameters, lData, StringTable.GetString126()) Then

                        For Each lRow As DataRow In lData.Tables(StringTable.GetString127()).Rows
                            ' Each row is stored unmerged with its own view flag and filter.
                            LoadModuleSecurity(lRow.Item(StringTable.GetString145()).ToString,
                                     CBool(lRow.Item(StringTable.GetString110())),
                                     lRow.Item(StringTable.GetString111()).ToString)
                        Next

                        Dim lLastModuleName As String = StringTable.GetString52()
                        Dim lLastRoleViewModule As Boolean = False
                        Dim lLastRoleViewSmartFilter As String = StringTable.GetString52()
                        Dim lRoleViewDone As Boolean = False

                        ' Groups consecutive rows by module name, so rows for one module must
                        ' arrive together.
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString119()).Rows

                            'Check if there is another module
                            If lLastModuleName <> StringTable.GetString52() AndAlso lLastModuleName <> lRow.Item(StringTable.GetString145()).ToString Then

                                'Add the security for the last module
                                LoadModuleSecurity(lLastModuleName,
                                                        lLastRoleViewModule,
                                                        lLastRoleViewSmartFilter)

                                'reset the settings for the next module
                                lLastRoleViewModule = False
                                lLastRoleViewSmartFilter = StringTable.GetString52()
                                lRoleViewDone = False

                            End If

                            'Look for the permissions
                            If Not lRoleViewDone Then

                                ' An unfiltered grant makes the module visible without a
                                ' condition. Filtered grants are combined with GetString120, so a
                                ' user passes if any contributing filter is met.
                                If CBool(lRow.Item(StringTable.GetString110())) AndAlso Util.IsBlank(lRow.Item(StringTable.GetString111()).ToString) Then

                                    lLastRoleViewModule = True
                                    lLastRoleViewSmartFilter = StringTable.GetString52()
                                    lRoleViewDone = True

                                ElseIf CBool(lRow.Item(StringTable.GetString110())) Then

                                    If Not Util.IsBlank(lLastRoleViewSmartFilter) Then lLastRoleViewSmartFilter &= StringTable.GetString120()
                                    lLastRoleViewSmartFilter &= StringTable.GetString121() & lRow.Item(StringTable.GetString111()).ToString & StringTable.GetString122()
                                    lLastRoleViewModule = True

                                End If

                            End If

                            'ok, save it for the next loop
                            lLastModuleName = lRow.Item(StringTable.GetString145()).ToString

                        Next

                        'Check last object                       
                        If lLastModuleName <> StringTable.GetString52() Then
                            ' Stores the final module group when the second table had rows.
                            LoadModuleSecurity(lLastModuleName,
                                    lLastRoleViewModule,
                                    lLastRoleViewSmartFilter)
                        End If

                        'Load the properties flaged as system
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString123()).Rows
                            ' Stored last, so these rows override merged values for the same
                            ' module.
                            LoadModuleSecurity(lRow.Item(StringTable.GetString145()).ToString,
                                    CBool(lRow.Item(StringTable.GetString110())),
                                    lRow.Item(StringTable.GetString111()).ToString)
                        Next

                        'Checks
                        _moduleSecurityLoaded = True

                        Exit Sub

                    End If

                    Throw lDM.LastException

                Catch lEx As Exception
                    ' Failures are rewrapped with message GetString146 and leave the module flag
                    ' False for a retry.
                    Throw New LocalizedException(lEx, StringTable.GetString146(), LocalizedException.SeverityTypes.Error, Nothing)
                Finally

                    lData.Dispose()

                    'close de connection
                    If lDM IsNot Nothing Then lDM.Close()

                End Try

            End SyncLock
        End Sub

        ' Private Sub LoadModuleSecurity()
        ' ----------------------------------------------------------------
        ' Load Module security info from table  
        ' ----------------------------------------------------------------
        Private Sub LoadModuleSecurity(ByVal ModuleName As String, ByVal CanView As Boolean, ByVal SmartFilter As String)

            ' Stores one module rule, replacing an earlier entry with the same name.
            Dim lModuleItem As New UserModuleSecurity

            'Generates the object
            lModuleItem._moduleName = ModuleName
            lModuleItem._canView = CanView
            ' Wraps the whole combined filter once more. CanViewObjectModule later substitutes
            ' context variables into it and tests it against the record.
            lModuleItem._viewFilter = IIf(Not Util.IsBlank(SmartFilter), StringTable.GetString121() & SmartFilter & StringTable.GetString122(), StringTable.GetString52()).ToString

            'If exists remove it
            If _moduleSecurity.Contains(ModuleName) Then _moduleSecurity.Remove(ModuleName)

            'Add the element
            _moduleSecurity.Add(lModuleItem)

        End Sub

        ' Private Sub LoadFilterPropertySecurity()
        ' ----------------------------------------------------------------
        ' Load filter property security info from table  
        ' ----------------------------------------------------------------
        Private Sub LoadFilterPropertySecurity()

            ' Filter property permissions: three tables keyed by search id, object name and
            ' property name, with a view flag only.
            SyncLock _filterPropertyLock

                Dim lDM As DataManager = Nothing
                Dim lParameters As New BaseCollection
                Dim lData As New System.Data.DataSet

                Try

                    lDM = New DataManager(_connectionString, _dbType, 0)

                    'Load the properties flaged as system
                    lParameters.Add(StringTable.GetString103(), UserId.ToString)
                    lParameters.Add(StringTable.GetString16(), RoleId.ToString)
                    If lDM.ExecuteStoredResult(StringTable.GetString147(), lParameters, lData, StringTable.GetString126()) Then

                        For Each lRow As DataRow In lData.Tables(StringTable.GetString127()).Rows
                            ' Each row is stored unmerged under its three-part key.
                            LoadFilterPropertySecurity(lRow.Item(StringTable.GetString148()).ToString,
                                                 lRow.Item(StringTable.GetString107()).ToString,
                                                 lRow.Item(StringTable.GetString128()).ToString,
                                                 CBool(lRow.Item(StringTable.GetString110())))
                        Next

                        Dim lLastSearchId As String = StringTable.GetString52()
                        Dim lLastObjectName As String = StringTable.GetString52()
                        Dim lLastPropertyName As String = StringTable.GetString52()
                        Dim lLastRoleCanViewObject As Boolean = False
                        Dim lObjectDone As Boolean = False

                        ' A group ends when any of the three key parts differs from the previous
                        ' row, so rows must be ordered by all three.
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString119()).Rows

                            'Check if there is another object
                            If (lLastSearchId <> StringTable.GetString52() AndAlso lLastSearchId <> lRow.Item(StringTable.GetString148()).ToString) OrElse ((lLastObjectName <> StringTable.GetString52() AndAlso lLastObjectName <> lRow.Item(StringTable.GetString107()).ToString) OrElse (lLastPropertyName <> StringTable.GetString52() AndAlso lLastPropertyName <> lRow.Item(StringTable.GetString128()).ToString)) Then

                                'Add the security for the last object
                                LoadFilterPropertySecurity(lLastSearchId, lLastObjectName, lLastPropertyName, lLastRoleCanViewObject)

                                'reset the settings for the next object
                                lLastRoleCanViewObject = False
                                lObjectDone = False

                            End If

                            'Look for the permissions
                            If Not lObjectDone AndAlso CBool(lRow.Item(StringTable.GetString110())) Then
                                ' The first granting row makes the property viewable for this
                                ' group. Later rows cannot change it back.
                                lLastRoleCanViewObject = True
                                lObjectDone = True
                            End If

                            'ok, save it for the next loop
                            lLastSearchId = lRow.Item(StringTable.GetString148()).ToString
                            lLastObjectName = lRow.Item(StringTable.GetString107()).ToString
                            lLastPropertyName = lRow.Item(StringTable.GetString149()).ToString

                        Next

                        'Check last object                       
                        If lLastSearchId <> StringTable.GetString52() Then
                            ' Stores the last group. Whether it runs depends on the search id, the
                            ' first key part.
                            LoadFilterPropertySecurity(lLastSearchId, lLastObjectName, lLastPropertyName, lLastRoleCanViewObject)
                        End If

                        'Load the properties flaged as system
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString123()).Rows
                            ' Stored last, so these rows override merged values for the same key.
                            LoadFilterPropertySecurity(lRow.Item(StringTable.GetString148()).ToString,
                                                 lRow.Item(StringTable.GetString107()).ToString,
                                                 lRow.Item(StringTable.GetString128()).ToString,
                                                 CBool(lRow.Item(StringTable.GetString110())))
                        Next

                        'checks
                        _filterPropertySecurityLoaded = True

                        Exit Sub

                    End If

                    Throw lDM.LastException

                Catch lEx As Exception
                    Throw New LocalizedException(lEx, StringTable.GetString150(), LocalizedException.SeverityTypes.Error, Nothing)
                Finally

                    lData.Dispose()

                    'close de connection
                    If lDM IsNot Nothing Then lDM.Close()

                End Try

            End SyncLock
        End Sub

        ' Private Sub LoadFilterPropertySecurity()
        ' ----------------------------------------------------------------
        ' Load filter property security info from table  
        ' ----------------------------------------------------------------
        Private Sub LoadFilterPropertySecurity(ByVal SearchId As String, ByVal ObjectName As String, ByVal PropertyName As String, ByVal CanView As Boolean)

            ' Stores one rule, removing any entry with the same three-part key first.
            Dim lDatasecurityItem As New UserFilterPropertySecurity

            'Generates the object
            lDatasecurityItem._searchId = SearchId
            lDatasecurityItem._objectName = ObjectName
            lDatasecurityItem._propertyName = PropertyName
            lDatasecurityItem._canView = CanView

            'If exists remove it
            If _filterPropertySecurity.Contains(SearchId, ObjectName, PropertyName) Then _filterPropertySecurity.Remove(SearchId, ObjectName, PropertyName)

            'Add the element
            _filterPropertySecurity.Add(lDatasecurityItem)

        End Sub

        ' Private Sub LoadTemplateSecurity()
        ' ----------------------------------------------------------------
        ' Load template security info from table  
        ' ----------------------------------------------------------------
        Private Sub LoadTemplateSecurity()

            ' Template permissions: three tables keyed by the GetString154 template id, with a
            ' view flag only. The first table is read under the GetString153 name, as in the page
            ' loader, rather than GetString127.
            SyncLock _templateLock

                Dim lDM As DataManager = Nothing
                Dim lData As New System.Data.DataSet
                Dim lParameters As New BaseCollection

                Try

                    lDM = New DataManager(_connectionString, _dbType, 0)

                    'Load the properties flaged as system
                    lParameters.Add(StringTable.GetString103(), UserId.ToString)
                    lParameters.Add(StringTable.GetString16(), RoleId.ToString)
                    If lDM.ExecuteStoredResult(StringTable.GetString151(), lParameters, lData, StringTable.GetString152()) Then

                        For Each lRow As DataRow In lData.Tables(StringTable.GetString153()).Rows
                            ' Each first-table row is stored as is.
                            LoadTemplateSecurity(lRow.Item(StringTable.GetString154()).ToString,
                                                 CBool(lRow.Item(StringTable.GetString110())))
                        Next

                        Dim lLastTemplateId As String = StringTable.GetString52()
                        Dim lLastRoleCanView As Boolean = False
                        Dim lObjectDone As Boolean = False

                        ' Groups consecutive rows by template id. A template is viewable in the
                        ' merged table if any of its rows grants view.
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString119()).Rows

                            'Check if there is another template
                            If lLastTemplateId <> StringTable.GetString52() AndAlso lLastTemplateId <> lRow.Item(StringTable.GetString154()).ToString Then

                                'Add the security for the last template
                                LoadTemplateSecurity(lLastTemplateId, lLastRoleCanView)

                                'reset the settings for the next template
                                lLastRoleCanView = False
                                lObjectDone = False

                            End If

                            'Look for the permissions
                            If Not lObjectDone AndAlso CBool(lRow.Item(StringTable.GetString110())) Then

                                lLastRoleCanView = True
                                lObjectDone = True

                            End If

                            'ok, save it for the next loop
                            lLastTemplateId = lRow.Item(StringTable.GetString154()).ToString

                        Next

                        'Check last object                       
                        If lLastTemplateId <> StringTable.GetString52() Then
                            ' Stores the final template group.
                            LoadTemplateSecurity(lLastTemplateId, lLastRoleCanView)
                        End If

                        'Load the properties flaged as system
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString123()).Rows
                            ' Stored last, so these rows override earlier values for the same
                            ' template.
                            LoadTemplateSecurity(lRow.Item(StringTable.GetString154()).ToString,
                                                 CBool(lRow.Item(StringTable.GetString110())))
                        Next

                        'Checks
                        _templateSecurityLoaded = True

                        Exit Sub

                    End If

                    Throw lDM.LastException

                Catch lEx As Exception
                    Throw New LocalizedException(lEx, StringTable.GetString155(), LocalizedException.SeverityTypes.Error, Nothing)
                Finally

                    lData.Dispose()

                    'close de connection
                    If lDM IsNot Nothing Then lDM.Close()

                End Try

            End SyncLock
        End Sub

        ' Private Sub LoadTemplateSecurity()
        ' ----------------------------------------------------------------
        ' Load template security info from table  
        ' ----------------------------------------------------------------
        Private Sub LoadTemplateSecurity(ByVal TemplateId As String, ByVal CanView As Boolean)

            ' Stored in the plain BaseCollection keyed by template name, removing an existing key
            ' first. A repeated id from a later table therefore replaces the earlier value.
            Dim lTemplateSecurity As New UserTemplateSecurity

            'Generates the object
            lTemplateSecurity._templateName = TemplateId
            lTemplateSecurity._canView = CanView

            'If exists remove it
            If _templateSecurity.Keys.Contains(TemplateId.ToString) Then _templateSecurity.Remove(TemplateId)

            'Add the element
            _templateSecurity.Add(lTemplateSecurity._templateName, lTemplateSecurity)

        End Sub

        ' Private Sub LoadPageSecurity()
        ' ----------------------------------------------------------------
        ' Load page security info from table  
        ' ----------------------------------------------------------------
        Private Sub LoadPageSecurity()

            ' Page permissions: three tables keyed by the GetString157 page name, loaded the same
            ' way as templates.
            SyncLock _pageLock

                Dim lDM As DataManager = Nothing
                Dim lData As New System.Data.DataSet
                Dim lParameters As New BaseCollection

                Try

                    lDM = New DataManager(_connectionString, _dbType, 0)

                    'Load the properties flaged as system
                    lParameters.Add(StringTable.GetString103(), UserId.ToString)
                    lParameters.Add(StringTable.GetString16(), RoleId.ToString)
                    If lDM.ExecuteStoredResult(StringTable.GetString156(), lParameters, lData, StringTable.GetString152()) Then

                        ' Each first-table row is stored as is.
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString153()).Rows
                            LoadPageSecurity(lRow.Item(StringTable.GetString157()).ToString,
                                                 CBool(lRow.Item(StringTable.GetString110())))
                        Next

                        Dim lLastPageName As String = StringTable.GetString52()
                        Dim lLastRoleCanView As Boolean = False
                        Dim lObjectDone As Boolean = False

                        ' Groups consecutive rows by page name. Any granting row makes the page
                        ' viewable in the merged table.
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString119()).Rows

                            'Check if there is another page
                            If lLastPageName <> StringTable.GetString52() AndAlso lLastPageName <> lRow.Item(StringTable.GetString157()).ToString Then

                                'Add the security for the last page
                                LoadPageSecurity(lLastPageName, lLastRoleCanView)

                                'reset the settings for the next page
                                lLastRoleCanView = False
                                lObjectDone = False

                            End If

                            'Look for the permissions
                            If Not lObjectDone AndAlso CBool(lRow.Item(StringTable.GetString110())) Then

                                lLastRoleCanView = True
                                lObjectDone = True

                            End If

                            'ok, save it for the next loop
                            lLastPageName = lRow.Item(StringTable.GetString157()).ToString

                        Next

                        'Check last object                       
                        If lLastPageName <> StringTable.GetString52() Then
                            ' Stores the final page group when the second table had rows.
                            LoadPageSecurity(lLastPageName, lLastRoleCanView)
                        End If

                        'Load the properties flaged as system
                        For Each lRow As DataRow In lData.Tables(StringTable.GetString123()).Rows
                            ' Stored last, so these rows override merged values for the same page.
                            LoadPageSecurity(lRow.Item(StringTable.GetString157()).ToString,
                                                 CBool(lRow.Item(StringTable.GetString110())))
                        Next

                        'Checks
                        _pageSecurityLoaded = True

                        Exit Sub

                    End If

                    Throw lDM.LastException

                Catch lEx As Exception
                    Throw New LocalizedException(lEx, StringTable.GetString146(), LocalizedException.SeverityTypes.Error, Nothing)
                Finally

                    lData.Dispose()

                    'close de connection
                    If lDM IsNot Nothing Then lDM.Close()

                End Try

            End SyncLock
        End Sub

        ' Private Sub LoadPageSecurity()
        ' ----------------------------------------------------------------
        ' Load page security info from table  
        ' ----------------------------------------------------------------
        Private Sub LoadPageSecurity(ByVal pPageName As String, ByVal pCanView As Boolean)

            ' Replaces any earlier entry with the same page name before adding.
            Dim lPageSecurity As New UserPageSecurity

            'Generates the object
            lPageSecurity._pageName = pPageName
            lPageSecurity._canView = pCanView

            'If exists remove it
            If _pageSecurity.Contains(pPageName) Then _pageSecurity.Remove(pPageName)

            'Add the element
            _pageSecurity.Add(lPageSecurity)

        End Sub

#End Region

#Region "Utilities"

        ' Private Function SQLStatementMeetsConstraints()
        ' ----------------------------------------------------------------
        ' Check the security
        ' ----------------------------------------------------------------
        Private Function SQLStatementMeetsConstraints(ByVal SmartFilter As String, ByVal Settings As Objects.Settings.IObjectSettings, ByVal objectWhere As String, ByVal pDm As DataManager, Optional ByVal dataSentenceIn As String = Nothing) As Boolean

            ' Answers whether a smart filter holds for the target data. It builds one SQL
            ' statement combining the data condition with the filter, runs it through
            ' SQLMeetConstrains, and returns that result. Callers pass the filter after
            ' ReplaceVars has substituted context variables.
            Dim lSentence As String = StringTable.GetString52()
            Dim dataSentence As String = StringTable.GetString52()

            Try

                'If there is no role filter, returns true
                If SmartFilter = StringTable.GetString52() Then Return True

                'If exists, remove the encryption
                Dim crypter As New Utilities.Cryptography.Encryption
                ' ObjectWhere may arrive encrypted. It is decrypted before use so the SQL sees the
                ' plain condition. Unencrypted input is used unchanged.
                If crypter.IsEncrypted(objectWhere) Then
                    dataSentence = crypter.DeCrypt(objectWhere)
                Else
                    dataSentence = objectWhere
                End If

                'Check if it is possible to get the object
                If Util.IsBlank(dataSentenceIn) Then
                    'Get sql  statement
                    lSentence = GetDataSentence(SmartFilter, Settings, dataSentence)
                Else
                    ' Insert path: the filter is added to the caller's statement, and the result
                    ' is enclosed between GetString158 and GetString159. ObjectWhere is not used
                    ' in this branch.
                    lSentence = StringTable.GetString158() & SQLUtilities.AddWhere(dataSentenceIn, SmartFilter, True) & StringTable.GetString159()
                End If

                'Get the objects
                If SQLMeetConstrains(lSentence, Settings, pDm) Then
                    'user can view the object
                    Return True
                Else
                    'User can't view the object
                    Return False
                End If

            Catch ex As Exception
                ' The error includes the built sentence, which stays at GetString52 if the failure
                ' happened before it was assigned.
                Throw New LocalizedException(ex, StringTable.GetString160(), lSentence)
            End Try

        End Function

        ' Private Function GetDataSentence()
        ' ----------------------------------------------------------------
        ' Check the security
        ' ----------------------------------------------------------------
        Private Function GetDataSentence(ByVal SmartFilter As String, ByVal Settings As Objects.Settings.IObjectSettings, ByVal objectWhere As String) As String

            ' Builds the statement from the inside out. GetString161 plus the table name is
            ' combined first with the record condition, then with the smart filter, each through
            ' SQLUtilities.AddWhere with True as its third argument.
            Try

                'Return the sentence
                Return SQLUtilities.AddWhere(SQLUtilities.AddWhere(StringTable.GetString161() & Settings.TableName, objectWhere, True), SmartFilter, True)

            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString162(), LocalizedException.SeverityTypes.Error, Nothing)
            End Try

        End Function

        ' Private Function SQLMeetConstrains()
        ' ----------------------------------------------------------------
        ' Returns the object
        ' ----------------------------------------------------------------
        Private Function SQLMeetConstrains(ByVal sentence As String, ByVal Settings As Objects.Settings.IObjectSettings, ByVal pDm As DataManager) As Boolean

            ' Runs the sentence and reads its first row. The answer is False when nothing comes
            ' back or when column GetString163 of that row is 0. For example, a value of 3 in that
            ' column gives True.
            Dim lTable As DataTable = Nothing
            Dim lClose As Boolean = False

            Try

                'If there is no connection create one
                If pDm Is Nothing Then
                    ' Remembers that the connection was opened here, so the Finally block closes
                    ' only connections this method created and never the caller's.
                    lClose = True
                    ' With no connection supplied, the object's ConnStringId selects the
                    ' connection from this user's collection.
                    Dim lConnectionString As UserConnection = ConnectionStrings.Item(Settings.ConnStringId)
                    pDm = New DataManager(lConnectionString)
                End If

                'returns the data table
                lTable = pDm.DataTable(sentence)

                'Check the values 
                If lTable Is Nothing OrElse lTable.Rows.Count = 0 OrElse CInt(lTable.Rows(0).Item(StringTable.GetString163())) = 0 Then Return False

                ' Reached when the result column holds a non-zero value.
                Return True

            Catch ex As Exception
                Throw New LocalizedException(ex, StringTable.GetString164(), LocalizedException.SeverityTypes.Error, Nothing)
            Finally
                ' Releases the result table and any connection this call created, also after
                ' exceptions.
                If lTable IsNot Nothing Then lTable.Dispose()
                'Check if the manager must be closed
                If lClose Then pDm.Close()
            End Try

        End Function

        ' Public Function ReplaceVars()
        ' ----------------------------------------------------------------
        ' Replace SQL aliases (@Var@)
        ' ----------------------------------------------------------------
        Public Function ReplaceVars(ByVal Str As String) As String

            ' Replaces each variable token in Str with the matching context variable, doubling
            ' single quotes so a value lands inside an SQL string literal unchanged. For example,
            ' a stored value a'b is written as a''b. The same replacement is repeated until no
            ' GetString60 marker is left.
            Try

                Dim lVar As String = StringTable.GetString52()

                'If it is possible, replace the aliases with values

                While Str.Contains(StringTable.GetString60())
                    ' Takes the text from the first opening marker onward. The next line cuts it
                    ' at the first closing marker found after that point.
                    lVar = Str.Substring(Str.IndexOf(StringTable.GetString60()))
                    ' Keeps two characters counted from the start of the closing marker, so the
                    ' token includes its closing marker.
                    lVar = lVar.Substring(0, lVar.IndexOf(StringTable.GetString61()) + 2)
                    ' The variable name is obtained by stripping GetString165 and GetString166
                    ' from the token before looking it up through the DefaultVar indexer.
                    ' String.Replace then substitutes every occurrence of that token.
                    Str = Str.Replace(lVar, Replace(CStr(DefaultVars(lVar.Replace(StringTable.GetString165(), StringTable.GetString52()).Replace(StringTable.GetString166(), StringTable.GetString52()))), "'", "''"))
                End While

                ' Reached once no opening marker remains in the text.
                Return Str

            Catch
                ' On a failed lookup the text is returned with the tokens replaced so far, since
                ' Str already holds those substitutions.
                Return Str

            End Try

        End Function

        ' Private Function LoadContextVars()
        ' ----------------------------------------------------------------
        ' Load the user information
        ' ----------------------------------------------------------------
        Private Function LoadContextVars(ByVal ConnectionStrings As UserConnectionCollection) As BaseCollection

            ' Builds the context variable collection: ten fixed entries from Load's fields,
            ' followed by the custom variables. Custom sentences can therefore use any fixed
            ' variable.
            Try

                Dim lRetVal As New BaseCollection

                'New collection
                lRetVal = New BaseCollection

                'Context variables
                lRetVal.Add(StringTable.GetString167(), Reference)
                ' The fixed entries are read through the properties, so they reflect the values
                ' Load has just set.
                lRetVal.Add(StringTable.GetString168(), SubReference)
                lRetVal.Add(StringTable.GetString169(), RoleName)
                lRetVal.Add(StringTable.GetString170(), RoleId)
                lRetVal.Add(StringTable.GetString171(), UserName)
                lRetVal.Add(StringTable.GetString172(), UserId)
                lRetVal.Add(StringTable.GetString173(), UserFullName)
                lRetVal.Add(StringTable.GetString174(), CultureId)
                ' Stores the first two characters of the culture id. For example, a culture id of
                ' es-ES yields es.
                lRetVal.Add(StringTable.GetString175(), Left(CultureId, 2))
                lRetVal.Add(StringTable.GetString176(), Email)
                ' Runs last so each custom sentence can use the fixed variables above and any
                ' custom variable defined by an earlier row.
                LoadCustomContextVars(lRetVal, ConnectionStrings)

                Return lRetVal

            Catch ex As Exception
                ' Any failure, including one raised by the custom variable load, is rewrapped with
                ' message GetString177.
                Throw New LocalizedException(ex, StringTable.GetString177(), LocalizedException.SeverityTypes.Error, Nothing)
            End Try

        End Function

        ' Public Sub RefreshCustomContextVars()
        ' ----------------------------------------------------------------
        ' Load the CUSTOM user information
        ' ----------------------------------------------------------------
        Public Sub RefreshCustomContextVars(ByRef lRetVal As BaseCollection, ByVal ConnectionStrings As UserConnectionCollection)

            ' Re-executes the custom variable sentences into the given collection. Passing
            ' DefaultVars updates this user's variables in place. A variable whose new result is
            ' blank keeps its previous value, because blank results only add missing names.
            LoadCustomContextVars(lRetVal, ConnectionStrings)

        End Sub

        ' Private Sub LoadCustomContextVars()
        ' ----------------------------------------------------------------
        ' Load the CUSTOM user information
        ' ----------------------------------------------------------------
        Private Sub LoadCustomContextVars(ByRef lRetVal As BaseCollection, ByVal ConnectionStrings As UserConnectionCollection)

            ' Opened from the user's main connection to fetch the custom variable definitions.
            ' Each definition then runs on its own connection.
            Dim lDM As New DataManager(_connectionString, _dbType, 0)
            Dim lParams As New BaseCollection
            Dim lData As New DataTable

            Try

                ' If the definition query fails, the method returns with no custom variables added
                ' and raises no error.
                If Not lDM.ExecuteStoredResult(StringTable.GetString178(), lParams, lData) Then
                    Exit Sub
                End If

                ' Rows are processed in order, and each row may add a variable. A later row's
                ' sentence can therefore refer to a variable produced by an earlier row.
                For Each lRowData As DataRow In lData.Rows

                    Dim lSentence As String
                    Dim lCVar As Object
                    Dim lCMngr As DataManager = Nothing

                    Try

                        'Connect
                        lSentence = lRowData.Item(StringTable.GetString179()).ToString
                        ' The GetString180 column names the connection entry. That entry must
                        ' exist in the collection passed in, or the whole load fails.
                        lCMngr = New DataManager(ConnectionStrings.Item(lRowData.Item(StringTable.GetString180()).ToString).ConnString, ConnectionStrings.Item(lRowData.Item(StringTable.GetString180()).ToString).DBType, 0)

                        'Replace default aliases
                        For i As Integer = 0 To lRetVal.Count - 1
                            ' Substitutes every variable collected so far into the sentence,
                            ' doubling single quotes in each value. Count is evaluated when the
                            ' loop starts, so it includes variables added by earlier rows.
                            lSentence = lSentence.Replace(StringTable.GetString60() & lRetVal.Keys(i) & StringTable.GetString61(), lRetVal.Values(i).ToString.Replace("'", "''"))
                        Next

                        ' Execution errors are turned into values instead of failing the load. The
                        ' variable then holds the error message text.
                        Try
                            'try to execute the statement
                            lCVar = lCMngr.GetValue(lSentence)
                        Catch ex As Exception
                            ' Prefers the DataManager's recorded error message when one exists,
                            ' and falls back to the caught exception's message.
                            If Not Util.IsBlank(lCMngr.LastException) Then
                                lCVar = lCMngr.LastException.Message
                            Else
                                lCVar = ex.Message
                            End If

                        End Try


                        ' A blank result adds the variable with the GetString52 value only when it
                        ' is new. An existing variable keeps its current value.
                        If Util.IsBlank(lCVar) Then
                            If Not lRetVal.Keys.Contains(lRowData.Item(StringTable.GetString181()).ToString) Then
                                'New value
                                lRetVal.Add(lRowData.Item(StringTable.GetString181()).ToString, StringTable.GetString52())
                            End If
                        Else
                            ' A non-blank result is added for a new name or overwrites the
                            ' existing value, which is how a refresh updates values.
                            If Not lRetVal.Keys.Contains(lRowData.Item(StringTable.GetString181()).ToString) Then
                                'New value
                                lRetVal.Add(lRowData.Item(StringTable.GetString181()).ToString, lCVar)
                            Else
                                'Reload
                                lRetVal(lRowData.Item(StringTable.GetString181()).ToString) = lCVar
                            End If
                        End If


                    Catch ex As Exception
                        ' Failures outside statement execution, such as reading the row or opening
                        ' the connection, abort the whole load as a DataException.
                        Throw New System.Data.DataException(StringTable.GetString182(), ex)
                    Finally
                        lCMngr.Close()
                    End Try

                Next


            Catch ex As Exception
                Throw New System.Data.DataException(StringTable.GetString182(), ex)
            Finally
                ' Closes the definition connection on every path, including the early exit when
                ' the definition query fails.
                lDM.Close()
            End Try

        End Sub

        ' Private Sub Load()
        ' ----------------------------------------------------------------
        ' Loads the information from the DB
        ' ----------------------------------------------------------------
        Private Sub Load(ByVal pUserName As String)

            ' Reads the user row and copies its columns into the identity fields. Every later step
            ' (context variables, permission loads, profile) depends on these values.
            Dim lDM As DataManager = Nothing
            Dim lParameters As New BaseCollection
            Dim lData As New DataTable

            Try

                'User name and role id read
                lDM = New DataManager(_connectionString, _dbType, 0)

                ' Looks the user up by the GetString15 parameter. The constructor has already set
                ' the name that the UserName property returns.
                lParameters.Add(StringTable.GetString15(), UserName.ToString)
                If lDM.ExecuteStoredResult(StringTable.GetString183(), lParameters, lData) Then

                    ' An unknown user becomes a LocalizedException naming the user. The Catch
                    ' below wraps it again with message GetString189.
                    If lData.Rows.Count = 0 Then
                        Throw New LocalizedException(StringTable.GetString184(), pUserName)
                    End If

                    ' With more than one row, each row overwrites the fields, so the last row's
                    ' values are the ones kept.
                    For Each lRowData As DataRow In lData.Rows

                        'Avoid some fields blank
                        _userId = lRowData.Item(StringTable.GetString103()).ToString
                        _roleName = lRowData.Item(StringTable.GetString17()).ToString
                        _roleId = lRowData.Item(StringTable.GetString16()).ToString
                        _cultureId = lRowData.Item(StringTable.GetString18()).ToString
                        _email = lRowData.Item(StringTable.GetString19()).ToString
                        _userFullName = lRowData.Item(StringTable.GetString23()).ToString
                        ' CBool on the column text. A value CBool cannot parse makes Load fail,
                        ' and with it the constructor.
                        _isAdministrator = CBool(lRowData.Item(StringTable.GetString185()).ToString)

                        'New columns may dont exists
                        If lData.Columns.Contains(StringTable.GetString27()) Then
                            ' The lock column is optional. When it is absent the user is treated
                            ' as not locked, which lets administrator-only actions go ahead.
                            _isLocked = CBool(lRowData.Item(StringTable.GetString27()).ToString)
                        Else
                            _isLocked = False
                        End If

                        ' The designer, reference, subreference and profile columns are read
                        ' without a Columns.Contains check, so the result set must include them.
                        _isDesigner = CBool(lRowData.Item(StringTable.GetString28()).ToString)
                        _reference = lRowData.Item(StringTable.GetString29()).ToString
                        _subReference = lRowData.Item(StringTable.GetString30()).ToString
                        _profileName = lRowData.Item(StringTable.GetString20()).ToString

                        'If it does not exists set it to normal
                        If lData.Columns.Contains(StringTable.GetString31()) Then _mode = lRowData.Item(StringTable.GetString31()).ToString

                        'Check if the role has WebApiAccess
                        If lData.Columns.Contains(StringTable.GetString186()) Then WebAPIAuthorized = CBool(lRowData.Item(StringTable.GetString186()))

                        'If the mail account is set, loads the properties
                        If lData.Columns.Contains(StringTable.GetString187()) AndAlso Not Util.IsBlank(lRowData.Item(StringTable.GetString187()).ToString) Then
                            'Email Account
                            EmailAccountSettings = New EmailAccount(lRowData.Item(StringTable.GetString187()).ToString)
                        End If

                    Next

                    ' Success leaves here. The Finally block still closes the connection.
                    Exit Sub

                Else

                    ' The stored procedure call failed. The message carries the user name and the
                    ' DataManager's last error text.
                    Throw New LocalizedException(StringTable.GetString188(), pUserName, lDM.LastException.Message)

                End If

            Catch ex As Exception
                ' Every failure in this method reaches the constructor as a GetString189
                ' LocalizedException wrapping the original.
                Throw New LocalizedException(ex, StringTable.GetString189(), LocalizedException.SeverityTypes.Error, Nothing)
            Finally
                If lDM IsNot Nothing Then lDM.Close()
            End Try

        End Sub

#End Region

    End Class

End Namespace
