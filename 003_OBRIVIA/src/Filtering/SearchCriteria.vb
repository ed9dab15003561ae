Namespace Filtering
    ''' <summary>
    ''' A saved search as the search box shows it: its object and collection, its name and icon, its place and
    ''' whether it is on for the user, the number of rows found and its clause.
    ''' </summary>
    Public Class SearchCriteria
        Public Property CollectionName As String
        Public Property ObjectName As String
        Public Property SearchId As String
        Public Property Descrip As String
        Public Property IconClass As String
        Public Property Count As Integer
        Public Property Order As Integer
        Public Property Filter As String
        Public Property Active As Boolean
    End Class
End Namespace
