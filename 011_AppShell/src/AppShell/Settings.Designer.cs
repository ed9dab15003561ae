using System.CodeDom.Compiler;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;
using System.Configuration;
using Microsoft.VisualBasic;

#pragma warning disable

namespace AppShell
{
    [EditorBrowsable(EditorBrowsableState.Advanced)]
    [GeneratedCode("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.1.0.0")]
    internal sealed class AppSettings : ApplicationSettingsBase
    {
        private static AppSettings _AutoSaveDefaultInstance = ((AppSettings)Synchronized(new AppSettings()));

        public static AppSettings GetSharedInstance()
        {
            return _AutoSaveDefaultInstance;
        }
    }
}

namespace AppShell
{


    [StandardModule()]
    [HideModuleName()]
    [DebuggerNonUserCode()]
    internal static class SettingsAccess
    {
        [HelpKeyword("My.Settings")]
        internal static global::AppShell.AppSettings Settings
        {
            get
            {
                return global::AppShell.AppSettings.GetSharedInstance();
            }
        }
    }
}
