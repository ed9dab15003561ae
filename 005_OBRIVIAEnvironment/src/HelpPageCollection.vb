' Loads help pages from the configuration database into a keyed collection. The constructor hands
' its arguments straight to LoadHelpPages, which calls the help list stored procedure with an
' optional id filter, builds one HelpPage per returned row and adds it keyed by its id.
' EnvironmentSettings.GetHelpPage builds one with a single id and takes the first value.
Imports OBRIVIA.Utilities
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Data
Imports OBRIVIA.Localization


''' <summary>
''' Class that handles the help page collection
''' </summary>
''' <remarks></remarks>
<System.Serializable()> _
Public Class HelpPageCollection
    Inherits ClassCollection(Of HelpPage)
#Region "Public Methods"
    ''' <summary>
    ''' Load the help collection
    ''' </summary>
    ''' <param name="ConfConnStr">The configuration connection string</param>
    ''' <param name="ConfDBType">The database type</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ConfConnStr As String, ByVal ConfDBType As eDBType, Optional ByVal HelpId As String = "")
        LoadHelpPages(ConfConnStr, ConfDBType, HelpId)
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Load the help pages
    ''' </summary>
    ''' <param name="ConfConnStr">The configuration connection string</param>
    ''' <param name="ConfDBType">The database type</param>
    ''' <remarks></remarks>
    Friend Sub LoadHelpPages(ByVal ConfConnStr As String, ByVal ConfDBType As eDBType, ByVal HelpId As String)
        Dim Params As New BaseCollection
        Dim Records As New DataTable
        Dim Conn As New DataManager(ConfConnStr, ConfDBType)
        Dim objHelpPage As HelpPage
        Dim Translator As New Translator

        Try
            ' A blank id is sent as DBNull, so the procedure gets a database null; the
            ' constructor's default argument takes this path.
            If General.Util.IsBlank(HelpId) Then
                Params.Add(HelpPageMessagesTypes.HelpIdCol, DBNull.Value)
            Else
                Params.Add(HelpPageMessagesTypes.HelpIdCol, HelpId)
            End If


            ' If ExecuteStoredResult returns False, the loop is skipped and the collection stays
            ' empty with no error raised.
            If Conn.ExecuteStoredResult(HelpMessagesTypes.HelpGetListSP, Params, Records) Then
                For Each objRow As DataRow In Records.Rows
                    objHelpPage = New HelpPage
                    objHelpPage.HelpIdValue = objRow(HelpPageMessagesTypes.HelpIdCol).ToString
                    objHelpPage.TitleValue = objRow(HelpPageMessagesTypes.TitleCol).ToString
                    objHelpPage.TargetIdValue = objRow(HelpPageMessagesTypes.TargetIdCol).ToString
                    ' Only the HTML column goes through TranslateMarker; the other string columns
                    ' use ToString, so a DBNull there becomes an empty string.
                    objHelpPage.HtmlTextValue = Translator.TranslateMarker(objRow(HelpPageMessagesTypes.HTMLTextCol).ToString)
                    objHelpPage.ExternalUrlValue = objRow(HelpPageMessagesTypes.ExternalUrlCol).ToString
                    ' CType of a DBNull to Integer throws, so one row without an order value ends
                    ' the whole load in the catch below.
                    objHelpPage.OrderValue = CType(objRow(HelpPageMessagesTypes.OrderCol), Integer)
                    objHelpPage.IconClassValue = objRow(HelpPageMessagesTypes.IconClassCol).ToString
                    objHelpPage.ImagePathValue = objRow(HelpPageMessagesTypes.ImagePathCol).ToString
                    MyBase.Add(objHelpPage.HelpId, objHelpPage)
                Next
            End If

        Catch ex As Exception
            Throw New LocalizedException(ex, HelpMessagesTypes.HelpLoadCollection)
        Finally
            ' Runs on success and failure alike, disposing the table and closing the DataManager.
            Records.Dispose()
            Conn.Close()
        End Try
    End Sub

#End Region
End Class
