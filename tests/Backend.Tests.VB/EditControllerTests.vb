Imports System.Web.Mvc
Imports OBRIVIA.Controlers.UI
Imports OBRIVIA.Processing
Imports OBRIVIA.UI
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

''' <summary>A form process that EditControllerTests names as a property's on-change process.</summary>
Public Class FormTestProcesses
    ''' <summary>
    ''' Returns one FormAction for the property that changed. Its new value is that property's form
    ''' value in upper case, followed by the entity's IsNew flag as text. For example, "abc" on an
    ''' existing row gives "ABC" &amp; CStr(False) = "ABCFalse".
    ''' </summary>
    Public Shared Function Shout(aSender As ProcessManager.FormSender, ByRef Ret As ProcessManager.ProcessHelper) As List(Of ProcessManager.FormAction)
        Return New List(Of ProcessManager.FormAction) From {New ProcessManager.FormAction With {.PropertyName = aSender.PropertyName, .changeValue = True,
            .newValue = CStr(aSender.FormValues(aSender.PropertyName)).ToUpper() & CStr(DirectCast(aSender.Entity, OBRIVIA.Objects.EntityObject).IsNew)}}
    End Function
End Class

''' <summary>The edit forms' jobs: the designer's changes, the dependencies they save and process, and validation.</summary>
Public Class EditControllerTests
    Inherits SignedInTest

    <Fact>
    Public Sub DesignerChangesTheFormAndItsDependenciesActOnTheValues()
        Dim t As String = ObjectsTests.NewObject()
        SignIn()
        Dim c As New EditController()
        ' The property is detached, so the form gets a "Note" field that the object's table has no
        ' column for. Its label is "A note".
        Assert.True(Data(Of Boolean)(c.AddNewDetachedProperty(t, "Note", "A note")))
        ' The size goes to ConfigObjectProperties, where the Width column is read back directly in
        ' the next check.
        Assert.True(Data(Of Boolean)(c.ResizeProperties("object", {New Edit.PropertyResize With {.ObjectName = t, .PropertyName = "Note", .PositionX = 6, .PositionY = 4, .Width = 6, .Height = 2}})))
        Assert.Equal(6L, CLng(Database.Scalar("SELECT Width FROM ConfigObjectProperties WHERE ObjectName = @p0 AND PropertyName = 'Note'", t)))
        Assert.Equal("A note", Data(Of OBRIVIA.Objects.Settings.ObjectPropertyCollection)(c.GetEditConfig(t))("Note").Label)
        ' The dependency fills {Name} in the SQL from the form's values. EnabledValues lists
        ' Name's values separated by "|" ("a" or "b"), and a Name of "z" hides Note.
        Dim dep As New Edit.DependencyHelper With {.DependantPropertyName = "Note", .SQLValue = "SELECT UPPER('{Name}')", .EnabledValues = "a|b", .HiddenValues = "z"}
        Assert.True(Data(Of Boolean)(c.SaveDependenciesConfig(t, Nothing, Nothing, "Name", {dep})))
        ' With Name "a", the SQL gives UPPER('a') = "A", "a" is among "a|b", and it is not "z". So
        ' Note comes back enabled and visible.
        Dim r = Data(Of List(Of BaseCollection))(c.ProcessDependencies(t, Nothing, Nothing, "Name", {Pair("Name", "a")}))
        Assert.Equal("A", r.Single()("Value").ToString())
        Assert.True(CBool(r.Single()("Enabled")))
        Assert.True(CBool(r.Single()("Visible")))
        ' "z" is not among "a|b", so Note is disabled, and it matches the hidden value, so it is
        ' also invisible.
        r = Data(Of List(Of BaseCollection))(c.ProcessDependencies(t, Nothing, Nothing, "Name", {Pair("Name", "z")}))
        Assert.False(CBool(r.Single()("Enabled")))
        Assert.False(CBool(r.Single()("Visible")))
        ' An existing record keeps its values: only the states come back.
        r = Data(Of List(Of BaseCollection))(c.ProcessAllDependencies(t, Nothing, Nothing, False, True, {Pair("Name", "a")}))
        Assert.False(r.Single().ContainsKey("Value"))
    End Sub

    <Fact>
    Public Sub AFormsLoadProcessEnablesTheBlankKeyOfANewRecord()
        Dim t As String = ObjectsTests.NewObject()
        ' The cached object settings are dropped on the next line so that the new load process
        ' name is read back from ConfigObjects.
        Database.Execute("UPDATE ConfigObjects SET LoadProcessName = 'UnlockKeyFieldsLoadProcess' WHERE ObjectName = @p0", t)
        OBRIVIA.Caching.MyCache.RemoveItem(OBRIVIA.Globalization.Localization.ObjectsConfigCacheKey)
        SignIn()
        Dim c As New EditController()
        ' On a new record with a blank Id, the load process returns a single action that turns the
        ' Id field on. Once the Id has a value ("7"), it returns no actions.
        Dim r = Data(Of List(Of BaseCollection))(c.ProcessAllDependencies(t, Nothing, Nothing, True, False, {Pair("Id", ""), Pair("Name", "a")}))
        Assert.Equal("Id", r.Single()("PropertyName"))
        Assert.True(r.Single()("changeEnabled") AndAlso r.Single()("newEnabled"))
        Assert.Empty(Data(Of List(Of BaseCollection))(c.ProcessAllDependencies(t, Nothing, Nothing, True, False, {Pair("Id", "7"), Pair("Name", "a")})))
    End Sub

    <Fact>
    Public Sub APropertysOnChangeProcessActsOnTheFormsValues()
        Dim t As String = ObjectsTests.NewObject()
        Database.Execute("INSERT INTO " & t & " (Name) VALUES ('a')")
        ' The process is registered by assembly file, class and method name. The class here is
        ' named without a namespace.
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_file, cpr_class_name, cpr_method_name) VALUES (@p0, 'Backend.Tests.VB.dll', 'FormTestProcesses', 'Shout')", t & "Shout")
        ' This makes Shout the process that runs when Name changes. The cache is cleared
        ' afterwards so that the change is seen.
        Database.Execute("UPDATE ConfigObjectProperties SET OnChangeProcessName = @p1 WHERE ObjectName = @p0 AND PropertyName = 'Name'", t, t & "Shout")
        OBRIVIA.Caching.MyCache.RemoveItem(OBRIVIA.Globalization.Localization.ObjectsConfigCacheKey)
        SignIn()
        Dim id As Object = Database.Scalar("SELECT Id FROM " & t)
        ' The form carries the row's existing Id, so the entity Shout sees is not new, and the
        ' value ends in "False".
        Dim r = Data(Of List(Of BaseCollection))(New EditController().ProcessDependencies(t, Nothing, Nothing, "Name", {Pair("Id", id.ToString()), Pair("Name", "abc")}))
        Assert.Equal("Name", r.Single()("PropertyName"))
        Assert.Equal("ABCFalse", r.Single()("newValue"))
    End Sub

    <Fact>
    Public Sub CombosListAndNameTheRowsOfAView()
        Dim t As String = ObjectsTests.NewObject()
        Database.Execute("INSERT INTO " & t & " (Name) VALUES ('apple'), ('pear'), ('plum')")
        SignIn()
        Dim c As New EditController()
        ' The search "p" matches anywhere in the name, so "apple" comes back with "pear" and
        ' "plum". The order is not fixed, so the names are sorted before comparing.
        Dim rows = Data(Of List(Of BaseCollection))(c.GetComboDataView(t, "All", "Name", "p", 1, "10", Nothing, Nothing, Nothing))
        Assert.Equal({"apple", "pear", "plum"}, rows.Select(Function(x) x("Name").ToString()).OrderBy(Function(x) x).ToArray())
        ' "lu" occurs only inside "plum".
        rows = Data(Of List(Of BaseCollection))(c.GetComboDataView(t, "All", "Name", "lu", 1, "10", Nothing, Nothing, Nothing))
        Assert.Equal("plum", rows.Single()("Name").ToString())
        Dim id As Object = Database.Scalar("SELECT Id FROM " & t & " WHERE Name = 'pear'")
        ' GetComboTextByView turns a key value back into the text the view shows, here the Name of
        ' the row with that Id.
        Assert.Equal("pear", Data(Of String)(c.GetComboTextByView(t, "All", "Id", id.ToString())))
    End Sub

End Class
