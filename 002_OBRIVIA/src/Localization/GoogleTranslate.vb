' Sends text to the Google Translate v2 API with a caller-supplied key, and fills missing database
' translations for a culture in batches. Each call builds a fresh TranslateService and cuts
' language codes to their lowercase primary part. TranslateAllEmptyEntriesForCulture drives the
' batch path: it updates origin data through a stored procedure, then reads rows that need text
' and passes them through TranslateList. It writes the results back by position and saves each
' batch as JSON, repeating the query until it returns no rows. Database calls open a new
' DbProvider connection from the connection string named in the string table.
Imports Google.Apis.Translate.v2
Imports Google.Apis.Translate.v2.Data
Imports Google.Apis.Services
Imports System.Data.SqlClient
Imports OBRIVIA.Utilities.SQL
Imports StringTables

Namespace Localization

    Public Class GoogleTranslate

        ''' <summary>The setting that points the service at another address than its own.</summary>
        Private Const TranslateUriSetting As String = "GoogleTranslateUri"

        Public Shared Function TranslateText(srcText As List(Of String), toLang As String, key As String) As String

            Try
                ' change from EN-US to EN etc.
                Dim initializer As New BaseClientService.Initializer()
                initializer.ApiKey = key
                ' Auth is slower
                'Refer to https://code.google.com/apis/console to generate your Key.
                initializer.ApplicationName = StringTable.GetString01()
                ' When the application setting exists, its value replaces the client's base URI;
                ' otherwise the library's default address is used.
                If Config.AppSettings.Contains(TranslateUriSetting) Then initializer.BaseUri = Config.AppSettings(TranslateUriSetting).Value
                Dim service As New TranslateService(initializer)
                ' "EN-US" becomes "en-us" and then "en"; a code without a hyphen, such as "fr",
                ' passes through unchanged.
                toLang = toLang.ToLower()
                
                Dim split = toLang.Split("-"c)

                If split.Length > 1 Then
                    toLang = split(0)
                End If

                ' All strings go out in one request, but only the first translation is returned.
                ' Any failure, including an empty Translations list, surfaces as an
                ' InvalidOperationException wrapping the cause.
                Dim response As TranslationsListResponse = service.Translations.List(srcText, toLang).Execute()

                Return response.Translations(0).TranslatedText

            Catch ex As Exception
                Throw New InvalidOperationException(StringTable.GetString02(), ex)
            End Try

        End Function


        ''' <summary>
        ''' There is no catch here, so API and network errors reach the caller unwrapped. The
        ''' entries of srcText are rewritten in place, so the caller's list changes too.
        ''' </summary>
        Public Shared Function TranslateList(ByVal srcText As List(Of String), fromLang As String, toLang As String, key As String) As List(Of String)

            Dim initializer As New BaseClientService.Initializer()
            initializer.ApiKey = key
            ' Auth is slower
            'Refer to https://code.google.com/apis/console to generate your Key.
            initializer.ApplicationName = StringTable.GetString01()
            If Config.AppSettings.Contains(TranslateUriSetting) Then initializer.BaseUri = Config.AppSettings(TranslateUriSetting).Value
            Dim service As New TranslateService(initializer)
            fromLang = fromLang.ToLower()
            toLang = toLang.ToLower()

            Dim split = fromLang.Split("-"c)

            If split.Length > 1 Then
                fromLang = split(0)
            End If

            split = toLang.Split("-"c)

            If split.Length > 1 Then
                toLang = split(0)
            End If

            ' Entries that hold the string-table token have two tokens swapped for substitutes
            ' before sending. The loop below swaps the substitutes back on every result, so those
            ' tokens come through translation intact.
            For i = 0 To srcText.Count - 1
                If srcText(i).Contains(StringTable.GetString03()) Then
                    srcText(i) = srcText(i).Replace(StringTable.GetString03(), StringTable.GetString04()).Replace(StringTable.GetString05(), StringTable.GetString06())
                End If
            Next

            Dim request = service.Translations.List(srcText, toLang)
            request.Source = fromLang
            Dim response As TranslationsListResponse = request.Execute()
            Dim tList As New List(Of String)
            ' Results keep the response order, and the caller matches them to its rows by index.
            For Each trans In response.Translations
                tList.Add(trans.TranslatedText.Replace(StringTable.GetString04(), StringTable.GetString03()).Replace(StringTable.GetString06(), StringTable.GetString05()))
            Next

            Return tList
        End Function


        Public Shared Function TranslateAllEmptyEntriesForCulture(ByVal ToLanguage As String, ByVal key As String, ByVal OriginId As Integer) As Integer

            Dim dt As DataTable = Nothing

            Dim TranslateCount As Integer = 0

            Try
                ' Runs before the query, so the rows it selects reflect the given origin id for
                ' this language.
                UpdateOriginForCulture(ToLanguage, OriginId)

                ' Single quotes are doubled so the language fits inside a quoted SQL literal, e.g.
                ' "x'y" becomes "x''y". Nothing becomes an empty string.
                Dim sSql As String = String.Format(StringTable.GetString07(), If(ToLanguage, String.Empty).Replace("'", "''"))

                Dim cmd As New SqlCommand(sSql)

                ' ExucuteQuery throws on any database error, which the catch below wraps.
                dt = ExucuteQuery(cmd)

                Dim TextList As New List(Of String)

                ' The same query is rerun after each save, so the loop ends only once the saved
                ' rows no longer match it. If the service returns fewer texts than there are rows,
                ' TextList(i) throws and the whole call fails with the wrapped exception.
                While dt IsNot Nothing AndAlso dt.Rows.Count > 0

                    For Each dr As DataRow In dt.Rows
                        TextList.Add(dr(StringTable.GetString08()).ToString())
                    Next

                    TextList = TranslateList(TextList, StringTable.GetString09(), ToLanguage, key)

                    Dim i As Integer = 0

                    For Each dr As DataRow In dt.Rows
                        dr(StringTable.GetString10()) = TextList(i)
                        i += 1
                        ' Counts rows across all batches, e.g. batches of 50 and 20 give 70.
                        TranslateCount += 1
                    Next

                    ' AcceptChanges only marks the rows unchanged. The JSON still carries the new
                    ' values, because serialization reads the current row values.
                    dt.AcceptChanges()

                    ' Save the translations
                    SaveStringsToDb(dt)
                    dt = Nothing

                    ' Read the next batch
                    dt = ExucuteQuery(cmd)

                    TextList.Clear()

                End While

                Return TranslateCount

            Catch ex As Exception

                Throw New InvalidOperationException(StringTable.GetString11(), ex)

            Finally

                ' Disposes the last table read, which on a normal exit is the empty one that ended
                ' the loop.
                If dt IsNot Nothing Then
                    dt.Dispose()
                End If

            End Try

        End Function

#Region " SQL Data Access "

        ''' <summary>
        ''' The table goes to the stored procedure as one JSON parameter (MariaDB has no table-valued
        ''' parameters). Its columns must match the ones the procedure reads.
        ''' </summary>
        Private Shared Sub SaveStringsToDb(dt As DataTable)

            Dim cn As System.Data.Common.DbConnection = Nothing

            Dim cs As System.Configuration.ConnectionStringSettings = System.Configuration.ConfigurationManager.ConnectionStrings(StringTable.GetString12())
            
            Try

                cn = DbProvider.CreateConnection(cs)

                Dim cmd As System.Data.Common.DbCommand

                cmd = DbProvider.CreateCommand(StringTable.GetString13(), cn)

                cmd.CommandType = CommandType.StoredProcedure

                ' Newtonsoft writes a DataTable as an array of objects keyed by column name, so
                ' renaming a column changes the JSON the procedure receives.
                DbProvider.AddParameter(cmd, StringTable.GetString14(), Newtonsoft.Json.JsonConvert.SerializeObject(dt))

                cn.Open()

                cmd.ExecuteNonQuery()

            Catch ex As Exception

                Throw ex

            Finally

                cn.Close()
                cn = Nothing

            End Try

        End Sub

        ''' <summary>
        ''' Rethrows any open or fill failure to the caller.
        ''' </summary>
        Private Shared Function ExucuteQuery(ByVal cmd As SqlCommand) As DataTable

            Dim dt As New DataTable

            Dim cs As System.Configuration.ConnectionStringSettings = System.Configuration.ConfigurationManager.ConnectionStrings(StringTable.GetString12())

            Dim cn = DbProvider.CreateConnection(cs)

            Dim adap = DbProvider.CreateDataAdapter(cs)

            ' Only CommandText is taken from the SqlCommand. The query runs on a new provider
            ' command and connection, and failures are not caught here.
            Dim command = DbProvider.CreateCommand(cmd.CommandText, cn)

            Try
                cn.Open()
                adap.SelectCommand = command
                adap.Fill(dt)

                Return dt

            Finally

                ' Finally runs after the Return as well, so the connection and adapter are
                ' released whether Fill succeeds or throws.
                cn.Close()

                adap.Dispose()

                cn.Dispose()

            End Try


        End Function

        Private Shared Sub UpdateOriginForCulture(ByVal Language As String, Optional ByVal originId As Integer = 0)

            Dim cn As System.Data.Common.DbConnection = Nothing

            Dim cs As System.Configuration.ConnectionStringSettings = System.Configuration.ConfigurationManager.ConnectionStrings(StringTable.GetString12())

            Try

                cn = DbProvider.CreateConnection(cs)

                Dim cmd As System.Data.Common.DbCommand

                cmd = DbProvider.CreateCommand(StringTable.GetString15(), cn)

                cmd.CommandType = CommandType.StoredProcedure

                DbProvider.AddParameter(cmd, StringTable.GetString16(), Language)

                DbProvider.AddParameter(cmd, StringTable.GetString17(), originId)

                cn.Open()

                cmd.ExecuteNonQuery()

            Catch ex As Exception

                Throw ex

            Finally

                cn.Close()
                cn = Nothing

            End Try
        End Sub

#End Region

    End Class



End Namespace
