''' <summary>
''' A serializable parameter collection that adds nothing to ObjectPropertyCollection.
''' </summary>
<Serializable()>
Public Class ProcessParamCollection
    Inherits ObjectPropertyCollection
End Class
