Imports OBRIVIA.Data
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Utilities.General

''' <summary>
''' Runs DataManager against the "ApplicationServices" connection, where each test builds its own
''' marked table.
''' </summary>
Public Class DataManagerTests
    Inherits ProgramTest

    ''' <summary>A table of the test's own with three rows: (1, 'a', 10), (2, 'b', 20), (3, 'c', 30).</summary>
    Private Shared Function NewTable(dm As DataManager) As String
        ' "t_" plus 10 hex digits. Marking it makes RemoveMarked drop the table, since the table's
        ' name begins with the mark.
        Dim name As String = Database.Mark("t_" & Guid.NewGuid().ToString("N").Substring(0, 10))
        ' CREATE affects 0 rows and the INSERT affects 3. Amount defaults to 7 when no value is
        ' given.
        Assert.Equal(0, dm.ExecuteSql("CREATE TABLE " & name & " (Id int NOT NULL AUTO_INCREMENT PRIMARY KEY, Name varchar(50) NOT NULL, Amount int NULL DEFAULT 7)"))
        Assert.Equal(3, dm.ExecuteSql("INSERT INTO " & name & " (Name, Amount) VALUES ('a', 10), ('b', 20), ('c', 30)"))
        Return name
    End Function

    <Fact>
    Public Sub ConnectsAndTestsSql()
        Dim dm As New DataManager("ApplicationServices")
        Assert.True(dm.canConnect())
        Assert.True(dm.TestSql("SELECT 1"))
        ' A malformed statement gives False instead of an exception.
        Assert.False(dm.TestSql("SELECT FROM nowhere"))
        Assert.Equal(eDBType.MYSQL, dm.Type)
    End Sub

    <Fact>
    Public Sub OneConnectionNamedForTheConfigurationAndTheDataServesBoth()
        Dim both As New UserConnectionCollection("ApplicationServices", "ApplicationServices")
        Assert.Equal(both.ConfConnString, both.MainDataConnString)
    End Sub

    <Fact>
    Public Sub ReadsRowsValuesAndPages()
        Dim dm As New DataManager("ApplicationServices")
        Dim table As String = NewTable(dm)
        Assert.Equal(3, dm.DataTable("SELECT * FROM " & table).Rows.Count)
        Assert.Equal("b", dm.GetValue("SELECT Name FROM " & table & " WHERE Amount = 20"))
        ' With a column name, GetValue returns that column of the first row instead of the first
        ' column.
        Assert.Equal(30, CInt(dm.GetValue("SELECT Id, Amount FROM " & table & " WHERE Id = 3", "Amount")))
        Assert.Equal(3, dm.RecordCount("SELECT * FROM " & table & " ORDER BY Id"))
        ' Page 1 with size 2 skips the first two rows (a, b) of the ordered result, so only "c" is
        ' left.
        Dim page As DataTable = dm.DataTable("SELECT Name FROM " & table & " ORDER BY Id", 1, 2)
        Assert.Equal({"c"}, page.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Name"))).ToArray())
    End Sub

    <Fact>
    Public Sub StoredProcedureTakesParametersAndGivesRowsAndOutputs()
        Dim dm As New DataManager("ApplicationServices")
        Dim table As String = NewTable(dm)
        Dim proc As String = "p_" & table
        ' The procedure does not begin with the marked table name and is no table, so RemoveMarked
        ' would not remove it; it is dropped explicitly.
        Database.AtEnd("DROP PROCEDURE IF EXISTS " & proc)
        ' RETURN_VALUE is Found > 0. With MinAmount 20, rows b and c match, Found is 2 and the
        ' call succeeds. With 99 nothing matches, and ExecuteStoredResult returns False with
        ' LastException set.
        dm.ExecuteSqlWithError("CREATE PROCEDURE " & proc & "(OUT RETURN_VALUE int, IN MinAmount int, OUT Found int) BEGIN SELECT Name FROM " & table & " WHERE Amount >= MinAmount ORDER BY Id; SELECT COUNT(*) INTO Found FROM " & table & " WHERE Amount >= MinAmount; SET RETURN_VALUE = Found > 0; END")
        Dim args As New BaseCollection From {{"MinAmount", 20}}
        Dim result As DataTable = Nothing
        Assert.True(dm.ExecuteStoredResult(proc, args, result), If(dm.LastException Is Nothing, "", dm.LastException.ToString()))
        Assert.Equal({"b", "c"}, result.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Name"))).ToArray())
        ' Output parameters are written back into the argument collection under their names.
        Assert.Equal(2, CInt(args("Found")))
        Assert.False(dm.ExecuteStoredResult(proc, New BaseCollection From {{"MinAmount", 99}}, result))
        Assert.NotNull(dm.LastException)
        Assert.False(dm.ExecuteStored("no_such_procedure", New BaseCollection()))
    End Sub

    <Fact>
    Public Sub InsertsWithIdentityAndCommitsOrRollsBack()
        Dim dm As New DataManager("ApplicationServices")
        Dim table As String = NewTable(dm)
        ' Three rows exist, so the new identity is 4.
        Assert.Equal(4, dm.InsertRowAndReturnIdentity(table, "INSERT INTO " & table & " (Name) VALUES ('d')"))
        dm.BeginTrans()
        dm.ExecuteSql("DELETE FROM " & table)
        ' The connection still answers while the transaction is open.
        Assert.True(dm.canConnect())
        dm.RollbackTrans()
        ' The rollback brings back all four rows; the commit that follows keeps the deletion of
        ' row 4, leaving 3.
        Assert.Equal(4, dm.RecordCount("SELECT * FROM " & table))
        dm.BeginTrans()
        dm.ExecuteSql("DELETE FROM " & table & " WHERE Id = 4")
        dm.CommitTrans()
        Assert.Equal(3, dm.RecordCount("SELECT * FROM " & table))
    End Sub

    <Fact>
    Public Sub ReadsSchemaDefaultsAndCreatesTables()
        Dim dm As New DataManager("ApplicationServices")
        Dim table As String = NewTable(dm)
        Dim schema As DataTable = dm.GetObjectSchema(table)
        ' One schema row per column at least, since the table has three columns.
        Assert.True(schema.Rows.Count >= 3)
        Dim defaults As DataTable = dm.GetTableDefaults(table)
        Assert.NotNull(defaults)
        Dim created As String = "c_" & table
        Dim fields As New FieldSettingsCollection()
        fields.Add(New FieldSettings(dm, "Code", True, False, False, GetType(String), True, created, 20))
        fields.Add(New FieldSettings(dm, "Total", False, False, True, GetType(Decimal), False, created, 0, False, DbType.Decimal, 10, 2))
        Assert.True(dm.CreateTable(created, fields), If(dm.LastException Is Nothing, "", dm.LastException.Message))
        Assert.Equal(1, dm.ExecuteSql("INSERT INTO " & created & " (Code, Total) VALUES ('x', 1.5)"))
        ' A second row with Code 'x' is refused: ExecuteSql returns 0 and sets LastException, so
        ' the created table keeps Code unique.
        Assert.Equal(0, dm.ExecuteSql("INSERT INTO " & created & " (Code, Total) VALUES ('x', 2)"))
        Assert.NotNull(dm.LastException)
        Assert.True(dm.DropTable(created))
    End Sub

    <Fact>
    Public Sub BadStatementRaisesTheConnectorsMessage()
        Dim dm As New DataManager("ApplicationServices")
        ' ExecuteSqlWithError throws a LocalizedException that wraps the connector's error naming
        ' the table. ExecuteSql instead returns 0 and keeps the error in LastException.
        Dim ex As LocalizedException = Assert.Throws(Of LocalizedException)(Sub() dm.ExecuteSqlWithError("UPDATE no_such_table SET x = 1"))
        Assert.Contains("no_such_table", ex.InnerException.Message)
        Assert.Equal(0, dm.ExecuteSql("UPDATE no_such_table SET x = 1"))
        Assert.NotNull(dm.LastException)
    End Sub

End Class
