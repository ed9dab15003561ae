Imports OBRIVIA
Imports OBRIVIA.Caching
Imports OBRIVIA.Data
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Filtering
Imports OBRIVIA.Utilities.Cryptography
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.SQL
Imports OBRIVIA.Web

''' <summary>
''' The search SQL of part 003 and the saved searches of a user. Each test configures its own objects over tables of
''' its own: people (Id, Name, Tags, CatId, BId, Born, Vip) whose CatId is a combo over a table of categories and
''' whose BId relates them to an object of teams; the admin's configuration token is the mock token.
''' </summary>
Public Class SearchTests
    Inherits ProgramTest

    ''' <summary>
    ''' Each test instance gets its own prefix of "s" plus eight hex digits of a new Guid, so the
    ''' tables named T &amp; "a", T &amp; "b" and T &amp; "c" never collide with those of another
    ''' test.
    ''' </summary>
    Private ReadOnly T As String = Database.Mark("s" & Guid.NewGuid().ToString("N").Substring(0, 8))
    ''' <summary>
    ''' A random user id for the search calls; nothing here inserts it into AspNetUsers, so it
    ''' carries only the user's saved-search settings.
    ''' </summary>
    Private ReadOnly UserId As String = Database.Mark(Guid.NewGuid().ToString())

    ''' <summary>
    ''' The item object and the table of people share this name; its collection is this name plus
    ''' "s".
    ''' </summary>
    Private ReadOnly Property People As String
        Get
            Return T & "a"
        End Get
    End Property

    ''' <summary>
    ''' The item object and the table of teams; the relation on People's BId points at its
    ''' collection, this name plus "s".
    ''' </summary>
    Private ReadOnly Property Teams As String
        Get
            Return T & "b"
        End Get
    End Property

    ''' <summary>The two objects and their rows, then the admin's token over them (with the given rows first).</summary>
    Private Sub Configure(ParamArray more() As String)
        ' The categories table behind the CatId combo; its ComboSentence orders by Label, so Blue
        ' (2) is listed before Red (1).
        Database.Execute("CREATE TABLE " & T & "c (Id int NOT NULL PRIMARY KEY, Label varchar(50) NOT NULL)")
        Database.Execute("INSERT INTO " & T & "c VALUES (1, 'Red'), (2, 'Blue')")
        Database.Execute("CREATE TABLE " & Teams & " (Id int NOT NULL PRIMARY KEY, Title varchar(50) NOT NULL)")
        Database.Execute("INSERT INTO " & Teams & " VALUES (1, 'Alpha'), (2, 'Beta')")
        Database.Execute("CREATE TABLE " & People & " (Id int NOT NULL PRIMARY KEY, Name varchar(50) NOT NULL, Tags varchar(100) NULL, CatId int NULL, BId int NULL, Born date NULL, Vip tinyint(1) NOT NULL DEFAULT 0)")
        ' The three rows that every filter expectation is traced against: Id 1 has tags x;y,
        ' category 1, team 1, born 2000-01-10 and Vip 1; Id 2 has y, 2, 2, 1990-05-01 and 0; Id 3
        ' has x;z, 1, 2, 2010-07-20 and 0.
        Database.Execute("INSERT INTO " & People & " VALUES (1, 'Alice', 'x;y', 1, 1, '2000-01-10', 1), (2, 'Bob', 'y', 2, 2, '1990-05-01', 0), (3, 'Carla', 'x;z', 1, 2, '2010-07-20', 0)")
        ' Each object gets a collection row (name plus "s", IsCollection 1, the item as
        ' DefaultChild) and an item row whose parent is that collection; both read the object's
        ' own table keyed by Id.
        For Each o As String In {People, Teams}
            Database.Execute("INSERT INTO ConfigObjects (ObjectName, Description, IsCollection, DefaultChild, TableName, KeyFields) VALUES (@p0, 'List', 1, @p1, @p1, 'Id')", o & "s", o)
            Database.Execute("INSERT INTO ConfigObjects (ObjectName, Description, IsCollection, ParentName, TableName, KeyFields, WhereClause) VALUES (@p0, 'Item', 0, @p1, @p0, 'Id', '')", o, o & "s")
        Next
        ' CatId becomes a combo whose value field is Id and whose display field is Label, which
        ' lets a text filter of "Red" keep the rows of category 1.
        Database.Execute("INSERT INTO ConfigObjectProperties (ObjectName, PropertyName, Label, TypeId, ComboSentence, SQLValueField, SQLDisplayField) VALUES (@p0, 'CatId', 'Category', 'combo', @p1, 'Id', 'Label')", People, "SELECT Id, Label FROM " & T & "c ORDER BY Label")
        ' The ';' separator makes the list filters split a stored value such as 'x;y' into its
        ' items.
        Database.Execute("INSERT INTO ConfigObjectProperties (ObjectName, PropertyName, Label, TypeId, `Separator`) VALUES (@p0, 'Tags', 'Tags', 'text', ';')", People)
        ' Relates People to the Teams collection through BId=Id; filter paths such as People|Teams
        ' follow this row.
        Database.Execute("INSERT INTO ConfigObjectRelations (ParentName, ObjectName, Relation) VALUES (@p0, @p1, 'BId=Id')", People, Teams & "s")
        ' Extra statements run after the objects exist, with @p0 bound to the prefix and @p1 to
        ' the admin's id; for example, CONCAT(@p0, 'b') yields the Teams object's name.
        For Each sql As String In more
            Database.Execute(sql, T, Admin())
        Next
        ' Dropping the cached objects configuration makes the rows just inserted be read, rather
        ' than a configuration cached before them.
        MyCache.RemoveItem(OBRIVIA.Globalization.Localization.ObjectsConfigCacheKey)
        HttpContextManager.SetCurrentContext(Nothing, "admin")
        ' The token is created last, after every configuration row is in place.
        HttpContextManager.MockConfToken = GlobalVars.CreateConfToken("admin")
    End Sub

    Private Shared Function Admin() As String
        Return Database.Scalar("SELECT Id FROM AspNetUsers WHERE UserName = 'admin'").ToString()
    End Function

    ''' <summary>A saved search of a collection over the given properties (object, property, path).</summary>
    Private Function SaveSearch(collection As String, name As String, enabled As Boolean, ParamArray properties()() As String) As String
        ' Inserts the search row, then its criteria row with a fixed icon and the enabled flag,
        ' then one property row per (object, property, path) triple, with PropertyOrder taken from
        ' the triple's index (0, 1, …).
        Dim id As String = Database.Mark(Guid.NewGuid().ToString())
        Database.Execute("INSERT INTO ConfigObjectSearches (SearchId, ObjectName, SearchName, SearchType) VALUES (@p0, @p1, @p2, 'search')", id, collection, name)
        Database.Execute("INSERT INTO SearchCriterias (SearchId, IconClass, EnableByDefault) VALUES (@p0, 'fa-search', @p1)", id, enabled)
        For i As Integer = 0 To properties.Length - 1
            Database.Execute("INSERT INTO ConfigObjectSearchProperties (SearchId, ObjectName, PropertyName, ObjectPath, PropertyOrder) VALUES (@p0, @p1, @p2, @p3, @p4)", id, properties(i)(0), properties(i)(1), properties(i)(2), i)
        Next
        Return id
    End Function

    Private Function Filter(objectName As String, propertyName As String, path As String, value As String, type As String) As filterHelper
        Return New filterHelper With {.ObjectName = objectName, .ObjectProperty = propertyName, .ObjectPath = path, .Value = value, .FilterType = type}
    End Function

    ''' <summary>The ids of the people that a WHERE clause keeps, read through the data layer.</summary>
    Private Function Ids(where As String) As Integer()
        ' The clause is appended directly after "WHERE", with no space, so it has to begin with a
        ' space or a bracket. Ids come back ordered, so the tests compare them as exact arrays.
        Dim dm As New DataManager("DataConnectionString")
        Return dm.DataTable("SELECT Id FROM " & People & " WHERE" & where & " ORDER BY Id").Rows.Cast(Of DataRow).Select(Function(r) CInt(r("Id"))).ToArray()
    End Function

    <Fact>
    Public Sub SearchWhereKeepsTheRowsMatchingEveryFilterOverPropertiesLookupsAndRelations()
        Configure()
        Dim where As String = Search.GetSearchWhere(Nothing, "filter", {
            Filter(People, "Name", People, "a", "text"),
            Filter(Teams, "Title", People & "|" & Teams, "Beta", "text"),
            Filter(People, "CatId", People, "Red", "text")}, People, UserId)
        Assert.Contains("EXISTS", where)
        Assert.Equal({3}, Ids(where))
    End Sub

    ''' <summary>
    ''' Range values are "low|high", and an empty side leaves that end open. Both ends are
    ''' inclusive: "2|" keeps 2 and 3, and the datetime bounds 1990-05-01 and 2000-01-10 keep both
    ''' Id 2 and Id 1. listall x|y keeps only Id 1 (x;y), while listany y|z keeps all three rows.
    ''' </summary>
    <Theory>
    <InlineData("range", "Id", "2|", "2,3")>
    <InlineData("range", "Id", "|1", "1")>
    <InlineData("daterange", "Born", "2000-01-01|2005-12-31", "1")>
    <InlineData("datetimerange", "Born", "1990-05-01 00:00:00|2000-01-10 00:00:00", "1,2")>
    <InlineData("text", "Born", "1990-05-01", "2")>
    <InlineData("listall", "Tags", "x|y", "1")>
    <InlineData("listany", "Tags", "y|z", "1,2,3")>
    <InlineData("listany", "Tags", "z", "3")>
    <InlineData("combo", "CatId", "2", "2")>
    <InlineData("check", "Vip", "1", "1")>
    Public Sub EachFilterTypeComparesTheColumnItsOwnWay(type As String, propertyName As String, value As String, expected As String)
        Configure()
        Dim where As String = Search.GetSearchWhere(Nothing, "filter", {Filter(People, propertyName, People, value, type)}, People, UserId)
        Assert.Equal(expected, String.Join(",", Ids(where)))
    End Sub

    ''' <summary>
    ''' A property the object does not define raises a LocalizedException whose message names the
    ''' object.
    ''' </summary>
    <Fact>
    Public Sub ASearchOverAPropertyTheObjectLacksFailsNamingTheObject()
        Configure()
        Dim ex As LocalizedException = Assert.Throws(Of LocalizedException)(Function() Search.GetSearchWhere(Nothing, "filter", {Filter(People, "Nothing", People, "x", "text")}, People, UserId))
        Assert.Contains(People, ex.Message)
    End Sub

    ''' <summary>
    ''' "Beta" matches no name but does match the title of team 2, so the decrypted filter keeps Ids
    ''' 2 and 3. A fragment of the first row's name keeps only Id 1, so the text is tried against
    ''' each saved property.
    ''' </summary>
    <Fact>
    Public Sub SavedSearchesOfAUserFindTheTextInTheirPropertiesAndKeepTheirClause()
        Configure()
        Dim id As String = SaveSearch(People & "s", "People", True, {People, "Name", People}, {Teams, "Title", People & "|" & Teams})
        Dim found As BaseCollection = Search.GetSearchCriterias(UserId, "Beta", People & "s")
        Dim item As SearchCriteria = DirectCast(found(id), SearchCriteria)
        Assert.Equal(People & "s", item.CollectionName)
        Assert.Equal(People, item.ObjectName)
        Assert.Equal("People", item.Descrip)
        Assert.Equal("fa-search", item.IconClass)
        Assert.Equal(1, item.Order)
        Assert.Equal({2, 3}, Ids(New Encryption().DeCrypt(item.Filter)))
        ' Reading the criterias stores the built clause in SearchClause.
        Assert.NotNull(Database.Scalar("SELECT SearchClause FROM SearchCriterias WHERE SearchId = @p0", id))
        Dim again As SearchCriteria = DirectCast(Search.GetSearchCriterias(UserId, "Ali", People & "s")(id), SearchCriteria)
        Assert.Equal({1}, Ids(New Encryption().DeCrypt(again.Filter)))
        ' A saved search id with the "search" type combines with a further filter on the name,
        ' keeping only Id 1.
        Assert.Equal({1}, Ids(Search.GetSearchWhere(id, "search", {Filter(People, "Name", People, "lic", "text")}, People, UserId)))
    End Sub

    <Fact>
    Public Sub SavedSearchesOfACollectionTheUserMayNotViewAreLeftOut()
        ' Denies the admin, whose token is the current one, the Teams collection (CONCAT gives T &
        ' "b"), so searches over that collection are dropped both from the criteria list and from
        ' the settings.
        Configure("INSERT INTO SecurityObjects (PrincipalType, PrincipalId, ObjectName, CanViewCollection) VALUES ('User', @p1, CONCAT(@p0, 'b'), 0)")
        Dim shown As String = SaveSearch(People & "s", "People", True, {People, "Name", People})
        Dim hidden As String = SaveSearch(Teams & "s", "Teams", True, {Teams, "Title", Teams})
        Assert.True(Search.GetSearchCriterias(UserId, "x", People & "s").ContainsKey(shown))
        Assert.Empty(Search.GetSearchCriterias(UserId, "x", Teams & "s"))
        Assert.False(Search.GetUserSearchCriteriaSettings(UserId).ContainsKey(hidden))
    End Sub

    <Fact>
    Public Sub ASavedSearchWithoutPropertiesFails()
        Configure()
        ' A saved search with no property rows makes reading the criterias throw a
        ' LocalizedException.
        SaveSearch(People & "s", "Empty", True)
        Assert.Throws(Of LocalizedException)(Function() Search.GetSearchCriterias(UserId, "x", People & "s"))
    End Sub

    <Fact>
    Public Sub UserSettingsKeepTheOrderAndTheCheckOfEachSearch()
        Configure()
        ' The names carry the prefix so they stay unique among the searches of other tests.
        Dim first As String = SaveSearch(People & "s", T & " 1", True, {People, "Name", People})
        Dim second As String = SaveSearch(People & "s", T & " 2", False, {People, "Name", People})
        Dim settings As BaseCollection = Search.GetUserSearchCriteriaSettings(UserId)
        Assert.True(DirectCast(settings(first), SearchCriteria).Active)
        Assert.False(DirectCast(settings(second), SearchCriteria).Active)
        Assert.True(DirectCast(settings(first), SearchCriteria).Order < DirectCast(settings(second), SearchCriteria).Order)

        ' Each pair holds a search id and its new position: second goes to 1 and first to 2. The
        ' settings keys come back in that order.
        Dim ordered As DataTable = SQLUtilities.ArrayToDatatable(New Object() {New KeyValuePairs(second, 1), New KeyValuePairs(first, 2)})
        Assert.True(Search.SaveUserSearchCriteriaOrder(UserId, ordered))
        Assert.True(Search.SaveUserSearchCriteriaCheck(UserId, second, True))
        Assert.True(Search.SaveUserSearchCriteriaCheck(UserId, first, False))
        settings = Search.GetUserSearchCriteriaSettings(UserId)
        Assert.Equal({second, first}, settings.Keys.Cast(Of String).Take(2).ToArray())
        Assert.True(DirectCast(settings(second), SearchCriteria).Active)
        Assert.False(DirectCast(settings(first), SearchCriteria).Active)
        ' Only the search whose check is on is returned as a criteria.
        Assert.Equal({second}, Search.GetSearchCriterias(UserId, "x", People & "s").Keys.Cast(Of String).ToArray())
    End Sub

    <Fact>
    Public Sub ACheckOfASearchIdThatIsNoGuidFails()
        Configure()
        ' A search id that does not parse as a Guid raises a LocalizedException before anything is
        ' saved.
        Assert.Throws(Of LocalizedException)(Function() Search.SaveUserSearchCriteriaCheck(UserId, "not a guid", True))
    End Sub

End Class
