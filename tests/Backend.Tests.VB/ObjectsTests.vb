Imports OBRIVIA.Caching
Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Data
Imports OBRIVIA.Objects.Settings

Public Class ObjectsTests
    Inherits ProgramTest

    ''' <summary>
    ''' The configuration connection string of a UserConnectionCollection built from the two
    ''' connection ids; each catalogue in these tests reads through it.
    ''' </summary>
    Private Shared ReadOnly Conf As String = New UserConnectionCollection("ApplicationServices", "DataConnectionString").ConfConnString

    ''' <summary>A collection and its entity over a table of the test's own, with two properties, a view and a relation.</summary>
    Friend Shared Function NewObject() As String
        ' The table gets a random name; the collection is named after it plus "s", and the entity
        ' is named exactly like the table.
        Dim t As String = Database.Mark("o" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Database.Execute("CREATE TABLE " & t & " (Id int NOT NULL AUTO_INCREMENT PRIMARY KEY, Name varchar(50) NOT NULL)")
        ' @p1 and @p2 are both t, so the collection's DefaultChild and its TableName are both the
        ' entity's name.
        Database.Execute("INSERT INTO ConfigObjects (ObjectName, Description, IsCollection, DefaultChild, TableName, KeyFields) VALUES (@p0, 'List', 1, @p1, @p2, 'Id')", t & "s", t, t)
        ' The entity reuses @p0 for both ObjectName and TableName, sets ParentName to the
        ' collection and has an empty WhereClause.
        Database.Execute("INSERT INTO ConfigObjects (ObjectName, Description, IsCollection, ParentName, TableName, KeyFields, WhereClause) VALUES (@p0, 'Item', 0, @p1, @p0, 'Id', '')", t, t & "s")
        Database.Execute("INSERT INTO ConfigObjectProperties (ObjectName, PropertyName, Label, TypeId) VALUES (@p0, 'Name', 'Name', 'text'), (@p0, 'Id', 'Id', 'text')", t)
        Database.Execute("INSERT INTO ConfigObjectViews (ObjectName, ViewName, Description, `SQL`, IsDefault) VALUES (@p0, 'All', 'All', @p1, 1)", t, "SELECT Id, Name FROM " & t)
        ' The relation runs from the entity, as ParentName, to the collection, joining Id to Id;
        ' RelatedObjects is checked against it later.
        Database.Execute("INSERT INTO ConfigObjectRelations (ParentName, ObjectName, Relation) VALUES (@p0, @p1, 'Id = Id')", t, t & "s")
        ' The cached objects configuration is removed, so a later read cannot return one built
        ' before these rows existed.
        MyCache.RemoveItem(OBRIVIA.Globalization.Localization.ObjectsConfigCacheKey)
        Return t
    End Function

    <Fact>
    Public Sub ConfigurationTokenGathersSecurityObjectsAndEnvironment()
        Dim t As String = NewObject()
        Dim token As ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        Assert.Equal("admin", token.UserSecurity.UserName)
        Assert.NotNull(token.EnvironmentSettings)
        Assert.Equal(t, token.ObjectsConfiguration(t).TableName)
        ' The token is kept in the user's session under ConfTokenPassKey; Assert.Same requires the
        ' same instance, not an equal copy.
        Assert.Same(token, OBRIVIA.Web.MySession.UserSession("admin")(OBRIVIA.Web.MySession.ConfTokenPassKey))
        ' A token generated again for the same user shares the very same ObjectsConfiguration
        ' instance.
        Assert.Same(token.ObjectsConfiguration, ConfToken.GenerateConfToken("admin").ObjectsConfiguration)
    End Sub

    <Fact>
    Public Sub CatalogueLoadsAnObjectAndItsSectionsLazily()
        Dim t As String = NewObject()
        Dim catalogue As New SystemObjectSettings(Conf, eDBType.MYSQL, False)
        ' Indexing by name loads that object; its properties, views and relations are read from it
        ' afterwards.
        Dim item As ObjectSettings = catalogue(t)
        Assert.Equal(t & "s", item.ParentName)
        Assert.True(catalogue(t & "s").IsCollection)
        Assert.Equal(t, catalogue(t & "s").DefaultChild)
        Assert.True(item.Properties.Contains("Name"), "properties")
        Assert.True(catalogue(t & "s").DataViews.Count > 0, "views")
        Assert.True(item.RelatedObjects.Count > 0, "relations")
        ' The row is changed directly in the database; only Reload of that one name makes the new
        ' Description visible through the catalogue.
        Database.Execute("UPDATE ConfigObjects SET Description = 'Changed' WHERE ObjectName = @p0", t)
        catalogue.Reload(t)
        Assert.Equal("Changed", catalogue(t).Description)
    End Sub

    <Fact>
    Public Sub ObjectSettingsSurviveSerialization()
        Dim t As String = NewObject()
        Dim item As ObjectSettings = (New SystemObjectSettings(Conf, eDBType.MYSQL, False)).Item(t)
        Assert.True(item.Properties.Count > 0)
        ' BinaryFormatter round-trips the settings through memory; the stream must be rewound to 0
        ' before it is read back.
        Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        Using stream As New IO.MemoryStream()
            formatter.Serialize(stream, item)
            stream.Position = 0
            Dim back As ObjectSettings = DirectCast(formatter.Deserialize(stream), ObjectSettings)
            Assert.Equal(item.TableName, back.TableName)
            Assert.Equal(item.ParentName, back.ParentName)
            Assert.Equal(item.Properties.Count, back.Properties.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ProcessesAndReportsOfAnObjectLoadWithTheirSettings()
        Dim t As String = NewObject()
        ' The process is named after the table plus "Close", which makes it unique to this run;
        ' its parameter row uses the same code.
        Database.Execute("INSERT INTO ConfigProcesses (codigo, cpr_descrip, cpr_class_name, cpr_method_name) VALUES (@p0, 'Close', 'Closer', 'Close')", t & "Close")
        Database.Execute("INSERT INTO ConfigProcessParams (codigo, par_id, cpar_label) VALUES (@p0, 'Reason', 'Reason')", t & "Close")
        Database.Execute("INSERT INTO ConfigObjectProcesses (ObjectName, ProcessName) VALUES (@p0, @p1)", t, t & "Close")
        Database.Execute("INSERT INTO ConfigReports (ReportName, ReportDescrip, ReportPath, ReportMode) VALUES (@p0, 'List', 'list.rpt', 'PDF')", t & "List")
        Database.Execute("INSERT INTO ConfigObjectReports (ObjectName, ReportName) VALUES (@p0, @p1)", t, t & "List")
        Dim item As ObjectSettings = (New SystemObjectSettings(Conf, eDBType.MYSQL, False)).Item(t)
        Assert.True(item.ProcessCollection.ContainsKey(t & "Close"), "processes")
        Assert.True(item.ReportCollection.ContainsKey(t & "List"), "reports")
        ' ProcessConfig and ReportSettings are built from a name alone and must find the same rows
        ' that the object's collections listed.
        Dim process As New ProcessConfig(t & "Close")
        Assert.Equal("Closer", process.ClassName)
        Assert.True(process.Params.ContainsKey("Reason"), "params")
        Assert.Equal("list.rpt", New ReportSettings(t & "List").ReportPath)
    End Sub

    <Fact>
    Public Sub BasicConfigGivesTheTableKeysAndSql()
        Dim t As String = NewObject()
        Dim basic As ObjBasicConfig = (New SystemObjectSettings(Conf, eDBType.MYSQL, False)).Item(t).getObjBasicConfig()
        Assert.Equal(t, basic.TableName)
        ' KeyFields is not a generic collection, so it goes through Cast(Of String) before
        ' Contains.
        Assert.Contains("Id", basic.KeyFields.Cast(Of String))
        Assert.Contains(t, basic.SQL)
    End Sub

    <Fact>
    Public Sub TheReportsObjectNamesItsCollectionAsTheWebApiDescriptionNeeds()
        Dim catalogue As New SystemObjectSettings(Conf, eDBType.MYSQL, False)
        ' ConfigReport's ParentName must name an entry of Collections that is marked as a
        ' collection.
        Assert.True(catalogue.Collections(catalogue("ConfigReport").ParentName).IsCollection)
    End Sub

End Class
