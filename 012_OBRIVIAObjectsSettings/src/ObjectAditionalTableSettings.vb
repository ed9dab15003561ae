' Holds the settings for one additional database table tied to an object: its parent, table name,
' description, how inserts, updates and deletes are carried out and by which named process, a
' connection-string id and a key map. The settings class serializes itself through ISerializable,
' writing each field under a name from ObjectAditionalTableSettingsStrings and reading it back in
' a protected constructor. Only the three operation types and three process names can be changed
' through public properties. A collection stores these settings keyed by table name and turns any
' failure in add, remove or lookup into a False result.
Imports OBRIVIA.Security
Imports OBRIVIA.Settings
Imports System.Runtime.Serialization
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports OBRIVIA.Security.FieldEncrypter
Imports System.Data
Imports OBRIVIA.Utilities.General
''' <summary>
''' Deriving from MarshalByRefObject lets another application domain reach an instance through a
''' proxy, while the Serializable attribute and ISerializable cover copying by value through
''' GetObjectData and the protected constructor.
''' </summary>
<Serializable()> Public Class ObjectAditionalTableSettings
  Inherits System.MarshalByRefObject
  Implements ISerializable

#Region "Properties"


  ''' <summary>
  ''' Parent, table name, description, connection-string id and key map have only getters, so apart
  ''' from deserialization these friend fields are how code in the same assembly sets them.
  ''' </summary>
  Friend _Parent As String
  Friend _tablename As String
  Friend _description As String


  ''' <summary>
  ''' All three operation kinds share the one enum ObjectSettings.eUpdateType.
  ''' </summary>
  Friend _InsertType As ObjectSettings.eUpdateType
  Friend _DeleteType As ObjectSettings.eUpdateType
  Friend _UpdateType As ObjectSettings.eUpdateType


  Friend _insertprocessname As String
  Friend _deleteprocessname As String


  Friend _updateprocessname As String

  Friend _connstringId As String

  Friend _KeyMap As String

