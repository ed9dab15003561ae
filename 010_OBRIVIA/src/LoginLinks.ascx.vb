' Builds strings for a user control from fixed fragments, chosen by which files and folders exist
' under the application's physical path. Both functions append fragments in a set order into a
' StringBuilder. On any exception they return whatever was built so far instead of failing.
Imports System.IO
Imports System.Text
Imports System.Web
Imports OBRIVIA.Web.UI
Imports Resources

Public Class Links
    Inherits System.Web.UI.UserControl

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub


    ''' <summary>
    ''' One of two fragment pairs is chosen by whether a single file exists. Up to two optional
    ''' fragments follow, each added only when its own file is present.
    ''' </summary>
    Protected Function getLoginFolder() As String
        Dim building As New StringBuilder
        Try
            Dim path As String = Hosting.HostingEnvironment.ApplicationPhysicalPath
            If File.Exists(path + StringTable.CachedText87()) Then
                building.Append(StringTable.CachedText88())
                building.Append(StringTable.CachedText89())
            Else
                building.Append(StringTable.CachedText90())
                building.Append(StringTable.CachedText91())
            End If

            If File.Exists(path + StringTable.CachedText92()) Then
                building.Append(StringTable.CachedText93())
            End If
            If File.Exists(path + StringTable.CachedText94()) Then
                building.Append(StringTable.CachedText95())
            End If

            Return building.ToString
        Catch ex As Exception
            Return building.ToString
        End Try
    End Function

    ''' <summary>
    ''' Extends getLoginFolder's choice to three levels: the first file wins if present, then the
    ''' file getLoginFolder checks, then the default pair.
    ''' </summary>
    Protected Function getCustomized() As String
        Dim building As New StringBuilder
        Try
            Dim path As String = Hosting.HostingEnvironment.ApplicationPhysicalPath
            If File.Exists(path + StringTable.CachedText96()) Then
                building.Append(StringTable.CachedText97())
                building.Append(StringTable.CachedText98())
            ElseIf File.Exists(path + StringTable.CachedText87()) Then
                building.Append(StringTable.CachedText88())
                building.Append(StringTable.CachedText89())
            Else
                building.Append(StringTable.CachedText90())
                building.Append(StringTable.CachedText91())
            End If
            ' A missing folder adds nothing, and the checks after it still run.
            If Directory.Exists(path + StringTable.CachedText99()) = True Then
                ' Each matching file adds one entry that wraps its bare file name, not its path.
                ' Directory.GetFiles gives no guaranteed order, so the entry order may vary.
                For Each s As String In Directory.GetFiles(path + StringTable.CachedText99(), StringTable.CachedText100())
                    Dim fi As New FileInfo(s)
                    building.Append(StringTable.CachedText101() + fi.Name + StringTable.CachedText102())
                Next
            End If
            If Directory.Exists(path + StringTable.CachedText103()) = True Then
                For Each s As String In Directory.GetFiles(path + StringTable.CachedText103(), StringTable.CachedText104())
                    Dim fi As New FileInfo(s)
                    building.Append(StringTable.CachedText105() + fi.Name + StringTable.CachedText106())
                Next
            End If
            If File.Exists(path + StringTable.CachedText92()) Then
                building.Append(StringTable.CachedText93())
            End If
            ' This fragment and the one before it follow the folder entries, in the same order as
            ' in getLoginFolder.
            If File.Exists(path + StringTable.CachedText94()) Then
                building.Append(StringTable.CachedText95())
            End If

            Return building.ToString
        Catch ex As Exception
            Return building.ToString
        End Try
    End Function
End Class
