' The cache, the session, the settings and the mock context are one per process.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Base of the tests. Outside ASP.NET, Mono's HttpUtility reads its encoder setting on first use through a web
''' configuration that holds only machine.config, and the test's own configuration (connections, providers) is
''' gone from then on; handing it the encoder first keeps the configuration the program runs with. Each test's marked
''' names (Database.Mark) go with their tables and rows, and its Database.AtEnd statements run, when it ends.
''' </summary>
Public MustInherit Class ProgramTest
    Implements IDisposable

    Shared Sub New()
        Web.Util.HttpEncoder.Current = New Web.Util.HttpEncoder()
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Database.RemoveMarked()
    End Sub
End Class
