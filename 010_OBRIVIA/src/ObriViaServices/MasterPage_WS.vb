' Defines three data contracts for version records, update progress and update-check results. Each
' class can be serialized two ways. Its DataMember properties drive data contract serialization.
' Its Serializable attribute and OptionalField marks let field-based formatters read streams that
' lack a field. Every setter stores the new value and raises PropertyChanged only when the value
' differs, so bound views refresh without redundant notifications. The property name passed with
' each event comes from the shared string table rather than a literal.
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports Resources

Namespace ObriViaServices
   ''' <summary>
   ''' Describes one version entry. The four Boolean flags are independent fields, and nothing in
   ''' this class keeps them mutually exclusive or consistent with each other.
   ''' </summary>
   <Serializable>
   <DataContract(Name:="VersionInfo", [Namespace]:="http://schemas.datacontract.org/2004/07/OBRIVIA.ObriviaServices")>
   <DebuggerStepThrough>
   <System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0")>
   Public Class VersionInfo : Implements IExtensibleDataObject, INotifyPropertyChanged
      ''' <summary>
      ''' NonSerialized keeps this out of field-based serialization. Only the data contract
      ''' serializer fills it, storing elements it does not recognise so they are written back
      ''' unchanged when the object is sent again.
      ''' </summary>
      <NonSerialized> Dim m_ExtensionData As ExtensionDataObject
      Public Property ExtensionData As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
         Get
            Return m_ExtensionData
         End Get
         Set(ByVal value As ExtensionDataObject)
            m_ExtensionData = value
         End Set
      End Property

      ''' <summary>
      ''' OptionalField lets a field-based formatter accept a stream without this member, leaving
      ''' the field Nothing instead of failing.
      ''' </summary>
      <OptionalField> Dim m_DatabaseName As String
      <DataMember> Public Property DatabaseName As String
         Get
            Return m_DatabaseName
         End Get
         Set(ByVal value As String)
            ' Strings are compared by reference, not content. Assigning an equal string held in a
            ' different instance still raises PropertyChanged, while assigning the same instance,
            ' or Nothing over Nothing, raises nothing.
            If Not Object.ReferenceEquals(m_DatabaseName, value) Then
               m_DatabaseName = value
               ' The event argument is a string-table entry, so any listener that filters by
               ' property name depends on that entry's text.
               RaisePropertyChanged(StringTable.GetString590())
            End If
         End Set
      End Property

      <OptionalField> Dim m_isCurrent As Boolean
      <DataMember> Public Property IsCurrent As Boolean
         Get
            Return m_isCurrent
         End Get
         Set(ByVal value As Boolean)
            ' Equals compares Boolean values, so setting True twice in a row raises the event
            ' once.
            If Not m_isCurrent.Equals(value) Then
               m_isCurrent = value
               RaisePropertyChanged(StringTable.GetString591())
            End If
         End Set
      End Property

      <OptionalField> Dim m_isNew As Boolean
      <DataMember> Public Property IsNew As Boolean
         Get
            Return m_isNew
         End Get
         Set(ByVal value As Boolean)
            If Not m_isNew.Equals(value) Then
               m_isNew = value
               RaisePropertyChanged(StringTable.GetString592())
            End If
         End Set
      End Property

      <OptionalField> Dim m_isOld As Boolean
      <DataMember> Public Property IsOld As Boolean
         Get
            Return m_isOld
         End Get
         Set(ByVal value As Boolean)
            If Not m_isOld.Equals(value) Then
               m_isOld = value
               RaisePropertyChanged(StringTable.GetString593())
            End If
         End Set
      End Property

      <OptionalField> Dim m_IsUpdate As Boolean
      <DataMember> Public Property IsUpdate As Boolean
         Get
            Return m_IsUpdate
         End Get
         Set(ByVal value As Boolean)
            If Not m_IsUpdate.Equals(value) Then
               m_IsUpdate = value
               RaisePropertyChanged(StringTable.GetString594())
            End If
         End Set
      End Property

      <OptionalField> Dim m_ReleaseNotes As String
      <DataMember> Public Property ReleaseNotes As String
         Get
            Return m_ReleaseNotes
         End Get
         Set(ByVal value As String)
            If Not Object.ReferenceEquals(m_ReleaseNotes, value) Then
               m_ReleaseNotes = value
               ' Uses the same string-table entry as AutoUpdaterCheckInfo.ReleaseNotes, so both
               ' classes report the same name for this property.
               RaisePropertyChanged(StringTable.GetString584())
            End If
         End Set
      End Property

      <OptionalField> Dim m_VersionNumber As String
      <DataMember> Public Property VersionNumber As String
         Get
            Return m_VersionNumber
         End Get
         Set(ByVal value As String)
            If Not Object.ReferenceEquals(m_VersionNumber, value) Then
               m_VersionNumber = value
               RaisePropertyChanged(StringTable.GetString595())
            End If
         End Set
      End Property

      <OptionalField> Dim m_VirtualPath As String
      <DataMember> Public Property VirtualPath As String
         Get
            Return m_VirtualPath
         End Get
         Set(ByVal value As String)
            If Not Object.ReferenceEquals(m_VirtualPath, value) Then
               m_VirtualPath = value
               RaisePropertyChanged(StringTable.GetString596())
            End If
         End Set
      End Property

      Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
      ''' <summary>
      ''' RaiseEvent does nothing when no handler is attached, so setters can run before any binding
      ''' exists. The method is Protected, so subclasses can raise the event for members they add.
      ''' </summary>
      Protected Sub RaisePropertyChanged(ByVal propertyName As String)
         RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
      End Sub
   End Class

   ''' <summary>
   ''' Snapshot of an update run, holding an integer Progress, State and Status values, status text
   ''' and the last error text. Progress is stored as given, with no range enforced here.
   ''' </summary>
   <Serializable>
   <System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0")>
   <DebuggerStepThrough>
   <DataContract(Name:="AutoUpdaterUpdateInfo", [Namespace]:="http://schemas.datacontract.org/2004/07/OBRIVIA.ObriviaServices")>
   Public Class AutoUpdaterUpdateInfo : Implements IExtensibleDataObject, INotifyPropertyChanged
      <NonSerialized> Dim m_ExtensionData As ExtensionDataObject
      Public Property ExtensionData As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
         Get
            Return m_ExtensionData
         End Get
         Set(ByVal value As ExtensionDataObject)
            m_ExtensionData = value
         End Set
      End Property

      ''' <summary>
      ''' Only the setter changes this field, so nothing in this class clears an old error when
      ''' State or Status changes.
      ''' </summary>
      <OptionalField> Dim m_LastError As String
      <DataMember> Public Property LastError As String
         Get
            Return m_LastError
         End Get
         Set(ByVal value As String)
            If Not Object.ReferenceEquals(m_LastError, value) Then
               m_LastError = value
               RaisePropertyChanged(StringTable.GetString585())
            End If
         End Set
      End Property

      <OptionalField> Dim m_Progress As Integer
      <DataMember> Public Property Progress As Integer
         Get
            Return m_Progress
         End Get
         Set(ByVal value As Integer)
            ' Integer Equals compares values. Setting 40 then 40 raises once, and a following 41
            ' raises again.
            If Not m_Progress.Equals(value) Then
               m_Progress = value
               RaisePropertyChanged(StringTable.GetString586())
            End If
         End Set
      End Property

      <OptionalField> Dim m_State As AutoUpdaterState
      <DataMember> Public Property State As AutoUpdaterState
         Get
            Return m_State
         End Get
         Set(ByVal value As AutoUpdaterState)
            ' State and Status use Equals as well, so they raise only on an actual value change.
            If Not m_State.Equals(value) Then
               m_State = value
               RaisePropertyChanged(StringTable.GetString587())
            End If
         End Set
      End Property

      <OptionalField> Dim m_Status As AutoUpdaterStatus
      <DataMember> Public Property Status As AutoUpdaterStatus
         Get
            Return m_Status
         End Get
         Set(ByVal value As AutoUpdaterStatus)
            If Not m_Status.Equals(value) Then
               m_Status = value
               RaisePropertyChanged(StringTable.GetString588())
            End If
         End Set
      End Property

      <OptionalField> Dim m_StatusText As String
      <DataMember> Public Property StatusText As String
         Get
            Return m_StatusText
         End Get
         Set(ByVal value As String)
            If Not Object.ReferenceEquals(m_StatusText, value) Then
               m_StatusText = value
               RaisePropertyChanged(StringTable.GetString589())
            End If
         End Set
      End Property

      Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
      Protected Sub RaisePropertyChanged(ByVal propertyName As String)
         RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
      End Sub
   End Class

   ''' <summary>
   ''' Result of an update check, carrying just two strings: the latest version text and its release
   ''' notes.
   ''' </summary>
   <Serializable>
   <System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0")>
   <DebuggerStepThrough>
   <DataContract(Name:="AutoUpdaterCheckInfo", [Namespace]:="http://schemas.datacontract.org/2004/07/OBRIVIA.ObriviaServices")>
   Public Class AutoUpdaterCheckInfo : Implements IExtensibleDataObject, INotifyPropertyChanged
      <NonSerialized> Dim m_ExtensionData As ExtensionDataObject
      Public Property ExtensionData As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
         Get
            Return m_ExtensionData
         End Get
         Set(ByVal value As ExtensionDataObject)
            m_ExtensionData = value
         End Set
      End Property

      <OptionalField> Dim m_LastVersion As String
      <DataMember> Public Property LastVersion As String
         Get
            Return m_LastVersion
         End Get
         Set(ByVal value As String)
            If Not Object.ReferenceEquals(m_LastVersion, value) Then
               m_LastVersion = value
               RaisePropertyChanged(StringTable.GetString583())
            End If
         End Set
      End Property

      <OptionalField> Dim m_ReleaseNotes As String
      <DataMember> Public Property ReleaseNotes As String
         Get
            Return m_ReleaseNotes
         End Get
         Set(ByVal value As String)
            If Not Object.ReferenceEquals(m_ReleaseNotes, value) Then
               m_ReleaseNotes = value
               RaisePropertyChanged(StringTable.GetString584())
            End If
         End Set
      End Property

      Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
      Protected Sub RaisePropertyChanged(ByVal propertyName As String)
         RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
      End Sub
   End Class

End Namespace
