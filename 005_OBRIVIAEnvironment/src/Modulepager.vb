Imports OBRIVIA.Data
Imports OBRIVIA.Utilities
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Localization

''' <summary>
''' Define settings pager for grid
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class ModulePager

    ''' <summary>
    ''' Identificador del pager
    ''' </summary>
    ''' <remarks></remarks>
    Public PagerId As String

    ''' <summary>
    ''' Descrip
    ''' </summary>
    Public Descrip As String

    ''' <summary>
    ''' Numero de grupos de paginas mostradas
    ''' </summary>
    ''' <remarks></remarks>
    Public NumButtons As Integer

    ''' <summary>
    ''' Nombre de la plantilla para generar el pager (win o matrial)
    ''' </summary>
    ''' <remarks></remarks>
    Public Template As String

    ''' <summary>
    ''' Posicion del pager en la pagina
    ''' </summary>
    ''' <remarks></remarks>
    Public Position As String

End Class

''' <summary>
''' collection of Modulepager
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class ModulePagers
    Inherits ClassCollection(Of ModulePager)

    ''' <summary>
    ''' constructor
    ''' </summary>
    ''' <param name="ConfConnstr"></param>
    ''' <param name="ConfDBType"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ConfConnstr As String, ByVal ConfDBType As eDBType)
        LoadMPagers(ConfConnstr, ConfDBType, Nothing)
    End Sub

    ''' <summary>
    ''' constructor
    ''' </summary>
    ''' <param name="ConfConnstr"></param>
    ''' <param name="ConfDBType"></param>
    ''' <param name="ModulePagerId">identificador modulepager a obtener</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ConfConnstr As String, ByVal ConfDBType As eDBType, ByVal ModulePagerId As String)
        LoadMPagers(ConfConnstr, ConfDBType, ModulePagerId)
    End Sub

    ''' <summary>
    ''' Load ModulePager del a configuration database
    ''' </summary>
    ''' <param name="ConfConnstr"></param>
    ''' <param name="ConfDBType"></param>
    ''' <remarks></remarks>
    Private Sub LoadMPagers(ByVal ConfConnstr As String, ByVal ConfDBType As eDBType, Optional ByVal ModulePagerId As String = "")
        Dim filters As New BaseCollection
        Dim tbl As New DataTable
        Dim dm As New DataManager(ConfConnstr, ConfDBType, 0)
        Dim auxModulePager As ModulePager
        Try
            If Util.IsBlank(ModulePagerId) Then
                filters.Add("PagerId", DBNull.Value)
            Else
                filters.Add("PagerId", ModulePagerId)
            End If

            If dm.ExecuteStoredResult("load_modulepager", filters, tbl) = True Then
                For Each dr As DataRow In tbl.Rows
                    auxModulePager = New ModulePager
                    auxModulePager.PagerId = dr.Item("PagerId").ToString()
                    auxModulePager.Descrip = dr.Item("descrip").ToString()
                    auxModulePager.NumButtons = CInt(dr.Item("numbuttons"))
                    auxModulePager.Position = dr.Item("position").ToString()
                    auxModulePager.Template = dr.Item("Template").ToString
                    Me.Add(auxModulePager)
                Next
            End If
        Catch ex As Exception
            Throw New LocalizedException(ex, eFwErrorMessages.ModulePagerLoad, LocalizedException.SeverityTypes.Error, Nothing)
        Finally
            tbl.Dispose()
            dm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Add a ModulePager to collection
    ''' </summary>
    ''' <param name="aModulePager"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function Add(ByVal aModulePager As ModulePager) As Boolean
        Try
            MyBase.Add(aModulePager.PagerId, aModulePager)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' remove modulepager object from collection
    ''' </summary>
    ''' <param name="aModulePager"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function Remove(ByVal aModulePager As ModulePager) As Boolean
        Try
            MyBase.Remove(aModulePager.PagerId)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' determine if exists a modulepager with "PagerId" in collection
    ''' </summary>
    ''' <param name="PagerId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function Contains(ByVal PagerId As String) As Boolean
        Try
            Return MyBase.Keys.Contains(PagerId)
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
