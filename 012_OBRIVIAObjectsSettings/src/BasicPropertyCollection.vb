Imports System.Security.Permissions
Imports OBRIVIA.Utilities.General

''' <summary>
''' Adds no members; storage and lookup all come from ClassCollection.
''' </summary>
<Serializable>
Public Class BasicPropertyCollection
    Inherits ClassCollection(Of BasicProperty)

End Class
