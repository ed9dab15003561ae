// Stand-in for dotless (dotless.Core), the LESS compiler for .NET, which no registry serves. It carries the
// plugin types that 013's LessPluginsCollection uses (IFunctionPlugin, Function, Env, Node, Keyword, TextNode,
// Color, Number) and compiles the plainest LESS that the skins are written in to CSS: comments, variables
// (@name: value; and @name in values, scoped by block, the last definition winning), nested rules (& for the
// parent selector), at-rule blocks such as @media, ~"escaped" text and calls of the functions that the
// configured plugins register, evaluated through the plugins' function objects. Other function calls (url,
// rgba, ...) are written as they stand, with their variables filled in; operations, mixins, guards, imports of
// .less files and LESS's own colour functions are not supported. The entry point is Less.Parse; the web
// application registers its plugins in the "dotless" section of its configuration
// (DotlessConfigurationSectionHandler).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Configuration;
using System.Linq;
using System.Reflection;
using System.Xml;
using dotless.Core.configuration;
using dotless.Core.Parser;
using dotless.Core.Parser.Infrastructure;
using dotless.Core.Plugins;

namespace dotless.Core
{
    public static class Less
    {
        /// <summary>Compiles LESS to CSS with the plugins of the application's "dotless" section.</summary>
        public static string Parse(string less)
        {
            return Parse(less, DotlessConfiguration.GetDefault());
        }

        /// <summary>Compiles LESS to CSS with the plugins of the configuration given.</summary>
        public static string Parse(string less, DotlessConfiguration config)
        {
            var env = new Env();
            foreach (IFunctionPlugin plugin in (config ?? new DotlessConfiguration()).Plugins)
                env.AddPlugin(plugin);
            return new LessCompiler(env).Compile(less ?? "");
        }
    }
}

namespace dotless.Core.configuration
{
    public class DotlessConfiguration
    {
        public const string SectionName = "dotless";

        /// <summary>The function plugins whose functions the LESS may call.</summary>
        public List<IFunctionPlugin> Plugins { get; } = new List<IFunctionPlugin>();

        /// <summary>The application's "dotless" section, or a configuration without plugins.</summary>
        public static DotlessConfiguration GetDefault()
        {
            return ConfigurationManager.GetSection(SectionName) as DotlessConfiguration ?? new DotlessConfiguration();
        }
    }

    /// <summary>
    /// Reads &lt;dotless&gt;&lt;plugin name="..." assembly="..." /&gt;&lt;/dotless&gt;: each plugin is the
    /// IFunctionPlugin class of that assembly whose DisplayName (or else class name) is the name given.
    /// </summary>
    public class DotlessConfigurationSectionHandler : IConfigurationSectionHandler
    {
        public object Create(object parent, object configContext, XmlNode section)
        {
            var config = new DotlessConfiguration();
            foreach (XmlNode node in section.ChildNodes)
            {
                if (node.NodeType != XmlNodeType.Element || node.Name != "plugin") continue;
                string name = node.Attributes?["name"]?.Value;
                string assembly = node.Attributes?["assembly"]?.Value;
                if (string.IsNullOrEmpty(name) || string.IsNullOrEmpty(assembly))
                    throw new ConfigurationErrorsException("A dotless plugin needs a name and an assembly.", node);
                Type type = Assembly.Load(assembly).GetTypes().FirstOrDefault(t =>
                    typeof(IFunctionPlugin).IsAssignableFrom(t) && !t.IsAbstract && PluginName(t) == name);
                if (type == null)
                    throw new ConfigurationErrorsException("No dotless plugin " + name + " in " + assembly + ".", node);
                config.Plugins.Add((IFunctionPlugin)Activator.CreateInstance(type));
            }
            return config;
        }

        private static string PluginName(Type type)
        {
            var display = (DisplayNameAttribute)Attribute.GetCustomAttribute(type, typeof(DisplayNameAttribute));
            return display != null ? display.DisplayName : type.Name;
        }
    }
}
