' Loads skin and default-template caches from a database through stored procedures and keeps them
' as keyed collections. Skins makes one call that returns several tables: skin rows, style-file
' rows and variable rows. It then merges the file list of the skin whose id equals CachedText222
' into every other skin, letting a skin's own file replace any entry with the same CssId.
' DefaultTemplates reads one table keyed by template type and keeps its connection settings so
' Reload can run the load again. Any load failure is rethrown as a critical LocalizedException.
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Data
Imports OBRIVIA.Exceptions
Imports App.Text

#Region "Skins"
<Serializable()> _
Public Class Skins
    Inherits ClassCollection(Of Skin)

    Public Sub New(ConfConnstr As String, ConfDBType As eDBType)
        LoadSkins(ConfConnstr, ConfDBType)
    End Sub

    ''' <summary>
    ''' Any exception from the base Add is swallowed and reported as False, so callers must check
    ''' the result.
    ''' </summary>
    Public Function Add(Skin As Skin) As Boolean
        Try
            MyBase.Add(Skin.SkinId, Skin)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function Remove(Skin As Skin) As Boolean
        Try
            MyBase.Remove(Skin.SkinId)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function Contains(SkinId As String) As Boolean
        Try
            Return Me.Keys.Contains(SkinId)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Order matters here: skins are added first, because each later loop looks up Me(skinId). A
    ''' file or variable row whose skin id has no skin row throws, and that error is wrapped below.
    ''' </summary>
    Private Sub LoadSkins(confConnstr As String, confDbType As eDBType)
        Dim Ds As New DataSet
        Dim DM As New DataManager(confConnstr, confDbType, 0)
        Dim skinDB As New BaseCollection
        Try
            If DM.ExecuteStoredResult(TextResources.CachedText214(), skinDB, Ds, TextResources.CachedText215()) Then
                For Each r As DataRow In Ds.Tables(TextResources.CachedText216()).Rows
                    Dim s As New Skin
                    s._skinId = r(TextResources.CachedText217()).ToString()
                    s._descrip = r(TextResources.CachedText61()).ToString()
                    s._cssOverrides = r(TextResources.CachedText218()).ToString()
                    s._scriptOverrides = r(TextResources.CachedText153()).ToString()
                    s._skinName = s._descrip
                    s._dbType = confDbType
                    Add(s)
                Next
                ' Files of the CachedText222 skin go straight into its CssFiles. Files of other
                ' skins are held in their LESS list until the merge below.
                For Each r As DataRow In Ds.Tables(TextResources.CachedText218()).Rows
                    Dim ls = New LessFile With {.FileName = r(TextResources.CachedText219()).ToString(), .InBundle = True, .CssId = r(TextResources.CachedText220()).ToString(), .SkinId = r(TextResources.CachedText217()).ToString()}
                    ' InBundle defaults to True and is overridden only when the optional column is
                    ' present.
                    If r.Table.Columns.Contains(TextResources.CachedText221()) Then
                        ls.InBundle = CBool(r(TextResources.CachedText221()))
                    End If
                    If r(TextResources.CachedText217()).ToString() = TextResources.CachedText222() Then
                        Me(r(TextResources.CachedText217()).ToString()).CssFiles.Add(ls)
                    Else
                        Me(r(TextResources.CachedText217()).ToString()).GetLessFiles().Add(ls)
                    End If
                Next
                ' The reference skin's CssFiles order is the base. A skin's file with the same
                ' CssId takes that slot, and the skin's remaining files are appended. Example:
                ' reference files A and B, skin files B2 (same CssId as B) and C, giving A, B2, C.
                ' This step needs the CachedText222 skin to exist whenever any other skin does.
                For Each dr As DataRow In Ds.Tables(TextResources.CachedText216()).Rows
                    Dim CSk = Me(dr(TextResources.CachedText217()).ToString())
                    If CSk.SkinId <> TextResources.CachedText222() Then
                        For Each i In Me(TextResources.CachedText222()).CssFiles
                            Dim ls = getLessFileByCssId(CSk.GetLessFiles(), i.CssId)
                            If ls Is Nothing Then
                                CSk.CssFiles.Add(i)
                            Else
                                CSk.CssFiles.Add(ls)
                            End If
                        Next
                        For Each i In CSk.GetLessFiles()
                            If getLessFileByCssId(CSk.CssFiles, i.CssId) Is Nothing Then
                                CSk.CssFiles.Add(i)
                            End If
                        Next
                    End If
                Next

                ' Variables are keyed by name within their owning skin.
                For Each r As DataRow In Ds.Tables(TextResources.CachedText223()).Rows
                    Dim V As New LessVariable
                    V.VarName = r(TextResources.CachedText224()).ToString()
                    V.VarType = r(TextResources.CachedText225()).ToString()
                    V.VarValue = r(TextResources.CachedText226()).ToString()
                    Me(r(TextResources.CachedText217()).ToString()).Variables.Add(V.VarName, V)
                Next
            End If
        Catch ex As Exception
            Throw New LocalizedException(ex, TextResources.CachedText227(), LocalizedException.SeverityTypes.Critical, Nothing)
        Finally
            ' Runs on success and on failure, so the dataset is released and the connection closed
            ' even when the load throws.
            Ds.Dispose()
            DM.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Linear scan that returns the first file with a matching CssId, or Nothing when none matches.
    ''' </summary>
    Private Function getLessFileByCssId(ld As List(Of LessFile), CssId As String) As LessFile
        For Each lf In ld
            If lf.CssId = CssId Then
                Return lf
            End If
        Next
        Return Nothing
    End Function

End Class

#End Region

#Region "DefaultTemplates"
''' <summary>
''' Plain serializable record that holds one template's parts; LoadDefaultTemplates fills it.
''' </summary>
<Serializable()>
Public Class DefaultTemplate
    Public TemplateType As String
    Public Body As String
    Public Header As String
    Public Footer As String
    Public Description As String
    Public UserDefinedGroups As Boolean
