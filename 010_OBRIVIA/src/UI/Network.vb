Imports OBRIVIA.Objects
Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>
    ''' A network of records, opened a node at a time: first the rows of a collection, then, for a node, the rows related
    ''' to its record (its object's relations), joined to it by edges. Nodes are numbered on from the client's highest id.
    ''' </summary>
    Public NotInheritable Class Network

        Private Sub New()
        End Sub

        ''' <summary>One node: its number, label (the module's Labels column, else the key), its record and, with details, the row.</summary>
        Public Class NetworkNode
            Public Id As Integer
            Public Label As String
            Public ObjectName As String
            Public ObjectWhere As String
            Public Data As BaseCollection
        End Class

        ''' <summary>An edge from a node to one of its related records, labelled with the related collection's description.</summary>
        Public Class NetworkEdge
            Public From As Integer
            Public [To] As Integer
            Public Label As String
        End Class

        ''' <summary>The new nodes and edges and the highest node number given.</summary>
        Public Class NetworkData
            Public Nodes As New List(Of NetworkNode)
            Public Edges As New List(Of NetworkEdge)
            Public MaxId As Integer
        End Class

        ''' <summary>
        ''' Without ParentObjectName, the rows of ObjectName and ObjectWhere; else the rows related to the record
        ''' ParentObjectName/ParentObjectWhere (node ParentId), of the relation to ObjectName only when it is given. Details
        ''' adds each row's values; the new nodes are numbered from MaxId + 1.
        ''' </summary>
        Public Shared Function GetData(ObjectName As String, ObjectWhere As String, ModuleName As String, Details As Boolean, ParentId As Integer, MaxId As Integer,
                                       ParentObjectName As String, ParentObjectWhere As String) As NetworkData
            Dim label As String = If(Util.IsBlank(ModuleName), Nothing, Chart.ModuleOf(ModuleName).Labels)
            Dim data As New NetworkData With {.MaxId = MaxId}
            If Util.IsBlank(ParentObjectName) Then
                Dim coll As New EntityCollection(ObjectName, ObjectWhere, GlobalVars.ConfToken)
                If Not coll.CanView() Then Throw New Exceptions.LocalizedException(New UnauthorizedAccessException(ObjectName))
                Add(data, coll, label, Details, 0)
                Return data
            End If
            Dim parent As New EntityObject(ParentObjectName, ParentObjectWhere, GlobalVars.ConfToken)
            If Not parent.CanView() Then Throw New Exceptions.LocalizedException(New UnauthorizedAccessException(ParentObjectName))
            For Each r As ObjectRelationsSettings In parent.Configuration.RelatedObjects.Values
                If Util.IsBlank(ObjectName) OrElse String.Equals(ObjectName, r.ChildCollection, StringComparison.OrdinalIgnoreCase) Then
                    Dim coll As EntityCollection = parent.RelatedObjects(r.ChildCollection)
                    If coll.CanView() Then Add(data, coll, label, Details, ParentId)
                End If
            Next
            Return data
        End Function

        ''' <summary>A node for each row of coll, with an edge from parentId (0: none).</summary>
        Private Shared Sub Add(data As NetworkData, coll As EntityCollection, label As String, details As Boolean, parentId As Integer)
            For Each row As BaseCollection In List.PageRows(coll.DataManager, List.ListSql(coll, Nothing), 0, 0, Nothing, coll.Name, False)
                data.MaxId += 1
                data.Nodes.Add(New NetworkNode With {.Id = data.MaxId, .Label = If(Chart.Text(row, label), row("ObjectWhere").ToString()),
                    .ObjectName = coll.ChildConfiguration.ObjectName, .ObjectWhere = row("ObjectWhere").ToString(), .Data = If(details, row, Nothing)})
                If parentId > 0 Then data.Edges.Add(New NetworkEdge With {.From = parentId, .[To] = data.MaxId, .Label = coll.Configuration.Description})
            Next
        End Sub

    End Class

End Namespace
