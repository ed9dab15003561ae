Imports OBRIVIA.Objects
Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>The collections a record is related to (its object's relations), with how many of their rows are its.</summary>
    Public NotInheritable Class ObjectsRelations

        Private Sub New()
        End Sub

        ''' <summary>One related collection: its name, description, the where of the record's rows in it, their count and, when asked, the rows.</summary>
        Public Class Relation
            Public ObjectName As String
            Public Description As String
            Public ObjectWhere As String
            Public Count As Integer
            Public Rows As List(Of BaseCollection)
        End Class

        ''' <summary>
        ''' The related collections of the record ObjectName/ObjectWhere that the user may see; with Mode "rows" each with
        ''' its rows too (at most the module's PageSize; 0: all).
        ''' </summary>
        Public Shared Function GetHTML(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String, Mode As String) As List(Of Relation)
            Dim size As Integer = If(Util.IsBlank(ModuleName), 0, Math.Max(0, Chart.ModuleOf(ModuleName).PageSize))
            Dim entity As New EntityObject(ObjectName, ObjectWhere, GlobalVars.ConfToken)
            If Not entity.CanView() Then Throw New Exceptions.LocalizedException(New UnauthorizedAccessException(ObjectName))
            Dim found As New List(Of Relation)
            For Each r As ObjectRelationsSettings In entity.Configuration.RelatedObjects.Values
                Dim coll As EntityCollection = entity.RelatedObjects(r.ChildCollection)
                If Not coll.CanView() Then Continue For
                Dim sql As String = List.ListSql(coll, Nothing)
                Dim count As Object = coll.DataManager.GetValue("SELECT COUNT(*) FROM (" & sql & ") c")
                If coll.DataManager.LastException IsNot Nothing Then Throw coll.DataManager.LastException
                found.Add(New Relation With {.ObjectName = r.ChildCollection, .Description = coll.Configuration.Description, .ObjectWhere = coll.ObjectWhere, .Count = CInt(count),
                    .Rows = If(String.Equals(Mode, "rows", StringComparison.OrdinalIgnoreCase), List.PageRows(coll.DataManager, sql, 0, size, Nothing, r.ChildCollection, False), Nothing)})
            Next
            Return found
        End Function

    End Class

End Namespace
