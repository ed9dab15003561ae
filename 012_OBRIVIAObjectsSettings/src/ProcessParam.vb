''' <summary>
''' Extends ObjectProperty with four process-specific string properties, which
''' ProcessConfig.LoadFromDB fills for each parameter row: the owning process code, ParamTypeId,
''' ProcessParamTypeId and, only when the column is not blank, IOTypeId. Each property just stores
''' and returns its backing field.
''' </summary>
<Serializable()>
Public Class ProcessParam
    Inherits ObjectProperty

    Private _ProcessName As String
    Public Property ProcessName() As String
        Get
            Return _ProcessName
        End Get
        Set(ByVal value As String)
            _ProcessName = value
        End Set
    End Property

    Private _ParamTypeId As String
    Public Property ParamTypeId() As String
        Get
            Return _ParamTypeId
        End Get
        Set(ByVal value As String)
            _ParamTypeId = value
        End Set
    End Property

    Private _IOTypeId As String
    Public Property IOTypeId() As String
        Get
            Return _IOTypeId
        End Get
        Set(ByVal value As String)
            _IOTypeId = value
        End Set
    End Property

    Private _ProcessParamTypeId As String
    Public Property ProcessParamTypeId() As String
        Get
            Return _ProcessParamTypeId
        End Get
        Set(ByVal value As String)
            _ProcessParamTypeId = value
        End Set
    End Property
End Class
