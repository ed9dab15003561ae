Imports System.Configuration
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Utilities.General

Namespace OBRIVIA.Data
    ''' <summary>
    ''' Holds one named connection: its id, connection string, database type, an encryption flag and
    ''' an optional list of SQL context items. The fields are Friend, so code in the same assembly
    ''' can read and change them directly, and ConnectionId has no public property.
    ''' </summary>
    <Serializable()>
    Public Class UserConnection

        Friend ConnectionId As String
        Friend IsEncrypted As Boolean
        Friend ConnectionString As String
        Friend DatabaseType As eDBType
        ''' <summary>
        ''' Remains Nothing unless a list is passed to the constructor or set through SQLContext.
        ''' </summary>
        Friend SqlContextItems As ArrayList = Nothing

        Public Sub New(ConnStringId As String,
                       ConnString As String,
                       DBType As eDBType,
                       Optional Encripted As Boolean = False,
                       Optional SQLContext As ArrayList = Nothing)

            ConnectionId = ConnStringId
            ConnectionString = ConnString
            DatabaseType = DBType
            ' The flag is only stored. ConnString returns the string exactly as given, and this
            ' class does no decryption.
            IsEncrypted = Encripted

            If SQLContext IsNot Nothing Then
                SqlContextItems = SQLContext
            End If

        End Sub

        Public ReadOnly Property ConnString As String
            Get
                Return ConnectionString
            End Get
        End Property

        Public ReadOnly Property DBType As eDBType
            Get
                Return DatabaseType
            End Get
        End Property

        ''' <summary>
        ''' Returns and stores the same ArrayList reference, so changes made through it are shared
        ''' with the caller.
        ''' </summary>
        Public Property SQLContext As ArrayList
            Get
                Return SqlContextItems
            End Get
            Set(value As ArrayList)
                SqlContextItems = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Connections available for this user
    ''' The collection
    ''' contains one special connection, MainDataUserConnection, that will contain
    ''' the connection that will be used by datamanager to connect to the server by default.
    ''' </summary>
    <Serializable()>
    Public Class UserConnectionCollection
        Inherits ClassCollection(Of UserConnection)

        ''' <summary>
        ''' These are the keys of the two special connections inside the base collection. The Conf*
        ''' and MainData* properties look them up on every call, so they follow whatever entry is
        ''' stored under those keys.
        ''' </summary>
        Private _confUserConnId As String
        Private _mainDataUserConnId As String

        Public Sub New(ConfUserConn As UserConnection,
                       MainDataUserConn As UserConnection)
            ' Add swallows failures. If both connections share a ConnectionId, the second is not
            ' added and both ids name the first.
            Me.Add(ConfUserConn)
            _confUserConnId = ConfUserConn.ConnectionId
            Me.Add(MainDataUserConn)
            _mainDataUserConnId = MainDataUserConn.ConnectionId
        End Sub

        Public Sub New(ConfUserConnName As String,
                       MainDataUserConnName As String)
            Try

                Dim aConfConnFound As Boolean = False
                Dim aMainDataConnFound As Boolean = False

                ' This first pass only checks that both names exist, comparing case-insensitively.
                ' A missing configuration name is reported before a missing main-data name.
                For Each aConnectionStringSettings As ConnectionStringSettings In System.Configuration.ConfigurationManager.ConnectionStrings
                    If aConnectionStringSettings.Name.ToLower = ConfUserConnName.ToLower Then
                        aConfConnFound = True
                    End If
                    If aConnectionStringSettings.Name.ToLower = MainDataUserConnName.ToLower Then
                        aMainDataConnFound = True
                    End If
                Next

                If Not aConfConnFound Then
                    Throw New LocalizedException(Resources.StringTable.GetString155(), LocalizedException.SeverityTypes.Ealert, Nothing)
                End If

                If Not aMainDataConnFound Then
                    Throw New LocalizedException(Resources.StringTable.GetString156(), LocalizedException.SeverityTypes.Ealert, Nothing)
                End If

                ' The stored ids come from the settings' Name rather than the caller's arguments,
                ' so the keys keep the casing used in the configuration.
                Dim aConfUserConnSettings As connectionstringsettings = System.Configuration.ConfigurationManager.ConnectionStrings(ConfUserConnName)

                Dim aMainDataUserConnSettings As connectionstringsettings = System.Configuration.ConfigurationManager.ConnectionStrings(MainDataUserConnName)

                Dim aConfUserConn As OBRIVIA.Data.UserConnection = _
                        New OBRIVIA.Data.UserConnection( _
                            aConfUserConnSettings.Name, _
                            aConfUserConnSettings.ConnectionString, _
                            OBRIVIA.Data.DataManager.GetDBType(aConfUserConnSettings.ProviderName))


                Dim aMainDataUserConn As OBRIVIA.Data.UserConnection = _
                       New OBRIVIA.Data.UserConnection( _
                           aMainDataUserConnSettings.Name, _
                           aMainDataUserConnSettings.ConnectionString, _
                           OBRIVIA.Data.DataManager.GetDBType(aMainDataUserConnSettings.ProviderName))

                Me.Add(aConfUserConn)
                _confUserConnId = aConfUserConn.ConnectionId
                Me.Add(aMainDataUserConn)
                _mainDataUserConnId = aMainDataUserConn.ConnectionId

                ' This second pass adds every other entry, and its name comparisons are exact
                ' rather than case-insensitive. IsPresent skips entries inherited from a parent
                ' configuration rather than declared in this one, and entries with duplicate ids
                ' are dropped silently by Add.
                For Each ConnString As ConnectionStringSettings In System.Configuration.ConfigurationManager.ConnectionStrings


                    If ConnString.Name <> aMainDataUserConnSettings.Name AndAlso _
                        ConnString.Name <> aConfUserConnSettings.Name AndAlso _
                        ConnString.ElementInformation.IsPresent Then

                        Me.Add(New OBRIVIA.Data.UserConnection(ConnString.Name, _
                                                ConnString.ConnectionString, _
                                                OBRIVIA.Data.DataManager.GetDBType(ConnString.ProviderName)))

                    End If
                Next

            Catch ex As Exception
                ' Every failure, including the two missing-name exceptions above, is rethrown as a
                ' new LocalizedException built from the original exception and its message.
                Throw New LocalizedException(ex, Resources.StringTable.GetString157(), ex.Message)
            Finally

            End Try

        End Sub

        ''' <summary>
        ''' Conf Db Connection String
        ''' </summary>
        Public ReadOnly Property ConfConnString As String
            Get
                Return MyBase.Item(_confUserConnId).ConnString
            End Get
        End Property

        Public ReadOnly Property ConfConnDbType As eDBType
            Get
                Return MyBase.Item(_confUserConnId).DBType
            End Get
        End Property

        ''' <summary>
        ''' Maindata Db connection string
        ''' </summary>
        Public ReadOnly Property MainDataConnString As String
            Get
                Return MyBase.Item(_mainDataUserConnId).ConnString
            End Get
        End Property

        Public ReadOnly Property MainDataConnDbType As eDBType
            Get
                Return MyBase.Item(_mainDataUserConnId).DBType
            End Get
        End Property

        ''' <summary>
        ''' Conf Db connection String Id
        ''' </summary>
        Public ReadOnly Property ConfConnStringId As String
            Get
                Return _confUserConnId
            End Get
        End Property

        ''' <summary>
        ''' Maindata Db connection string id
        ''' </summary>
        Public ReadOnly Property MainDataConnStringId As String
            Get
                Return _mainDataUserConnId
            End Get
        End Property


        ''' <summary>
        ''' Adds a UserConnection   
        ''' </summary>
        ''' <param name="UserConnection">UserConneciton</param>
        ''' <returns>True if ok</returns>

        Public Function Add(UserConnection As UserConnection) As Boolean

            Try

                ' Entries are keyed by ConnectionId. Any exception from the base Add, such as one
                ' for a key it rejects, becomes False.
                MyBase.Add(UserConnection.ConnectionId, UserConnection)

                Return True

            Catch ex As Exception

                Return False

            End Try

        End Function

        ''' <summary>
        ''' Removes a UserConnection
        ''' </summary>
        ''' <param name="UserConnection">UserConnection</param>
        ''' <returns>True if ok</returns>

        Public Function Remove(UserConnection As UserConnection) As Boolean
            Try

                ' Removing one of the two special connections leaves its id in _confUserConnId or
                ' _mainDataUserConnId. The matching properties then look up a key that is gone.
                MyBase.Remove(UserConnection.ConnectionId)

                Return True

            Catch ex As Exception

                Return False

            End Try
        End Function

        ''' <summary>
        ''' Checks the existence of a UserConnectionStr
        ''' </summary>
        ''' <param name="UserConnStringId">UserConnection</param>
        ''' <returns>True if the aUserConnection exists</returns>

        Public Function Contains(UserConnStringId As String) As Boolean
            Try

                ' Looks up by connection id only.
                Return MyBase.Keys.Contains(UserConnStringId)

            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class
End Namespace
