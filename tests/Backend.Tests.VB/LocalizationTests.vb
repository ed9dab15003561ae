Imports OBRIVIA.Caching
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Localization

Public Class LocalizationTests
    Inherits ProgramTest

    ''' <summary>Translation rows for a language of the test's own, read afresh by the translator.</summary>
    Private Shared Function NewLanguage(ParamArray rows()() As String) As String
        ' This overload stores its rows with OriginId 0.
        Return NewLanguage(0, rows)
    End Function

    Private Shared Function NewLanguage(originId As Integer, ParamArray rows()() As String) As String
        Dim lang As String = Database.Mark("t" & Guid.NewGuid().ToString("N").Substring(0, 8))
        For Each row As String() In rows
            ' The third element is optional. A row with only an area and an origin stores a null
            ' translation.
            Database.Execute("INSERT INTO Translations (Area, LanguageId, Origin, Translation, OriginId) VALUES (@p0, @p1, @p2, @p3, @p4)", row(0), lang, row(1), If(row.Length > 2, row(2), Nothing), originId)
        Next
        Return lang
    End Function

    <Fact>
    Public Sub TranslatorTranslatesByAreaAndLanguageAndKeepsWhatItLacks()
        ' "Quit" has an empty translation and "Open" has no row at all. Both come back unchanged,
        ' as does every text for the language "".
        Dim lang As String = NewLanguage({"Buttons", "Save", "Guardar"}, {"Menus", "Save", "Grabar"}, {"Buttons", "Quit", ""})
        Dim tr As New Translator(lang)
        ' The same origin in two areas yields two different translations.
        Assert.Equal("Guardar", tr.Translate("Save", eTranslation_Areas.Buttons))
        Assert.Equal("Grabar", tr.Translate("Save", eTranslation_Areas.Menus))
        Assert.Equal("Quit", tr.Translate("Quit", eTranslation_Areas.Buttons))
        Assert.Equal("Open", tr.Translate("Open", eTranslation_Areas.Buttons))
        Assert.Equal("Save", New Translator("").Translate("Save", eTranslation_Areas.Buttons))
    End Sub

    <Fact>
    Public Sub MarkersTakeTemplatesThenPropertiesThenTheirOwnText()
        Dim lang As String = NewLanguage({"Templates", "Name", "Nombre"}, {"Properties", "Date", "Fecha"}, {"Templates", "A & B", "A y B"})
        Dim tr As New Translator(lang)
        ' Each {LOC=...} marker is looked up first in Templates, then in Properties, and otherwise
        ' keeps its text. "A &amp; B" is matched as the origin "A & B" and replaced with its
        ' translation.
        Assert.Equal("<b>Nombre</b> Fecha Other A y B", tr.TranslateMarker("<b>{LOC=Name}</b> {LOC=Date} {LOC=Other} {LOC=A &amp; B}"))
        Assert.Equal("no markers", tr.TranslateMarker("no markers"))
    End Sub

    <Fact>
    Public Sub ImagePathTakesTheLanguageFileWhereOneExists()
        Dim lang As String = NewLanguage()
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), lang)
        IO.Directory.CreateDirectory(folder)
        ' A file named with the language prefix in front of the image name is what TranslateImage
        ' switches to. other.png has no such file, so its path stays unchanged.
        IO.File.WriteAllText(IO.Path.Combine(folder, lang & "_logo.png"), "png")
        Dim tr As New Translator(lang)
        Assert.Equal(folder & "/" & lang & "_logo.png", tr.TranslateImage(folder & "/logo.png"))
        Assert.Equal(folder & "/other.png", tr.TranslateImage(folder & "/other.png"))
    End Sub

    <Fact>
    Public Sub LocalizedExceptionTranslatesItsMessage()
        ' The GUID makes the origin unique. Split(" "c)(1) takes it back out, so formatting "Disk
        ' {0} full" rebuilds exactly this origin.
        Dim origin As String = Database.Mark("Disk " & Guid.NewGuid().ToString("N") & " full")
        Database.Execute("INSERT INTO Translations (Area, LanguageId, Origin, Translation) VALUES ('Exceptions', 'en-US', @p0, 'No room left')", origin)
        ' The cache is cleared so the new Exceptions row is read.
        MyCache.Clear()
        Dim ex As LocalizedException = Assert.Throws(Of LocalizedException)(Sub() Throw New LocalizedException("Disk {0} full", origin.Split(" "c)(1)))
        Assert.Equal("No room left", ex.Message)
        ' When no severity is given, the exception has severity Error.
        Assert.Equal(LocalizedException.SeverityTypes.Error, ex.Severity)
        Dim wrapped As New LocalizedException(New InvalidOperationException("other"), LocalizedException.SeverityTypes.Severe, "Title")
        ' A wrapped exception keeps the inner exception's message, not the title passed alongside
        ' it.
        Assert.Equal("other", wrapped.Message)
        Assert.IsType(Of InvalidOperationException)(wrapped.InnerException)
    End Sub

    <Fact>
    Public Sub MachineTranslationFillsTheEmptyRowsOfALanguage()
        ' A random OriginId keeps this test's source rows apart from all others.
        Dim origin As Integer = New Random().Next(1, Integer.MaxValue)
        Dim source As String = NewLanguage(origin, {"Buttons", "Save {0}", "Guardar {0}"}, {"Menus", "Open", "Abrir"})
        Dim target As String = "fr-" & source
        ' The source language has two rows, and both get a translation under the target language,
        ' so the count returned is 2. The placeholder {0} is kept in the stored text.
        Assert.Equal(2, GoogleTranslate.TranslateAllEmptyEntriesForCulture(target, "key", origin))
        Assert.Equal("fr: Save {0}", Database.Scalar("SELECT Translation FROM Translations WHERE LanguageId = @p0 AND Origin = 'Save {0}'", target))
        Assert.Equal("fr: Open", GoogleTranslate.TranslateText(New List(Of String) From {"Open"}, "FR-fr", "key"))
        ' Translating without a key throws InvalidOperationException.
        Assert.Throws(Of InvalidOperationException)(Function() GoogleTranslate.TranslateText(New List(Of String) From {"Open"}, "fr", Nothing))
    End Sub

End Class
