Option Strict On

Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Web.Mvc
Imports System.Web.Script.Serialization
Imports k = Resources.StringTable

''' <summary>
''' A MVC Value Provider that reads from JSON
''' </summary>
Public NotInheritable Class MyJsonValueProviderFactory
	Inherits ValueProviderFactory
	''' <summary>
	''' Recursively flattens the deserialized JSON into key/value pairs. Dictionaries extend the key
	''' with a property name and lists with an index; anything else is a leaf. For {a:{b:[5]}}, the
	''' single entry is keyed a, the property separator, b, then 0 wrapped in the two array markers,
	''' with value 5.
	''' </summary>
	Private Shared Sub AddToBackingStore(ByVal backingStore As Dictionary(Of String, Object), ByVal prefix As String, ByVal value As Object)
		Dim dictionary = TryCast(value, IDictionary(Of String, Object))
		If dictionary IsNot Nothing Then
			For Each entry As KeyValuePair(Of String, Object) In dictionary
				AddToBackingStore(backingStore, MakePropertyKey(prefix, entry.Key), entry.Value)
			Next
		Else
			Dim list = TryCast(value, IList)
			If list IsNot Nothing Then
				For i As Integer = 0 To list.Count - 1
					AddToBackingStore(backingStore, MakeArrayKey(prefix, i), list(i))
				Next
			Else
				' A repeated key overwrites the earlier value. Empty dictionaries and empty lists
				' add no entries.
				backingStore(prefix) = value
			End If
		End If
	End Sub

	Private Shared Function GetDeserializedObject(ByVal controllerContext As ControllerContext) As Object
		' A request that is not JSON returns Nothing, so GetValueProvider also returns Nothing and
		' MVC falls back to its other providers.
		If Not controllerContext.HttpContext.Request.ContentType.StartsWith(k.CachedText248(), StringComparison.OrdinalIgnoreCase) Then
			' not JSON request
			Return Nothing
		End If

		Dim reader As New StreamReader(controllerContext.HttpContext.Request.InputStream)
		Dim bodyText As String = reader.ReadToEnd()
		If String.IsNullOrEmpty(bodyText) Then
			' no JSON data
			Return Nothing
		End If

		Dim serializer As New JavaScriptSerializer()
		' Removes the serializer's default size limit, so large bodies deserialize instead of
		' throwing.
		serializer.MaxJsonLength = Int32.MaxValue
		' DeserializeObject yields dictionaries for objects and arrays for JSON arrays, which the
		' dictionary and IList branches above handle.
		Return serializer.DeserializeObject(bodyText)
	End Function
	Public Overrides Function GetValueProvider(ByVal controllerContext As ControllerContext) As IValueProvider
		If controllerContext Is Nothing Then
			Throw New ArgumentNullException(k.GetString504())
		End If

		Dim jsonData = GetDeserializedObject(controllerContext)
		If jsonData Is Nothing Then
			Return Nothing
		End If

		' Keys are matched case-insensitively when binding action parameters.
		Dim backingStore As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
		AddToBackingStore(backingStore, String.Empty, jsonData)
		Return New DictionaryValueProvider(Of Object)(backingStore, CultureInfo.CurrentCulture)
	End Function

	Private Shared Function MakeArrayKey(ByVal prefix As String, ByVal index As Integer) As String
		Return prefix & k.GetString505() & index.ToString(CultureInfo.InvariantCulture) & k.GetString506()
	End Function

	Private Shared Function MakePropertyKey(ByVal prefix As String, ByVal propertyName As String) As String
		' At the root the prefix is empty, so top-level properties get no leading separator.
		If Not String.IsNullOrEmpty(prefix) Then
			Return prefix & k.CachedText336() & propertyName
		Else
			Return propertyName
		End If
	End Function
End Class
