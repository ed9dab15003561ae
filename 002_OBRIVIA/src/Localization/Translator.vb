' Looks up translations of text for one language in a database table that is cached per area and
' language. It returns the input text on a miss, when translation is switched off or on any
' failure. The constructors fix the language and read the on/off setting. Translate then calls
' GetFromDbCache and GetDbTrans, which load and cache a table keyed by source text. TranslateImage
' swaps in a language-specific file name when that file exists. TranslateMarker replaces each
' {LOC=...} marker in a template with a translation from the Templates area or the Properties
' area.
Option Explicit On

Imports System.IO
Imports System.Configuration
Imports System.Data.SqlClient
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.SQL
Imports OBRIVIA.Exceptions
Imports System.Text.RegularExpressions
Imports OBRIVIA.Web
Imports OBRIVIA.Authentication.Identity
Imports StringTables

Namespace Localization

    Public Class Translator

        ''' <summary>
        ''' Starts False and becomes True only when the setting reads as true, so translation is off
        ''' unless it is enabled.
        ''' </summary>
        Private mTranslationActive As Boolean
        Private mLanguageId As String

        Public Sub New()
            ' set the active property
            SetTranslationActive()

            ' Uses the string-table language when the context is a mock, when there is no context,
            ' or when the user has no identity; otherwise it uses the user's culture id.
            If HttpContextManager.IsMockContext OrElse HttpContextManager.Current Is Nothing OrElse Security.getIdentity(HttpContextManager.Current.User) Is Nothing Then
                mLanguageId = StringTable.GetString18()
            Else
                mLanguageId = Security.getIdentity(HttpContextManager.Current.User).GetCultureId()
            End If

        End Sub

        ''' <summary>
        ''' lang is stored as given. VB's string = treats Nothing as equal to "", so passing Nothing
        ''' or "" makes Translate return its input unchanged.
        ''' </summary>
        Public Sub New(ByVal lang As String)

            ' Set the active property
            SetTranslationActive()

            ' Set the language
            mLanguageId = lang

        End Sub

        Public Function Translate(aText As String, Optional Area As eTranslation_Areas = eTranslation_Areas.General) As String

            Try
                ' if the text is empty, no need to translate i.e. return the passed value
                ' If translations are switched off or no language is set, return the passed value
                If aText = String.Empty OrElse mTranslationActive = False OrElse mLanguageId = String.Empty Then
                    Return aText
                Else
                    ' A Nothing aText also matches String.Empty above and comes back as Nothing.
                    ' Any exception from the lookup falls to the catch, which returns the input.
                    Return Me.GetFromDbCache(aText, Area)
                End If
            Catch ex As Exception

                Return aText

            End Try

        End Function

#Region " Private Methods "

        ' Sub to set the mTranslationActive variable
        Private Sub SetTranslationActive()

            Try

                ' Any failure to read or convert the setting, such as text that CBool rejects,
                ' leaves translation off.
                If CBool(Config.AppSettings(StringTable.GetString20()).Value) Then
                    mTranslationActive = True
                End If

            Catch ex As Exception
                ' What ever happens we do not want localization failing due to a settings issue
                ' So if any error is thrown then we just do not translate
                mTranslationActive = False
            End Try

        End Sub

#End Region

