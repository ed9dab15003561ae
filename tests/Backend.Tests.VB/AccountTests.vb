Imports OBRIVIA.Objects
Imports OBRIVIA.Processing
Imports OBRIVIA.Utilities.General

''' <summary>Accounts (010): the user hooks that the catalogue runs through the process manager.</summary>
Public Class AccountTests
    Inherits ProgramTest

    ''' <summary>
    ''' Runs both hooks after emptying the Licenses table and expects each run to fail with an
    ''' InvalidOperationException as its last exception.
    ''' </summary>
    <Fact>
    Public Sub TheUserHooksAreRefusedWhileNoLicenceIsStored()
        ' Emptying Licenses first sets up the state under test, and the same placeholder UserId
        ' then goes to both hooks.
        Database.Execute("DELETE FROM Licenses")
        Dim token As OBRIVIA.Configuration.Tokens.ConfToken = OBRIVIA.Web.GlobalVars.CreateConfToken("admin")
        For Each hook As String In {"NewUser", "UnlockUser"}
            Dim ret As ProcessManager.ProcessHelper = New ProcessManager(hook, token).run(New EntityObject("User", token),
                {New KeyValuePairs("UserId", "00000000-0000-0000-0000-000000000001")}, True)
            ' The hook name is the assertion message, so a failure shows which hook was let
            ' through.
            Assert.False(ret.Success, hook)
            Assert.IsType(Of InvalidOperationException)(ret.LastException)
        Next
    End Sub

End Class
