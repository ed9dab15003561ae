using System.CodeDom.Compiler;
using System.ComponentModel;
using Microsoft.VisualBasic.ApplicationServices;

#pragma warning disable

namespace AppShell
{
    //<summary>
    //Class that supports the application and handles the application model for the project
    //</summary>
    [GeneratedCode("MyTemplate", "11.0.0.0")]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class AppHost : ApplicationBase
    {
        public AppHost()
        {
        }
    }
}