#Region " My Functions "

        Public Function TranslateImage(aPath As String) As String

            Dim sText As String
            ' If translations are switched off or the path is empty, return the passed value
            If mTranslationActive = False OrElse aPath = String.Empty Then
                sText = aPath
            Else
                sText = TranslateImagePath(aPath, True)
            End If

            Return sText

        End Function

        Private Function GetFromDbCache(aText As String, area As eTranslation_Areas) As String

            Dim sTranslation As String = String.Empty

            Try
                If GetDbTrans(aText, area, sTranslation) Then
                    ' A found row whose target value is empty counts as untranslated, so a blank
                    ' in that column falls back to the source text.
                    If sTranslation = String.Empty Then
                        Return aText
                    End If
                    Return sTranslation
                Else
                    Return aText
                End If

            Catch ex As Exception
                Return aText
            End Try

        End Function

        ''' <summary>
        ''' Returns the localized image path for the chosen language if such a file exists.
        ''' </summary>
        Private Function TranslateImagePath(aPath As String, Optional replace As Boolean = True) As String

            Try
                Dim sTranslation As String

                ' Check if the path is rooted.
                If IO.Path.IsPathRooted(aPath) Then
                    sTranslation = aPath
                Else
                    ' Map the application-relative path to the app base directory
                    sTranslation = aPath.Replace(StringTable.GetString21(), AppDomain.CurrentDomain.BaseDirectory.ToString())
                End If
                ' Extract new path
                Dim fileName = System.IO.Path.GetFileName(sTranslation)
                Dim newFileName As String
                ' With replace True the language goes in front: language "fr", file "logo.png" and
                ' separator S give "fr" & S & "logo.png". With False it goes before the extension:
                ' "logo" & S & "fr" & T & ".png", where T is the next string-table token.
                If replace Then
                    newFileName = mLanguageId & StringTable.GetString22() & fileName
                Else
                    newFileName = System.IO.Path.GetFileNameWithoutExtension(fileName) & StringTable.GetString22() & mLanguageId & StringTable.GetString23() & System.IO.Path.GetExtension(fileName)
                End If

                ' get the physical path not the http URL
                sTranslation = sTranslation.Replace(fileName, newFileName).Replace(StringTable.GetString24(), StringTable.GetString25())

                ' Check if the file exists
                If File.Exists(sTranslation) Then
                    ' Existence is checked on the physical path, but the caller's original path is
                    ' returned with only the file name swapped, so a URL stays a URL.
                    Return aPath.Replace(fileName, newFileName)
                Else
                    Return aPath
                End If

            Catch ex As Exception
                Return aPath
            End Try

        End Function

        Private Function GetDbTrans(ByVal aText As String, ByVal Area As eTranslation_Areas, ByRef Translation As String) As Boolean

            Try
                ' The key joins a string-table prefix, the area's string value, a separator and
                ' the language, so each area and language pair has its own cached table.
                Dim dt As DataTable = Caching.MyCache.GetItem(StringTable.GetString26() & StringEnum.GetStringValue(Area) & StringTable.GetString27() & mLanguageId)

                If dt Is Nothing Then
                    Dim sSql As String = String.Format(StringTable.GetString28(), mLanguageId.Replace("'", "''"), StringEnum.GetStringValue(Area))
                    Dim cmd As New SqlCommand(sSql)
                    dt = ExucuteQuery(cmd)
                    ' Make Origin the Primary Key (used when finding translation)
                    dt.PrimaryKey = New DataColumn() {dt.Columns(StringTable.GetString08())}
                    ' Add to the cache
                    Caching.MyCache.AddItem(StringTable.GetString26() & StringEnum.GetStringValue(Area) & StringTable.GetString27() & mLanguageId, dt, -1)
                End If

                ' Has a translation been found?
                If dt IsNot Nothing Then
                    Dim dr As DataRow = dt.Rows.Find(aText)
                    If dr IsNot Nothing Then
                        Translation = dr(StringTable.GetString10()).ToString
                        Return True
                    End If
                End If

                ' Cleared on a miss so the ByRef argument never keeps an earlier value.
                Translation = String.Empty

                Return False

            Catch ex As Exception
                Return False
            End Try

        End Function


        ''' <summary>
        ''' Unlike the version in GoogleTranslate, this returns Nothing on any open or fill failure
        ''' instead of throwing.
        ''' </summary>
        Private Function ExucuteQuery(ByVal cmd As SqlCommand) As DataTable

            Dim dt As New DataTable

            Dim cs As ConnectionStringSettings = ConfigurationManager.ConnectionStrings(StringTable.GetString12())

            Dim cn = DbProvider.CreateConnection(cs)

            Dim adap = DbProvider.CreateDataAdapter(cs)

            Dim command = DbProvider.CreateCommand(cmd.CommandText, cn)

            Try
                cn.Open()
                adap.SelectCommand = command
                adap.Fill(dt)

                Return dt

            Catch ex As Exception

                Return Nothing

            Finally

                cn.Close()

                adap.Dispose()

                cn.Dispose()

            End Try

        End Function

#End Region

#Region " Translate Marker "

        Public Function TranslateMarker(TemplateStr As String) As String

            Try
                ' If the template is empty or holds no translation marker, return the passed value
                If TemplateStr Is Nothing OrElse Len(TemplateStr) = 0 Then
                    Return TemplateStr
                ElseIf TemplateStr.Contains(StringTable.GetString29()) = False Then
                    Return TemplateStr
                Else
                    Dim sText As String = TemplateStr

                    ' The lazy .*? ends each match at the first "}", so "a {LOC=Save} b
                    ' {LOC=Exit}" yields "{LOC=Save}" and "{LOC=Exit}". Matches are taken from the
                    ' original text, so replacements made in sText do not change which markers are
                    ' found.
                    For Each mtc As Match In Regex.Matches(sText, "{LOC=" & ".*?" & "}")
                        Dim origin As String
                        ' Store the translation marker
                        If mtc.Value.ToLower().Contains(StringTable.GetString31()) Then
                            origin = mtc.Value.Replace(StringTable.GetString29(), String.Empty).Replace(StringTable.GetString32(), String.Empty)
                            origin = origin.Replace(StringTable.GetString33(), StringTable.GetString34())
                            origin = origin.Replace(StringTable.GetString35(), StringTable.GetString36())
                            origin = origin.Replace(StringTable.GetString37(), StringTable.GetString38())
                            origin = origin.Replace(StringTable.GetString39(), StringTable.GetString40())
                            origin = origin.Replace(StringTable.GetString41(), StringTable.GetString42())
                            origin = origin.Replace(StringTable.GetString43(), StringTable.GetString44())
                            origin = origin.Replace(StringTable.GetString45(), StringTable.GetString46())
                            origin = origin.Replace(StringTable.GetString47(), StringTable.GetString48())
                        Else
                            origin = mtc.Value.Replace(StringTable.GetString29(), String.Empty).Replace(StringTable.GetString05(), String.Empty)
                        End If

                        ' Attempt to translate
                        Dim tr As String = Translate(origin, eTranslation_Areas.Templates)
                        ' If a translation is found replace the original text
                        If tr <> origin Then
                            ' Replace swaps every copy of this marker at once, so a repeated
                            ' marker is translated in one pass and its later matches find nothing
                            ' left to replace.
                            sText = sText.Replace(mtc.Value, tr)
                            Continue For
                        Else
                            tr = Translate(origin, eTranslation_Areas.Properties)
                            If tr <> origin Then
                                sText = sText.Replace(mtc.Value, tr)
                                Continue For
                            Else
                                ' With no translation, the marker is still replaced by its bare
                                ' text, so no marker is left in the result.
                                sText = sText.Replace(mtc.Value, origin)
                            End If
                        End If
                    Next

                    Return sText

                End If
            Catch ex As Exception
                ' Any failure is rethrown as a LocalizedException that carries the template. That
                ' exception builds its own Translator and logs itself as it is constructed.
                Throw New LocalizedException(ex, StringTable.GetString49(), TemplateStr)
            End Try

        End Function

#End Region

    End Class

End Namespace