#End Region

  Public Sub New()

  End Sub
  ''' <summary>
  ''' Each value is stored under a name from ObjectAditionalTableSettingsStrings, and the protected
  ''' constructor must read the same names, so adding or renaming a field means changing both
  ''' methods. It is overridable so a subclass can add its own values after calling this one.
  ''' </summary>
  Protected Overridable Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
    info.AddValue(ObjectAditionalTableSettingsStrings.Parent, _Parent)
    info.AddValue(ObjectAditionalTableSettingsStrings.Tablename, _tablename)
    info.AddValue(ObjectAditionalTableSettingsStrings.Description, _description)
    info.AddValue(ObjectAditionalTableSettingsStrings.InsertType, _InsertType)
    info.AddValue(ObjectAditionalTableSettingsStrings.DeleteType, _DeleteType)
    info.AddValue(ObjectAditionalTableSettingsStrings.UpdateType, _UpdateType)

    info.AddValue(ObjectAditionalTableSettingsStrings.InsertProcessName, _insertprocessname)
    info.AddValue(ObjectAditionalTableSettingsStrings.DeleteProcessName, _deleteprocessname)
    ' Reads through the UpdateProcessName property, whose getter returns _updateprocessname
    ' unchanged, so the stored value is the field's value.
    info.AddValue(ObjectAditionalTableSettingsStrings.UpdateProcessName, UpdateProcessName)
    info.AddValue(ObjectAditionalTableSettingsStrings.ConnStringId, _connstringId)
    info.AddValue(ObjectAditionalTableSettingsStrings.KeyMap, _KeyMap)

  End Sub

  ''' <summary>
  ''' SerializationInfo looks values up by name, so reading update type before delete type, unlike
  ''' the write order, makes no difference. A name absent from the stream throws.
  ''' </summary>
  Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
    _Parent = info.GetString(ObjectAditionalTableSettingsStrings.Parent)
    _tablename = info.GetString(ObjectAditionalTableSettingsStrings.Tablename)
    _description = info.GetString(ObjectAditionalTableSettingsStrings.Description)
    ' GetValue returns Object, which is converted to the enum type on assignment.
    _InsertType = info.GetValue(ObjectAditionalTableSettingsStrings.InsertType, GetType(ObjectSettings.eUpdateType))
    _UpdateType = info.GetValue(ObjectAditionalTableSettingsStrings.UpdateType, GetType(ObjectSettings.eUpdateType))
    _DeleteType = info.GetValue(ObjectAditionalTableSettingsStrings.DeleteType, GetType(ObjectSettings.eUpdateType))
    _insertprocessname = info.GetString(ObjectAditionalTableSettingsStrings.InsertProcessName)
    _deleteprocessname = info.GetString(ObjectAditionalTableSettingsStrings.DeleteProcessName)
    _updateprocessname = info.GetString(ObjectAditionalTableSettingsStrings.UpdateProcessName)
    _connstringId = info.GetString(ObjectAditionalTableSettingsStrings.ConnStringId)
    _KeyMap = info.GetString(ObjectAditionalTableSettingsStrings.KeyMap)
  End Sub
#Region "Getters/Setters"


  Public ReadOnly Property Parent As String
    Get
      Return Me._Parent
    End Get
  End Property

  Public ReadOnly Property TableName As String
    Get
      Return _tablename
    End Get
  End Property

  ''' <summary>
  ''' Backed by no field and not serialized, so every instance returns the same constant.
  ''' </summary>
  Public ReadOnly Property Schema As String
    Get
      Return ObjectAditionalTableSettingsStrings.Schema
    End Get
  End Property

  Public ReadOnly Property Description As String
    Get
      Return _description
    End Get
  End Property

  Public Property InsertType As ObjectSettings.eUpdateType
    Get
      Return _InsertType
    End Get
    Set(value As ObjectSettings.eUpdateType)
      _InsertType = value
    End Set
  End Property

  Public Property DeleteType As ObjectSettings.eUpdateType
    Get
      Return _DeleteType
    End Get
    Set(value As ObjectSettings.eUpdateType)
      _DeleteType = value
    End Set
  End Property

  Public Property UpdateType As ObjectSettings.eUpdateType
    Get
      Return _UpdateType
    End Get
    Set(value As ObjectSettings.eUpdateType)
      _UpdateType = value
    End Set
  End Property

  Public Property InsertProcessName As String
    Get
      Return _insertprocessname
    End Get
    Set(value As String)
      _insertprocessname = value
    End Set
  End Property

  Public Property DeleteProcessName As String
    Get
      Return _deleteprocessname
    End Get
    Set(value As String)
      _deleteprocessname = value
    End Set
  End Property

  Public Property UpdateProcessName As String
    Get
      Return _updateprocessname
    End Get
    Set(value As String)
      _updateprocessname = value
    End Set
  End Property

  Public ReadOnly Property ConnStringId As String
    Get
      Return _connstringId
    End Get
  End Property

  Public ReadOnly Property KeyMap As String
    Get
      Return _KeyMap
    End Get

  End Property


#End Region

End Class

<Serializable()> Public Class ObjectAdditionalTablesCollection
  Inherits OBRIVIA.Utilities.General.ClassCollection(Of ObjectAditionalTableSettings)

    ''' <summary>
    ''' Restoring the stored entries is left entirely to the base collection's deserialization
    ''' constructor.
    ''' </summary>
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub



#Region "Operators"
  Public Sub New()

  End Sub

  ''' <summary>
  ''' The entry key is TableName, so two settings objects with the same table name compete for one
  ''' key. Any exception, including the one raised when the argument is Nothing, is swallowed and
  ''' reported as False.
  ''' </summary>
  Public Function Add(ByVal AditionalTableSettings As ObjectAditionalTableSettings) As Boolean
    Try
      MyBase.Add(AditionalTableSettings.TableName, AditionalTableSettings)
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Removal goes by the argument's table name, not by reference, so it drops whatever entry is
  ''' stored under that name.
  ''' </summary>
  Public Function Remove(ByVal AditionalTableSettings As ObjectAditionalTableSettings) As Boolean
    Try
      MyBase.Remove(AditionalTableSettings.TableName)
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' A False result can mean the name is absent or that the lookup threw.
  ''' </summary>
  Public Function Contains(ByVal Tablename As String) As Boolean
    Try
      Return Me.Keys.Contains(Tablename)
    Catch ex As Exception
      Return False
    End Try
  End Function

#End Region

End Class
