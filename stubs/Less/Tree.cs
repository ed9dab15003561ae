// The plugin side of the dotless stand-in (see Less.cs): values as nodes, the environment that knows the
// plugins' functions, and the function base class that a plugin's function derives from.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using dotless.Core.Parser.Infrastructure;
using dotless.Core.Parser.Infrastructure.Nodes;
using dotless.Core.Plugins;

namespace dotless.Core.Plugins
{
    /// <summary>A plugin that adds functions: LESS function name → a class derived from Function.</summary>
    public interface IFunctionPlugin
    {
        Dictionary<string, Type> GetFunctions();
    }
}

namespace dotless.Core.Parser.Infrastructure.Nodes
{
    /// <summary>A value of the LESS being compiled.</summary>
    public abstract class Node
    {
        public abstract string ToCSS(Env env);
    }
}

namespace dotless.Core.Parser.Infrastructure
{
    /// <summary>What a function sees of the compilation: the functions that the plugins register.</summary>
    public class Env
    {
        private readonly Dictionary<string, Type> _functions = new Dictionary<string, Type>(StringComparer.OrdinalIgnoreCase);

        public void AddPlugin(IFunctionPlugin plugin)
        {
            foreach (KeyValuePair<string, Type> function in plugin.GetFunctions())
                _functions[function.Key] = function.Value;
        }

        /// <summary>A new object of the function registered under the name, or null.</summary>
        public Functions.Function GetFunction(string name)
        {
            Type type;
            if (!_functions.TryGetValue(name, out type)) return null;
            var function = (Functions.Function)Activator.CreateInstance(type);
            function.Name = name;
            return function;
        }
    }
}

namespace dotless.Core.Parser.Functions
{
    /// <summary>A LESS function: Call hands it its evaluated arguments, Evaluate computes its value.</summary>
    public abstract class Function
    {
        public string Name { get; set; }
        protected List<Node> Arguments { get; set; }

        public Node Call(Env env, IEnumerable<Node> arguments)
        {
            Arguments = arguments.ToList();
            return Evaluate(env);
        }

        protected abstract Node Evaluate(Env env);
    }
}

namespace dotless.Core.Parser.Tree
{
    /// <summary>A bare word, such as a variable name handed to a function.</summary>
    public class Keyword : Node
    {
        public Keyword(string value) { Value = value; }
        public string Value { get; set; }
        public override string ToCSS(Env env) { return Value; }
    }

    /// <summary>Text written to the CSS as it stands.</summary>
    public class TextNode : Node
    {
        public TextNode(string contents) { Value = contents; }
        public string Value { get; set; }
        public override string ToCSS(Env env) { return Value; }
    }

    /// <summary>A quoted string ("a" or 'a'; ~"a" is written without its quotes). Value is the text inside.</summary>
    public class Quoted : TextNode
    {
        public Quoted(string value, char quote, bool escaped) : base(value)
        {
            Quote = quote;
            Escaped = escaped;
        }
        public char Quote { get; }
        public bool Escaped { get; }
        public override string ToCSS(Env env) { return Escaped ? Value : Quote + Value + Quote; }
    }

    /// <summary>
    /// A colour: from #rgb or #rrggbb (with or without #) or a 0xRRGGBB number, written as #rrggbb; any other
    /// text (a colour name, rgba(...)) is written as it stands.
    /// </summary>
    public class Color : Node
    {
        private readonly string _text;

        public Color(int rgb)
        {
            R = (rgb >> 16) & 0xFF;
            G = (rgb >> 8) & 0xFF;
            B = rgb & 0xFF;
        }

        public Color(string color)
        {
            string hex = (color ?? "").Trim().TrimStart('#');
            int value;
            bool isHex = (hex.Length == 3 || hex.Length == 6) &&
                         int.TryParse(hex, NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture, out value);
            if (!isHex)
            {
                _text = (color ?? "").Trim();
                return;
            }
            if (hex.Length == 3) hex = string.Concat(hex.Select(c => new string(c, 2)));
            R = Convert.ToInt32(hex.Substring(0, 2), 16);
            G = Convert.ToInt32(hex.Substring(2, 2), 16);
            B = Convert.ToInt32(hex.Substring(4, 2), 16);
        }

        public int R { get; }
        public int G { get; }
        public int B { get; }

        public override string ToCSS(Env env)
        {
            return _text ?? string.Format(CultureInfo.InvariantCulture, "#{0:x2}{1:x2}{2:x2}", R, G, B);
        }
    }

    /// <summary>A number with its unit (px, em, %, or none).</summary>
    public class Number : Node
    {
        public Number(double value) : this(value, "") { }

        public Number(double value, string unit)
        {
            Value = value;
            Unit = unit ?? "";
        }

        public Number(string value, string unit) : this(double.Parse(value.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture), unit) { }

        public double Value { get; }
        public string Unit { get; }

        public override string ToCSS(Env env)
        {
            return Value.ToString("0.########", CultureInfo.InvariantCulture) + Unit;
        }
    }
}
