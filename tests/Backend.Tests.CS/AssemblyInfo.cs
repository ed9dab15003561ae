using Xunit;

// The cache, the session and the settings live in the one MemoryCache of the process.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Backend.Tests
{
    /// <summary>
    /// Base of the tests. Outside ASP.NET, Mono's HttpUtility reads its encoder setting on first use through a web
    /// configuration that holds only machine.config, and the test's own connections are gone from then on; handing it
    /// the encoder first keeps the configuration the program runs with.
    /// </summary>
    public abstract class ProgramTest
    {
        static ProgramTest()
        {
            System.Web.Util.HttpEncoder.Current = new System.Web.Util.HttpEncoder();
        }
    }
}
