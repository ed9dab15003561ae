using System;
using System.Diagnostics;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.CodeDom.Compiler;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic.ApplicationServices;

namespace ProjectSupport
{
    [StandardModule()]
    [HideModuleName()]
    [GeneratedCode("MyTemplate", "11.0.0.0")]
    internal sealed class MyProject
    {
        static readonly ContextInstance<MyComputer> computerInstance = new ContextInstance<MyComputer>();
        static readonly ContextInstance<MyApplication> applicationInstance = new ContextInstance<MyApplication>();
        static readonly ContextInstance<User> userInstance = new ContextInstance<User>();
        static readonly ContextInstance<WebServicesHost> webServicesInstance = new ContextInstance<WebServicesHost>();

        [HelpKeyword("My.Computer")]
        internal static MyComputer Computer
        {
            [DebuggerHidden()]
            get
            {
                return computerInstance.GetValue();
            }
        }
        [HelpKeyword("My.Application")]
        internal static MyApplication Application
        {
            [DebuggerHidden()]
            get
            {
                return applicationInstance.GetValue();
            }
        }
        [HelpKeyword("My.User")]
        internal static User User
        {
            [DebuggerHidden()]
            get
            {
                return userInstance.GetValue();
            }
        }
        [HelpKeyword("My.WebServices")]
        internal static WebServicesHost WebServices
        {
            [DebuggerHidden()]
            get
            {
                return webServicesInstance.GetValue();
            }
        }
        [EditorBrowsable(EditorBrowsableState.Never)]
        [MyGroupCollection("System.Web.Services.Protocols.SoapHttpClientProtocol", "Create__Instance__", "Dispose__Instance__", "")]
        internal sealed class WebServicesHost
        {
            [DebuggerHidden()]
            [EditorBrowsable(EditorBrowsableState.Never)]
            public override bool Equals(object o)
            {
                return base.Equals(RuntimeHelpers.GetObjectValue(o));
            }
            [DebuggerHidden()]
            [EditorBrowsable(EditorBrowsableState.Never)]
            public override int GetHashCode()
            {
                return base.GetHashCode();
            }
            [EditorBrowsable(EditorBrowsableState.Never)]
            [DebuggerHidden()]
            internal Type ResolveType()
            {
                return typeof(WebServicesHost);
            }
            [EditorBrowsable(EditorBrowsableState.Never)]
            [DebuggerHidden()]
            public override string ToString()
            {
                return base.ToString();
            }
            [DebuggerHidden()]
            private static T Create__Instance__<T>(T instance) where T : new()
            {
                return (instance == null) ? new T() : instance;
            }

            [DebuggerHidden()]
            private void Dispose__Instance__<T>(ref T instance)
            {
                instance = default;
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            [DebuggerHidden()]
            public WebServicesHost()
            {
            }
        }
        
        [EditorBrowsable(EditorBrowsableState.Never)]
        [ComVisible(false)]
        internal sealed class ContextInstance<T>
            where T : new()
        {
            readonly Microsoft.VisualBasic.MyServices.Internal.ContextValue<T> contextValue;
            [SpecialName]
            [DebuggerHidden()]
            internal T GetValue()
            {
                T instance = contextValue.Value;
                if (instance is null)
                {
                    instance = new T();
                    contextValue.Value = instance;
                }
                return instance;
            }

            [DebuggerHidden()]
            [EditorBrowsable(EditorBrowsableState.Never)]
            public ContextInstance()
            {
                contextValue = new Microsoft.VisualBasic.MyServices.Internal.ContextValue<T>();
            }
        }
    }
}
namespace ProjectSupport
{
    [DebuggerNonUserCode()]
    [StandardModule()]
    [HideModuleName()]
    [GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    internal sealed class ResourceHelper
    {
        private static global::System.Resources.ResourceManager _resourceMan;
        private static global::System.Globalization.CultureInfo _resourceCulture;

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager Manager
        {
            get
            {
                if (ReferenceEquals(_resourceMan, null))
                    _resourceMan = new global::System.Resources.ResourceManager("OBRIVIA.Resources", typeof(ResourceHelper).Assembly);
                return _resourceMan;
            }
        }
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture
        {
            get
            {
                return _resourceCulture;
            }
            set
            {
                _resourceCulture = value;
            }
        }
    }
}
