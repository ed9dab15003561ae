Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Objects
Imports OBRIVIA.Processing

''' <summary>Processes that EntityTests configures in ConfigProcesses.</summary>
Public Class EntityTestProcesses

    ''' <summary>
    ''' NewName is repeated Times times: "ab" and 2 give "abab". The value is copied into Ret.Data,
    ''' and the result of Update is returned, so a failed save makes the process fail. The test
    ''' passes Times before NewName, so the arguments are matched by name.
    ''' </summary>
    Public Shared Function Rename(Entity As EntityObject, NewName As String, Times As Integer, ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        Entity("Name") = String.Concat(Enumerable.Repeat(NewName, Times))
        Ret.Data("Name") = Entity("Name")
        Return Entity.Update()
    End Function

    Public Shared Function CountRows(Entity As EntityCollection, ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        ' The collection here is the one the process was run on, already narrowed by its where.
        ' Names are sorted so that the joined text is stable, for example "a1,a2".
        Ret.Data("Count") = Entity.Count
        Ret.Data("Names") = String.Join(",", Entity.Select(Function(e) CStr(e("Name"))).OrderBy(Function(n) n))
        Return True
    End Function

    Public Shared Function Notify(Entity As EntityObject, ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        Ret.SuccessMessage = "saved " & CStr(Entity("Name"))
        Return True
    End Function

    Public Shared Function Fail(Entity As EntityObject, ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        ' Throws instead of returning False. The runner is expected to report it as Success False,
        ' with this exception in LastException.
        Throw New InvalidOperationException("refused " & CStr(Entity("Name")))
    End Function

End Class

Public Class EntityTests
    Inherits ProgramTest

    ''' <summary>A collection (name & "s") and its entity over a table of the test's own, as ObjectsTests makes them.</summary>
    Private Shared Function NewObject() As String
        Return ObjectsTests.NewObject()
    End Function

    ''' <summary>A new object (as NewObject) whose table holds one row of each name.</summary>
    Private Shared Function NewObjectWith(ParamArray names As String()) As String
        Dim t As String = NewObject()
        For Each n As String In names
            ' The name is passed as a parameter. Only the table name is joined into the SQL text.
            Database.Execute("INSERT INTO " & t & " (Name) VALUES (@p0)", n)
        Next
        Return t
    End Function

    <Fact>
    Public Sub AnEntityIsInsertedLoadedUpdatedAndDeleted()
        Dim t As String = NewObject()
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        ' An entity built without a where is new.
        Dim item As New EntityObject(t, token)
        Assert.True(item.IsNew)
        item("Name") = "first"
        ' The assertion message shows LastException, so a failed insert explains itself.
        Assert.True(item.Insert(), If(item.LastException Is Nothing, "", item.LastException.ToString()))
        ' After the insert, the entity holds the Id the table generated.
        Dim id As Integer = CInt(item("Id"))
        Dim loaded As New EntityObject(t, "Id = " & id, token)
        Assert.False(loaded.IsNew)
        Assert.Equal("first", loaded("Name"))
        ' KeyWhereString quotes the key column in backticks and the value in single quotes. An Id
        ' of 5 gives "`Id` = '5'".
        Assert.Equal("`Id` = '" & id & "'", loaded.KeyWhereString)
        Assert.True(loaded.Properties().ContainsKey("Name"))
        loaded("Name") = "second"
        Assert.True(loaded.UpdateProcess(OBRIVIA.Objects.Settings.ObjectSettings.eUpdateType.Standard, Nothing))
        Assert.Equal("second", Database.Scalar("SELECT Name FROM " & t & " WHERE Id = @p0", id))
        Assert.True(loaded.Delete())
        Assert.Equal(0L, CLng(Database.Scalar("SELECT COUNT(*) FROM " & t)))
        ' Loading by an Id that was deleted gives a new entity rather than throwing.
        Assert.True(New EntityObject(t, "Id = " & id, token).IsNew)
    End Sub

    <Fact>
    Public Sub WithoutTheRightNothingIsWritten()
        Dim t As String = NewObject()
        Database.Execute("INSERT INTO " & t & " (Name) VALUES ('kept')")
        ' The row denies insert, update and delete on the object to the principal 'System' with an
        ' empty id. The admin token below is refused all three.
        Database.Execute("INSERT INTO SecurityObjects (PrincipalType, PrincipalId, ObjectName, CanInsert, CanUpdate, CanDelete) VALUES ('System', '', @p0, 0, 0, 0)", t)
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        Dim item As New EntityObject(t, token)
        item("Name") = "refused"
        Assert.False(item.CanInsert())
        Assert.False(item.Insert())
        ' A refused write returns False and leaves an UnauthorizedAccessException in
        ' LastException, without throwing.
        Assert.IsType(Of UnauthorizedAccessException)(item.LastException)
        Dim kept As New EntityObject(t, "Name = 'kept'", token)
        kept("Name") = "changed"
        Assert.False(kept.Update())
        Assert.False(kept.Delete())
        Assert.Equal("kept", Database.Scalar("SELECT Name FROM " & t))
    End Sub

    <Fact>
    Public Sub ACollectionReadsItsRowsByWhereAndPage()
        Dim t As String = NewObject()
        Database.Execute("INSERT INTO " & t & " (Name) VALUES ('a1'), ('a2'), ('a3'), ('b1')")
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        ' The collection is named with the object name and "s". Its where keeps a1, a2 and a3 out
        ' of the four rows.
        Dim items As New EntityCollection(t & "s", "Name LIKE 'a%'", token)
        Assert.Equal(3, items.Count)
        ' Pages count from 0. With a size of 2 and "Name DESC", page 0 holds a3 and a2, and page 1
        ' holds only a1.
        Dim page As DataTable = items.GetPageData(1, 2, False, "Name DESC")
        Assert.Equal(1, page.Rows.Count)
        Assert.Equal("a1", page.Rows(0)("Name"))
        Assert.Equal({"a1", "a2", "a3"}, items.Select(Function(e) CStr(e("Name"))).OrderBy(Function(n) n).ToArray())
        ' The extra where "Name <> 'a2'" is applied on top of the collection's own "Name LIKE
        ' 'a%'". That leaves a1 and a3, ordered by Name.
        Dim view As DataTable = items.GetDataView("All", 0, 0, "Name <> 'a2'", "Name")
        Assert.Equal({"a1", "a3"}, view.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Name"))).ToArray())
    End Sub

    <Fact>
    Public Sub AProcessRunsByNameOnAnEntity()
        Dim t As String = NewObject()
        Database.Execute("INSERT INTO " & t & " (Name) VALUES ('old')")
        ' One class name has a namespace and the other has none. Both processes run, so either
        ' form is found.
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_file, cpr_class_name, cpr_method_name) VALUES (@p0, 'Backend.Tests.VB.dll', 'Backend.Tests.EntityTestProcesses', 'Rename'), (@p1, 'Backend.Tests.VB.dll', 'EntityTestProcesses', 'Fail')", t & "Rename", t & "Fail")
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        Dim item As New EntityObject(t, "Name = 'old'", token)
        ' The last argument of run is True, as in every run in this test.
        Dim ok As ProcessManager.ProcessHelper = New ProcessManager(t & "Rename", token).run(item, {New OBRIVIA.Utilities.General.KeyValuePairs("Times", "2"), New OBRIVIA.Utilities.General.KeyValuePairs("NewName", "ab")}, True)
        Assert.True(ok.Success, If(ok.LastException Is Nothing, "", ok.LastException.ToString()))
        Assert.Equal("abab", ok.Data("Name"))
        Assert.Equal("abab", Database.Scalar("SELECT Name FROM " & t))
        Dim failed As ProcessManager.ProcessHelper = New ProcessManager(t & "Fail", token).run(item, Nothing, True)
        Assert.False(failed.Success)
        Assert.IsType(Of InvalidOperationException)(failed.LastException)
        ' The message holds "abab", which shows that Fail received the same entity Rename had just
        ' saved.
        Assert.Equal("refused abab", failed.LastException.Message)
        ' The row denies running the Rename process on this object to the 'System' principal. A
        ' fresh admin token is then refused with an UnauthorizedAccessException.
        Database.Execute("INSERT INTO SecurityProcesses VALUES ('System', '', @p0, @p1, 0, NULL)", t, t & "Rename")
        Dim denied As ProcessManager.ProcessHelper = New ProcessManager(t & "Rename", OBRIVIA.Web.GlobalVars.CreateConfToken("admin")).run(item, Nothing, True)
        Assert.False(denied.Success)
        Assert.IsType(Of UnauthorizedAccessException)(denied.LastException)
    End Sub

    <Fact>
    Public Sub AProcessRunsOnACollectionAndFromItsCode()
        Dim t As String = NewObject()
        Database.Execute("INSERT INTO " & t & " (Name) VALUES ('a1'), ('a2'), ('b1')")
        ' The class name includes the table name, so each test run compiles a class of its own.
        Dim code As String = "public static class Gen" & t & " { public static bool Twice(int Value, ref OBRIVIA.Processing.ProcessManager.ProcessHelper Ret) { Ret.Data[""Twice""] = Value * 2; return true; } }"
        ' CountRows is registered without a cpr_file.
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_class_name, cpr_method_name) VALUES (@p0, 'EntityTestProcesses', 'CountRows')", t & "Count")
        ' This process has a cpr_tp_id of 6, and its C# source is stored in cpr_code instead of an
        ' assembly.
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_tp_id, cpr_class_name, cpr_method_name, cpr_code) VALUES (@p0, 6, @p1, 'Twice', @p2)", t & "Twice", "Gen" & t, code)
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        ' execProcess builds the collection from its name and the where, so CountRows sees only a1
        ' and a2.
        Dim counted As ProcessManager.ProcessHelper = ProcessManager.execProcess(t & "Count", t & "s", "Name LIKE 'a%'", Nothing, token)
        Assert.True(counted.Success, If(counted.LastException Is Nothing, "", counted.LastException.ToString()))
        Assert.Equal(2, counted.Data("Count"))
        Assert.Equal("a1,a2", counted.Data("Names"))
        Dim manager As New ProcessManager(t & "Twice", token)
        ' The process runs with no entity. The parameter Value 21 is bound to the compiled method,
        ' which stores 21 * 2 = 42.
        Dim twice As ProcessManager.ProcessHelper = manager.runProcessChain(Nothing, {New OBRIVIA.Utilities.General.KeyValuePairs("Value", 21)})
        Assert.True(twice.Success, If(twice.LastException Is Nothing, "", twice.LastException.ToString()))
        Assert.Equal(42, twice.Data("Twice"))
        Dim params As New OBRIVIA.Utilities.General.BaseCollection()
        ' GetParamList fills params with the process method's parameters. For Twice, this is only
        ' "Value"; the method's Ret parameter is not listed.
        Assert.True(manager.GetParamList(params, Nothing))
        Assert.Equal({"Value"}, params.Keys.ToArray())
    End Sub

    <Fact>
    Public Sub AnEntityShowsItsRelatedRowsAndVisibleProperties()
        Dim t As String = NewObjectWith("a", "b")
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        Dim item As New EntityObject(t, "Name = 'b'", token)
        Assert.True(item.CanView())
        ' RelatedObjects takes a collection name and returns that collection limited to this row.
        ' Only "b" is in it, not "a".
        Dim related As EntityCollection = item.RelatedObjects(t & "s")
        Assert.Equal(1, related.Count)
        Assert.Equal("b", related.GetPageData(0, 10).Rows(0)("Name"))
        ' An unknown collection name throws an ArgumentException.
        Assert.Throws(Of ArgumentException)(Function() item.RelatedObjects("none"))
        ' With True, each property carries the entity's value, so Name holds "b".
        Assert.Equal("b", item.BasicProperties("", True)("Name").Value)
        ' A name list of "Name" keeps only that property. With False, it carries no value.
        Dim onlyName As OBRIVIA.Objects.Settings.BasicPropertyCollection = item.BasicProperties("Name", False)
        Assert.Equal({"Name"}, onlyName.Keys.ToArray())
        Assert.Null(onlyName("Name").Value)
        ' The view right is denied after the first entity was loaded. A newly built entity with a
        ' new token reports CanView False.
        Database.Execute("INSERT INTO SecurityObjects (PrincipalType, PrincipalId, ObjectName, CanView) VALUES ('System', '', @p0, 0)", t)
        Assert.False(New EntityObject(t, "Name = 'b'", OBRIVIA.Web.GlobalVars.CreateConfToken("admin")).CanView())
    End Sub

    <Fact>
    Public Sub AViewIsCountedAndDescribedWithinTheWhere()
        Dim t As String = NewObjectWith("a1", "a2", "b1")
        Dim items As New EntityCollection(t & "s", "Name LIKE 'a%'", OBRIVIA.Web.GlobalVars.CreateConfToken("admin"))
        ' The count applies the collection's where first, which leaves a1 and a2, then the extra
        ' filter "Name <> 'a1'", which leaves 1.
        Assert.Equal(2, items.GetDataViewCount("All", Nothing))
        Assert.Equal(1, items.GetDataViewCount("All", "Name <> 'a1'"))
        Assert.Equal({"Id", "Name"}, items.GetDataViewSchema("All").Select(Function(f) f.FieldName).ToArray())
        ' The name is matched without regard to case ("name" finds "Name"), and the named column
        ' moves to the front.
        Assert.Equal({"Name", "Id"}, items.GetViewColumnsNames("All", "name").ToArray())
        ' A SELECT statement can stand in for a view name. Its own columns are then returned.
        Assert.Equal({"Name"}, items.GetViewColumnsNames("SELECT Name FROM " & t).ToArray())
        Assert.Throws(Of ArgumentException)(Function() items.GetDataViewCount("None", Nothing))
    End Sub

    <Fact>
    Public Sub TextsTakeTheEntitysValuesAndTemplatesAreFoundByTypeOrId()
        Dim t As String = NewObjectWith("first")
        Database.Execute("INSERT INTO ConfigObjectTemplates (ObjectName, TemplateId, TemplateType, Body) VALUES (@p0, 'l1', 'list', 'x'), (@p0, 'f1', 'form', 'y')", t)
        OBRIVIA.Caching.MyCache.RemoveItem(OBRIVIA.Globalization.Localization.ObjectsConfigCacheKey)
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        Dim item As New EntityObject(t, "Name = 'first'", token)
        ' Placeholders for the entity's properties are filled in. An unknown one, {Missing}, stays
        ' as written.
        Assert.Equal("Hello first {Missing}", item.ParseString("Hello {Name} {Missing}", False))
        item("Name") = Nothing
        ' With Name set to Nothing and True as the second argument, {Name} is left as written.
        Assert.Equal("Hello {Name}", item.ParseString("Hello {Name}", True))
        ' GetTemplateList returns only the templates of the given type, keyed by TemplateId.
        ' GetTemplate finds one by its id.
        Assert.Equal({"f1"}, item.GetTemplateList("form").Keys.ToArray())
        Assert.Equal("list", item.GetTemplate("l1").TemplateType)
        Assert.Throws(Of ArgumentException)(Function() item.GetTemplate("none"))
        ' An unknown id and a type with no templates both throw an ArgumentException.
        Assert.Throws(Of ArgumentException)(Function() item.GetTemplateList("grid"))
    End Sub

    <Fact>
    Public Sub AWriteLeavesItsProcessNamesAndMessages()
        Dim t As String = NewObject()
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_file, cpr_class_name, cpr_method_name) VALUES (@p0, 'Backend.Tests.VB.dll', 'EntityTestProcesses', 'Notify')", t & "Notify")
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        Dim item As New EntityObject(t, token)
        item("Name") = "n"
        ' The process names passed to Insert are kept in LastReturnValues, with the before name
        ' and the after name held apart.
        Assert.True(item.Insert(True, "before", "after"))
        Assert.Equal("before", item.LastReturnValues.LastProcessName)
        Assert.Equal("after", item.LastReturnValues.LastAfterProcessName)
        ' A DllProcess update runs the named process, and Notify's message appears in
        ' LastReturnValues.
        Assert.True(item.UpdateProcess(OBRIVIA.Objects.Settings.ObjectSettings.eUpdateType.DllProcess, t & "Notify"))
        Assert.Equal("saved n", item.LastReturnValues.SuccessMessage)
        ' The earlier "before" name is gone, so each write replaces LastReturnValues.
        Assert.Null(item.LastReturnValues.LastProcessName)
    End Sub

    <Fact>
    Public Sub AnEntitysReportShowsOnlyItsRows()
        Dim t As String = NewObjectWith("Alba", "Bruno")
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), t & ".rpt")
        ' The report definition is a JSON file in the temp folder. It names the test's table and
        ' its Id and Name columns.
        IO.File.WriteAllText(file, "{ ""title"": ""Names"", ""table"": """ & t & """, ""columns"": [ { ""field"": ""Id"" }, { ""field"": ""Name"" } ] }")
        Database.Execute("INSERT INTO ConfigReports (ReportName, ReportDescrip, ReportPath, ReportMode) VALUES (@p0, 'Names', @p1, 'PDF')", t & "List", file)
        ' Linking the report to the object is what lets the entity find it by name. The cache is
        ' cleared so that the link is read.
        Database.Execute("INSERT INTO ConfigObjectReports (ObjectName, ReportName) VALUES (@p0, @p1)", t, t & "List")
        OBRIVIA.Caching.MyCache.RemoveItem(OBRIVIA.Globalization.Localization.ObjectsConfigCacheKey)
        Dim item As IEntity = New EntityObject(t, "Name = 'Bruno'", OBRIVIA.Web.GlobalVars.CreateConfToken("admin"))
        Try
            Dim report As OBRIVIA.Reporting.CrystalReportDocument = item.GetCrystalReportDocument(t & "List", "en", OBRIVIA.Reporting.eReportModes.PDF, Nothing)
            Assert.Equal("Names", report.ReportDescrip)
            ' The report is exported to PDF and its words are read back. Only the entity's row,
            ' Bruno, is printed, not Alba.
            Using pdf As UglyToad.PdfPig.PdfDocument = UglyToad.PdfPig.PdfDocument.Open(report.ReportDoc.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat))
                Dim words As List(Of String) = pdf.GetPages().SelectMany(Function(p) p.GetWords()).Select(Function(w) w.Text).ToList()
                Assert.Contains("Bruno", words)
                Assert.DoesNotContain("Alba", words)
            End Using
            Assert.Throws(Of ArgumentException)(Function() item.GetCrystalReportDocument("none", "en", OBRIVIA.Reporting.eReportModes.PDF, Nothing))
        Finally
            ' The temp file is deleted in Finally, so it is removed even when an assertion fails.
            IO.File.Delete(file)
        End Try
    End Sub

End Class
