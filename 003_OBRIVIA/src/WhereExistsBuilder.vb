Imports OBRIVIA.Utilities.General

''' <summary>
''' Builds the where exists clause for search based on properties width value on different object
''' </summary>
Public Class WhereExistsBuilder
	'private properties
#If DEBUG Then
	''' <summary>
	''' Compiled only in DEBUG builds. The initializer runs inside the constructor, so this
	''' yields WhereExistsBuilder.
	''' </summary>
	Private clsName As String = Reflection.MethodInfo.GetCurrentMethod().ReflectedType.Name
#End If
	Private searchObjectTable As String
	Private searchObjectKeys As BaseCollection
	Private searchProperties As BaseCollection
	Private pathObjects As Dictionary(Of String, PathObject)
	Private propertySelects As Dictionary(Of String, PropertySelects)
	'the constructor
	Public Sub New(searchObjectTable As String, searchObjectKeys As BaseCollection, searchProperties As BaseCollection, pathObjects As Dictionary(Of String, PathObject), propertySelects As Dictionary(Of String, PropertySelects))
		Me.searchObjectTable = searchObjectTable
		Me.searchObjectKeys = searchObjectKeys
		Me.searchProperties = searchProperties
		' The dictionary references are kept, not copied, so later changes made by the caller
		' show up here.
		Me.pathObjects = pathObjects
		Me.propertySelects = propertySelects
	End Sub
	'the method
	Public Function GetExists() As String
		' Always returns an empty string, so callers get no exists clause text.
		Return ""
	End Function
End Class