End Class
<Serializable()>
Public Class DefaultTemplates
    Inherits ClassCollection(Of DefaultTemplate)

    ''' <summary>
    ''' Connection settings are kept so Reload can query again without new arguments.
    ''' </summary>
    Private _confConnstr As String
    Private _confDbType As eDBType

    Public Sub New(ConfConnstr As String, ConfDBType As eDBType)
        _confConnstr = ConfConnstr
        _confDbType = ConfDBType
        LoadDefaultTemplates()
    End Sub

    ''' <summary>
    ''' The collection is cleared first so that re-adding the same TemplateType keys does not
    ''' collide with existing entries.
    ''' </summary>
    Public Sub Reload()
        Clear()
        LoadDefaultTemplates()
    End Sub

    Public Function ToJSon() As String
        Return MyBase.ToJSon()
    End Function

    Private Sub LoadDefaultTemplates()
        Dim parameters As New BaseCollection
        Dim table As New DataTable
        Dim DM As New DataManager(_confConnstr, _confDbType, 0)
        Dim t As DefaultTemplate
        Try
            If DM.ExecuteStoredResult(TextResources.CachedText228(), parameters, table) Then
                For Each r As DataRow In table.Rows
                    t = New DefaultTemplate()
                    t.TemplateType = r(TextResources.CachedText70()).ToString()
                    t.Description = r(TextResources.CachedText61()).ToString()
                    t.Body = r(TextResources.CachedText229()).ToString()
                    t.Header = r(TextResources.CachedText81()).ToString()
                    t.Footer = r(TextResources.CachedText83()).ToString()
                    ' Templates from this table always get False here.
                    t.UserDefinedGroups = False
                    ' The collection is keyed by TemplateType, so each type maps to one template.
                    Add(t.TemplateType, t)
                Next
            End If
        Catch ex As Exception
            Throw New LocalizedException(ex, TextResources.CachedText230(), LocalizedException.SeverityTypes.Critical, Nothing)
        Finally
            table.Dispose()
            DM.Close()
        End Try
    End Sub
End Class
#End Region
