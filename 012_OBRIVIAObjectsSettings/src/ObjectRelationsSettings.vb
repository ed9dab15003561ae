' Holds one relation between an object and a child collection, with flags for menu, analysis,
' one-to-one and cascade removal plus enabling SQL strings, and a collection that indexes these
' settings. Values reach the fields either through the deserializing constructor or by code in the
' same assembly writing the Friend fields; public callers only read them. GetObjectData and the
' deserializing constructor must use the same ten tag keys, in pairs, for a round trip to work.
' The collection can key an entry by its child collection name or, through AddParent, by its
' object name.
Imports System.Runtime.Serialization
Imports OBRIVIA.Utilities.General

<Serializable()>
Public Class ObjectRelationsSettings
    Inherits MarshalByRefObject
    Implements ISerializable

#Region "Attributes"
    ''' <summary>
    ''' Friend, so only code in this assembly can set these; the public properties below expose them
    ''' read-only.
    ''' </summary>
    Friend mObjectName As String
    Friend mShowInMenu As Boolean
    Friend mShowInAnalysis As Boolean
    Friend mChildCollection As String
    Friend mDefaults As String
    Friend mRelation As String
    Friend mOneToOne As Boolean
    Friend mRemoveOnDelete As Boolean
    Friend mSQLEnabled As String
    Friend mSQLEnabledDescrip As String
#End Region

#Region "Constructor"
    ' The special constructor is used to deserialize values.
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        ' Each value is read by the tag GetObjectData wrote it under; a tag missing from the
        ' stream makes SerializationInfo throw instead of leaving a default.
        mObjectName = info.GetString(Tags.ObjectName)
        mShowInMenu = info.GetBoolean(Tags.ShowInMenu)
        mShowInAnalysis = info.GetBoolean(Tags.ShowInAnalysis)
        mChildCollection = info.GetString(Tags.ChildCollection)
        mDefaults = info.GetString(Tags.Defaults)
        mRelation = info.GetString(Tags.Relation)
        mOneToOne = info.GetBoolean(Tags.OneToOne)
        mRemoveOnDelete = info.GetBoolean(Tags.RemoveOnDelete)
        mSQLEnabled = info.GetString(Tags.SQLEnabled)
        ' The description is stored under the SQLEditDescrip tag on both sides, so the key name
        ' and field name differ but still pair up.
        mSQLEnabledDescrip = info.GetString(Tags.SQLEditDescrip)

    End Sub
    ''' <summary>
    ''' Leaves every string Nothing and every flag False until assembly code fills the Friend
    ''' fields.
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

#Region "Properties"
    Public ReadOnly Property ChildCollection() As String
        Get
            Return mChildCollection
        End Get
    End Property
    Public ReadOnly Property SQLEnabled() As String
        Get
            Return mSQLEnabled
        End Get
    End Property
    Public ReadOnly Property SQLEnabledDescrip() As String
        Get
            Return mSQLEnabledDescrip
        End Get
    End Property
    Public ReadOnly Property ShowInMenu() As Boolean
        Get
            Return mShowInMenu
        End Get
    End Property
    Public ReadOnly Property ShowInAnalysis() As Boolean
        Get
            Return mShowInAnalysis
        End Get
    End Property
    Public ReadOnly Property ObjectName() As String
        Get
            Return mObjectName
        End Get
    End Property
    Public ReadOnly Property Defaults() As String
        Get
            Return mDefaults
        End Get
    End Property
    Public ReadOnly Property Relation() As String
        Get
            Return mRelation
        End Get
    End Property
    Public ReadOnly Property OneToOne() As Boolean
        Get
            Return mOneToOne
        End Get
    End Property
    Public ReadOnly Property RemoveOnDelete() As Boolean
        Get
            Return mRemoveOnDelete
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Writes exactly the tags the deserializing constructor reads, so a new field needs a line
    ''' here and one there. An override that adds values should still call this one.
    ''' </summary>
    Protected Overridable Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue(Tags.ObjectName, mObjectName)
        info.AddValue(Tags.ShowInMenu, mShowInMenu)
        info.AddValue(Tags.ShowInAnalysis, mShowInAnalysis)
        info.AddValue(Tags.ChildCollection, mChildCollection)
        info.AddValue(Tags.Defaults, mDefaults)
        info.AddValue(Tags.Relation, mRelation)
        info.AddValue(Tags.OneToOne, mOneToOne)
        info.AddValue(Tags.RemoveOnDelete, mRemoveOnDelete)
        info.AddValue(Tags.SQLEnabled, mSQLEnabled)
        info.AddValue(Tags.SQLEditDescrip, mSQLEnabledDescrip)
    End Sub

#End Region

End Class
'=====================================================================================
'=====================================================================================
<Serializable()>
Public Class ObjectRelationsSettingsCollection
    Inherits ClassCollection(Of ObjectRelationsSettings)

    Public Sub New()
    End Sub

    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub



    ''' <summary>
    ''' Keys the entry by ChildCollection. Any exception from the base Add, such as a rejected key,
    ''' is swallowed and reported as False.
    ''' </summary>
    Public Overloads Function Add(ByVal ObjectRelation As ObjectRelationsSettings) As Boolean

        Try
            Add(ObjectRelation.ChildCollection, ObjectRelation)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Removes by ChildCollection, so an entry added through AddParent is found only if its
    ''' ObjectName equals its ChildCollection.
    ''' </summary>
    Public Overloads Function Remove(ByVal ObjectRelation As ObjectRelationsSettings) As Boolean

        Try
            Remove(ObjectRelation.ChildCollection)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    Public Overloads Function Contains(ByVal ChildCollection As String) As Boolean

        Try
            ' Searches keys only, which are child collection names or, for AddParent entries,
            ' object names.
            Return Keys.Contains(ChildCollection)
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Keys the same settings by ObjectName instead, so a collection can be indexed from the parent
    ''' side.
    ''' </summary>
    Public Overloads Function AddParent(ByVal ObjectRelation As ObjectRelationsSettings) As Boolean

        Try
            Add(ObjectRelation.ObjectName, ObjectRelation)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
