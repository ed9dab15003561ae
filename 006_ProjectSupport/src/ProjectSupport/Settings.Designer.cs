using System.Diagnostics;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.CodeDom.Compiler;
using System.Configuration;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ProjectSupport
{
    [GeneratedCode("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "14.0.0.0")]
    [EditorBrowsable(EditorBrowsableState.Advanced)]
    internal sealed class AppSettings2 : ApplicationSettingsBase
    {
        static AppSettings2 defaultInstance = (AppSettings2)Synchronized(new AppSettings2());
        public AppSettings2()
        {
        }
        [SpecialName]
        public static AppSettings2 GetInstance()
        {
            return defaultInstance;
        }
    }
}
namespace ProjectSupport
{
    [DebuggerNonUserCode()]
    [StandardModule()]
    [HideModuleName()]
    internal sealed class MySettings
    {
        [HelpKeyword("My.Settings")]
        internal static AppSettings2 Settings
        {
            get
            {
                return AppSettings2.GetInstance();
            }
        }
    }
}
