Imports OBRIVIA.Caching
Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Data
Imports OBRIVIA.Globalization.Localization
Imports OBRIVIA.Localization

Namespace Global.OBRIVIA.Web

    ''' <summary>
    ''' The configuration token of the current user and the values that pages, controllers and processes share.
    ''' </summary>
    Public Module GlobalVars

        Public Const strNothing As String = ""
        Public Const strBarra As String = "/"

        ''' <summary>Builds a user's token and keeps it in the user's session, where ConfToken finds it.</summary>
        Public Function CreateConfToken(ByVal UserName As String) As ConfToken
            Dim token As ConfToken = ConfToken.GenerateConfToken(UserName)
            MySession.UserSession(UserName)(MySession.ConfTokenPassKey) = token
            Return token
        End Function

        Public ReadOnly Property IsLoggedIn As Boolean
            Get
                Return HttpContextManager.Current IsNot Nothing AndAlso
                    Global.OBRIVIA.Utilities.General.Security.getIdentity(HttpContextManager.Current.User) IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' The token of the signed-in user (the mock token where a process runs without a request), built on
        ''' first use; Nothing when nobody is signed in.
        ''' </summary>
        Public ReadOnly Property ConfToken As ConfToken
            Get
                If HttpContextManager.IsMockContext AndAlso HttpContextManager.MockConfToken IsNot Nothing Then
                    Return DirectCast(HttpContextManager.MockConfToken, ConfToken)
                End If
                If Not IsLoggedIn Then Return Nothing
                Dim userName As String = Global.OBRIVIA.Utilities.General.Security.getIdentity(HttpContextManager.Current.User).Name
                Dim session As Global.OBRIVIA.Utilities.General.BaseCollection = MySession.UserSession(userName)
                If session.ContainsKey(MySession.ConfTokenPassKey) Then Return DirectCast(session(MySession.ConfTokenPassKey), ConfToken)
                Return CreateConfToken(userName)
            End Get
        End Property

        ''' <summary>The skins of the configuration database, kept in the application cache.</summary>
        Public ReadOnly Property Skins As Environment.Skins
            Get
                Dim result As Environment.Skins = TryCast(MyCache.GetItem(SkinsCacheKey), Environment.Skins)
                If result Is Nothing Then
                    Dim connections As New UserConnectionCollection(ConfConnStringKey, MainDataConnStringKey)
                    result = New Environment.Skins(connections.ConfConnString, connections.ConfConnDbType)
                    MyCache.AddItem(SkinsCacheKey, result)
                End If
                Return result
            End Get
        End Property
        Private Const SkinsCacheKey As String = "Skins"

        ''' <summary>Throws when the configuration or the main data database cannot be reached.</summary>
        Public Sub TestConnections()
            For Each name As String In {ConfConnStringKey, MainDataConnStringKey}
                If Not New DataManager(name).canConnect() Then
                    Throw New Exceptions.LocalizedException("The database of connection {0} cannot be reached.", name)
                End If
            Next
        End Sub

        Public ReadOnly Property Version As System.Version
            Get
                Return GetType(GlobalVars).Assembly.GetName().Version
            End Get
        End Property

        Public ReadOnly Property VersionStr As String
            Get
                Return Version.ToString()
            End Get
        End Property

        Public ReadOnly Property WebTranslator As Translator
            Get
                Return New Translator()
            End Get
        End Property

    End Module

End Namespace
