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
    internal sealed class AppSettings : ApplicationSettingsBase
    {
        static AppSettings defaultInstance = (AppSettings)Synchronized(new AppSettings());
        public AppSettings()
        {
        }
        [SpecialName]
        public static AppSettings GetInstance()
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
        internal static AppSettings Settings
        {
            get
            {
                return AppSettings.GetInstance();
            }
        }
    }
}
