Imports System.Web.Mvc
Imports OBRIVIA.Controlers.UI
Imports OBRIVIA.Processing
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

''' <summary>The jobs of 010's MasterTableController and TestController, called as the routes call them.</summary>
Public Class MasterTableControllerTests
    Inherits SignedInTest

    <Fact>
    Public Sub MasterTablesAreEditedByAUserWhoMayAndReadOnlyByOneWhoMayNot()
        ' A random eight-character suffix keeps this table apart from those of other runs; the
        ' value Database.Mark returns, not the raw text, is the table name used from here on.
        Dim t As String = Database.Mark("m" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Database.Execute("CREATE TABLE " & t & " (Id int NOT NULL AUTO_INCREMENT PRIMARY KEY, Name varchar(50) NOT NULL)")
        ' The new table is registered in MasterTables under the DataConnectionString id before any
        ' controller job is asked about it by name.
        Database.Execute("INSERT INTO MasterTables (TableName, ConnStringId, Descrip) VALUES (@p0, 'DataConnectionString', 'Test')", t)
        SignIn("admin")
        Dim c As New MasterTableController()
        Assert.True(Data(Of OBRIVIA.Environment.MasterTable.MasterTableSettings)(c.GetSettings(t)).canInsert)
        Dim row = Data(Of BaseCollection)(c.Insert(t, {Pair("Name", "Spain")}))
        ' Id is filled by AUTO_INCREMENT and read back from the inserted row; it keys the update
        ' here and both deletes below.
        Dim id As Object = row("Id")
        Assert.Equal("Peru", Data(Of BaseCollection)(c.Update(t, {Pair("Id", id)}, {Pair("Name", "Peru")}))("Name"))
        ' The table holds only the one row, so row 0 is the updated one.
        Assert.Equal("Peru", Data(Of List(Of BaseCollection))(c.GetTableData(t))(0)("Name"))

        ' A fresh role and user are made for the second half; the first eight characters of the
        ' role id name both the role and the user.
        Dim roleId As String = Database.Mark(Guid.NewGuid().ToString())
        Dim name As String = "u" & roleId.Substring(0, 8)
        Database.Execute("INSERT INTO AspNetRoles (Id, Name) VALUES (@p0, @p1)", roleId, "r" & roleId.Substring(0, 8))
        Database.Execute("INSERT INTO AspNetUsers (Id, UserName, Email, RoleId, ProfileName, SecurityStamp) VALUES (@p0, @p1, @p2, @p3, 'Default', 'x')", Guid.NewGuid().ToString(), name, name & "@example.org", roleId)
        ' The unnamed columns are filled by position; with these values the user is expected to
        ' read the table but be refused Insert and Delete.
        Database.Execute("INSERT INTO SecurityMasterTables VALUES ('Role', @p0, @p1, 1, 0, 0, 0, 1)", roleId, t)
        SignIn(name)
        Dim reader As New MasterTableController()
        Assert.False(Data(Of OBRIVIA.Environment.MasterTable.MasterTableSettings)(reader.GetSettings(t)).canDelete)
        Assert.Single(Data(Of List(Of BaseCollection))(reader.GetTableData(t)))
        ' A refusal comes back as a JsonResult whose Data is a Jerror, not as an exception, so the
        ' result is cast and the type of its Data checked.
        Assert.IsType(Of OBRIVIA.Jerror)(DirectCast(reader.Insert(t, {Pair("Name", "Chile")}), JsonResult).Data)
        Assert.IsType(Of OBRIVIA.Jerror)(DirectCast(reader.Delete(t, {Pair("Id", id)}), JsonResult).Data)
        ' The refused calls left the table as it was, with its single row.
        Assert.Equal(1L, CLng(Database.Scalar("SELECT COUNT(*) FROM " & t)))

        SignIn("admin")
        ' Once admin is signed in again, Delete with the same Id succeeds and empties the table.
        Assert.True(Data(Of Boolean)(New MasterTableController().Delete(t, {Pair("Id", id)})))
        Assert.Equal(0L, CLng(Database.Scalar("SELECT COUNT(*) FROM " & t)))
    End Sub

    <Fact>
    Public Sub TestControllerListsTheTestProcessesAndRunsOne()
        SignIn("admin")
        Dim c As New TestController()
        ' The tests come back as rows; the row whose TestId is Gipe_Test_Add3 is picked, and its
        ' TestName and ClassName are passed back unchanged to run it.
        Dim test = Data(Of List(Of BaseCollection))(c.GetTests()).First(Function(r) CStr(r("TestId")) = "Gipe_Test_Add3")
        Assert.Equal("SysProcess", test("ClassName"))
        Dim ret = Data(Of ProcessManager.ProcessHelper)(c.ExecuteTest(CStr(test("TestName")), CStr(test("ClassName")), CStr(test("TestId"))))
        Assert.True(ret.Success, If(ret.LastException Is Nothing, "", ret.LastException.ToString()))
        ' A TestName that does not match the row gives a Jerror instead of a run.
        Assert.IsType(Of OBRIVIA.Jerror)(DirectCast(c.ExecuteTest("Other", "SysProcess", "Gipe_Test_Add3"), JsonResult).Data)
    End Sub

End Class
