Imports System.IO
Imports OBRIVIA.Configuration.Tokens

''' <summary>The program's start (010): the database scripts it runs and the licence report it sends.</summary>
Public Class StartTests
    Inherits ProgramTest

    <Fact>
    Public Sub ScriptJobRunsTheScriptsAndKeepsEachFailureForTheDesigners()
        ' A temporary folder holds one script that succeeds and one that fails.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "scriptjob-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "1_good.sql"), "CREATE TABLE IF NOT EXISTS ScriptJobProbe (Id int); INSERT INTO ScriptJobProbe VALUES (7);")
        File.WriteAllText(Path.Combine(folder, "2_bad.sql"), "INSERT INTO NoSuchTable VALUES (1);")
        ' An error row from an earlier run; the assert below finds only 2_bad.sql, so a run
        ' replaces the previous errors.
        Database.Execute("INSERT INTO ScriptJobErrors (ScriptName, ErrorMessage, RunDate) VALUES ('old.sql', 'from the run before', NOW())")
        Dim saved As String = OBRIVIA.ScriptJob.ScriptsFolder
        Try
            OBRIVIA.ScriptJob.ScriptsFolder = folder
            Dim failure As InvalidOperationException = Nothing
            ' The failure comes back through the ByRef argument and names the bad script, while
            ' the good script's row (Id 7) is still applied.
            OBRIVIA.ScriptJob.Run(failure)
            Assert.Contains("2_bad.sql", failure.Message)
            Assert.Equal(1L, CLng(Database.Scalar("SELECT COUNT(*) FROM ScriptJobProbe WHERE Id = 7")))
            Assert.Equal("2_bad.sql", Database.Scalar("SELECT GROUP_CONCAT(ScriptName) FROM ScriptJobErrors"))
        Finally
            OBRIVIA.ScriptJob.ScriptsFolder = saved
            Database.Execute("DROP TABLE IF EXISTS ScriptJobProbe")
            Database.Execute("DELETE FROM ScriptJobErrors")
            Directory.Delete(folder, True)
        End Try
    End Sub

    ''' <summary>A request of one application-relative address.</summary>
    Private Class LinkContext
        Inherits Web.HttpContextBase
        ''' <summary>
        ''' Routing reads AppRelativeCurrentExecutionFilePath and PathInfo, so these two are all the
        ''' request supplies.
        ''' </summary>
        Private Class LinkRequest
            Inherits Web.HttpRequestBase
            Public Overrides ReadOnly Property AppRelativeCurrentExecutionFilePath As String
            Public Overrides ReadOnly Property PathInfo As String = ""
            Public Sub New(link As String)
                AppRelativeCurrentExecutionFilePath = link
            End Sub
        End Class
        Public Overrides ReadOnly Property Request As Web.HttpRequestBase
        Public Sub New(link As String)
            Request = New LinkRequest(link)
        End Sub
    End Class

    <Fact>
    Public Sub TheAddressesThatLinksAndConsentsLeadToReachTheirPagesAndTheDownloadHandler()
        Dim routes As New Web.Routing.RouteCollection()
        OBRIVIA.RouteConfig.RegisterRoutes(routes)
        ' Looking for the address among the files would hand the test's configuration over to a web one.
        routes.RouteExistingFiles = True
        ' The cast throws if a route answers with a handler other than a page route handler.
        Dim page = Function(link As String) CType(routes.GetRouteData(New LinkContext(link)).RouteHandler, Web.Routing.PageRouteHandler).VirtualPath
        Assert.Equal("~/ContactsToken.aspx", page("~/SOCIAL/ReceiveToken.aspx"))
        Assert.Equal("~/MailToken.aspx", page("~/Mails/Auth"))
        Assert.Equal("~/ResetPassword.aspx", page("~/Account/ResetPassword"))
        ' Web.config's httpHandlers hand it to Download.ashx's handler, so no route may take it.
        Assert.IsType(Of Web.Routing.StopRoutingHandler)(routes.GetRouteData(New LinkContext("~/Common/DownloadDocument.aspx")).RouteHandler)
    End Sub

    <Fact>
    Public Sub TheLicenceServerRefusesAndNoLicenceIsStored()
        ' Clearing the table first lets the count below show that nothing was stored.
        Database.Execute("DELETE FROM Licenses")
        Dim dm As New OBRIVIA.Data.DataManager("ApplicationServices", False, Nothing)
        AppAccessors.LicenseManager.SubmitLicenseReport(dm, Path.GetTempPath())
        Dim manager As New AppAccessors.LicenseManager(OBRIVIA.Web.GlobalVars.CreateConfToken("admin"))
        Dim cause As String = Nothing
        ' ReplaceLicense returns False, with a cause containing "no licence", and the Licenses
        ' table stays empty.
        Assert.False(manager.ReplaceLicense("request", cause))
        Assert.Contains("no licence", cause)
        Assert.Equal(0L, CLng(Database.Scalar("SELECT COUNT(*) FROM Licenses")))
    End Sub

End Class
