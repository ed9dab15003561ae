' Holds saved search definitions for an object, the properties a search filters on, and a user's
' saved search values. SearchSettings owns a SearchPropertyCollection, and both collection and
' settings offer Clone so a copy's property list can change without touching the source. Property
' clones are shallow, so nested objects such as Config and the dependency lists stay shared with
' the source. ObjectDependantFilterProperty describes a link between two filter properties and
' copies itself field by field.
Imports OBRIVIA.Utilities.General
<Serializable()> Public Class SearchSettings


    Public SearchId As String
    Public ObjectName As String
    Public Name As String
    Public IsDefault As Boolean
    Public Generic As Boolean
    Public Type As String
    Public SQLSentence As String

    Public Properties As SearchPropertyCollection

    ''' <summary>
    ''' Copies every scalar field and builds a fresh property collection with cloned entries under
    ''' the same keys. A Nothing Properties makes the loop throw.
    ''' </summary>
    Public Function Clone() As SearchSettings

        Dim sea As New SearchSettings

        sea.Generic = Me.Generic
        sea.IsDefault = Me.IsDefault
        sea.Name = Me.Name
        sea.ObjectName = Me.ObjectName
        sea.SQLSentence = Me.SQLSentence
        sea.SearchId = Me.SearchId
        sea.Type = Me.Type

        sea.Properties = New SearchPropertyCollection

        For Each kvp As KeyValuePair(Of String, SearchProperty) In Me.Properties

            Dim sp As SearchProperty = kvp.Value

            ' Each property is a new object, but its Config and ArrayLists still point at the
            ' source's instances.
            sea.Properties.Add(kvp.Key, sp.Clone)

        Next

        Return sea

    End Function

End Class
<Serializable()> Public Class SearchSettingsCollection
    Inherits ClassCollection(Of SearchSettings)

    Public Sub New()
    End Sub

    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub


    ''' <summary>
    ''' Clones each search under its original key, assigning through the indexer rather than Add.
    ''' </summary>
    Public Function Clone() As SearchSettingsCollection

        Dim sea As New SearchSettingsCollection

        For Each kvp As Generic.KeyValuePair(Of String, SearchSettings) In Me
            Dim sea_ As SearchSettings = kvp.Value
            sea(kvp.Key) = sea_.Clone
        Next

        Return sea

    End Function

End Class
<Serializable()> Public Class UserSavedSearches
    Public Id As String
    Public SearchId As String
    Public Name As String
    Public Values As String
    Public Generic As Boolean
End Class
<Serializable()> Public Class UserSavedSearchesCollection
    Inherits ClassCollection(Of UserSavedSearches)
End Class
<Serializable()> Public Class SearchProperty

    Public ObjectName As String
    Public PropertyName As String
    Public Label As String
    Public OriginalLabel As String
    Public ObjectPath As String
    Public Order As Integer
    Public Type As String

    Public WebComponent As String
    Public Size As Integer

    Public Config As ObjectProperty

    ''' <summary>
    ''' Created per instance, but Clone shares these lists with its copy, so adding to one adds to
    ''' both.
    ''' </summary>
    Public DependingFilterProperties As ArrayList = New ArrayList
    Public DependingFilterFrom As ArrayList = New ArrayList

    Friend Function Clone() As SearchProperty
        ' Shallow: value fields are copied and reference fields point at the same objects.
        Return Me.MemberwiseClone
    End Function
End Class
<Serializable()> Public Class SearchPropertyCollection
    Inherits ClassCollection(Of SearchProperty)
End Class
<Serializable()>
Public Structure ObjectDependantFilterProperty

    Public ObjectName As String
    Public PropertyName As String
    Public DependantPropertyName As String
    Public DependantObjectName As String
    Public SQLComboSentence As String
    Public SQLComboFilter As String
    Public ConnStringId As String

    ''' <summary>
    ''' Copies all seven fields into this instance; since the type is a Structure, a plain
    ''' assignment copies them too.
    ''' </summary>
    Public Sub CloneFrom(aProperty As ObjectDependantFilterProperty)

        ObjectName = aProperty.ObjectName
        PropertyName = aProperty.PropertyName
        DependantPropertyName = aProperty.DependantPropertyName
        DependantObjectName = aProperty.DependantObjectName
        SQLComboSentence = aProperty.SQLComboSentence
        SQLComboFilter = aProperty.SQLComboFilter
        ConnStringId = aProperty.ConnStringId

    End Sub

End Structure
