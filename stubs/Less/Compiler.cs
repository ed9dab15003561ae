// The compiler of the dotless stand-in (see Less.cs): LESS text → blocks → CSS text.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using dotless.Core.Exceptions;
using dotless.Core.Parser.Infrastructure;
using dotless.Core.Parser.Infrastructure.Nodes;
using dotless.Core.Parser.Tree;

namespace dotless.Core.Exceptions
{
    /// <summary>LESS that the stand-in can't read or evaluate.</summary>
    [Serializable]
    public class ParserException : Exception
    {
        public ParserException(string message) : base(message) { }
        public ParserException(string message, Exception inner) : base(message, inner) { }
        protected ParserException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
    }
}

namespace dotless.Core.Parser
{
    internal sealed class LessCompiler
    {
        private abstract class Item { }

        private sealed class Line : Item
        {
            public string Property;   // null for an at-rule statement such as @import
            public string Value;
        }

        private sealed class Block : Item
        {
            public string Prelude;     // the selectors or the at-rule head; null for the style sheet itself
            public Block Parent;
            public readonly List<Item> Items = new List<Item>();
            public readonly Dictionary<string, string> Variables = new Dictionary<string, string>();
            public bool IsAtRule { get { return Prelude != null && Prelude.StartsWith("@"); } }
        }

        private enum Kind { Space, Quoted, Escaped, Variable, Number, Hash, Ident, Call, Url, Other }

        private sealed class Token
        {
            public Kind Kind;
            public string Text;        // as written; for Call the function's name
            public string Inner;       // the text inside the quotes, or a call's arguments
        }

        private static readonly Regex VariableDeclaration = new Regex(@"^@([\w-]+)\s*:([\s\S]*)$");
        private static readonly Regex NumberParts = new Regex(@"^([+-]?(?:\d+\.?\d*|\.\d+))(%|[a-zA-Z]+)?$");

        private readonly Env _env;
        private readonly HashSet<string> _evaluating = new HashSet<string>();

        public LessCompiler(Env env)
        {
            _env = env;
        }

        public string Compile(string less)
        {
            string text = StripComments(less);
            var root = new Block();
            int pos = 0;
            Parse(text, ref pos, root);
            var css = new StringBuilder();
            Write(root, new List<string>(), css, "");
            return css.ToString();
        }

        // ---------------------------------------------------------------- reading

        private static string StripComments(string less)
        {
            var sb = new StringBuilder(less.Length);
            int i = 0, urlDepth = 0;
            while (i < less.Length)
            {
                char c = less[i];
                if (c == '"' || c == '\'')
                {
                    int end = EndOfString(less, i);
                    sb.Append(less, i, end - i);
                    i = end;
                }
                else if (urlDepth == 0 && c == '/' && i + 1 < less.Length && less[i + 1] == '*')
                {
                    int end = less.IndexOf("*/", i + 2, StringComparison.Ordinal);
                    if (end < 0) throw new ParserException("Unclosed comment.");
                    i = end + 2;
                }
                else if (urlDepth == 0 && c == '/' && i + 1 < less.Length && less[i + 1] == '/')
                {
                    while (i < less.Length && less[i] != '\n') i++;
                }
                else
                {
                    if (c == '(' && (urlDepth > 0 || EndsWithUrl(sb))) urlDepth++;
                    else if (c == ')' && urlDepth > 0) urlDepth--;
                    sb.Append(c);
                    i++;
                }
            }
            return sb.ToString();
        }

        private static bool EndsWithUrl(StringBuilder sb)
        {
            return sb.Length >= 3 && string.Equals(sb.ToString(sb.Length - 3, 3), "url", StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>The position after the string that starts at start (its quote).</summary>
        private static int EndOfString(string text, int start)
        {
            char quote = text[start];
            for (int i = start + 1; i < text.Length; i++)
            {
                if (text[i] == '\\') i++;
                else if (text[i] == quote) return i + 1;
            }
            throw new ParserException("Unclosed string: " + text.Substring(start, Math.Min(40, text.Length - start)));
        }

        /// <summary>Reads the items of block up to its closing brace (the end of the text for the style sheet).</summary>
        private static void Parse(string text, ref int pos, Block block)
        {
            while (true)
            {
                int start = pos, depth = 0;
                while (pos < text.Length)
                {
                    char c = text[pos];
                    if (c == '"' || c == '\'') { pos = EndOfString(text, pos); continue; }
                    if (c == '(' || c == '[') depth++;
                    else if (c == ')' || c == ']') depth--;
                    else if (depth == 0 && (c == ';' || c == '{' || c == '}')) break;
                    pos++;
                }
                string chunk = text.Substring(start, pos - start).Trim();
                if (pos >= text.Length)
                {
                    if (block.Prelude != null) throw new ParserException("Missing '}' after " + block.Prelude);
                    Add(block, chunk);
                    return;
                }
                char stop = text[pos++];
                if (stop == '{')
                {
                    // A selector written with interpolation, such as .@{name}, keeps its @{name}
                    // text here. dotless puts the variable's value in its place.
                    var child = new Block { Prelude = Regex.Replace(chunk, @"\s+", " "), Parent = block };
                    Parse(text, ref pos, child);
                    block.Items.Add(child);
                    continue;
                }
                Add(block, chunk);
                if (stop == '}')
                {
                    if (block.Prelude == null) throw new ParserException("Unexpected '}'.");
                    return;
                }
            }
        }

        private static void Add(Block block, string statement)
        {
            if (statement.Length == 0) return;
            Match variable = VariableDeclaration.Match(statement);
            if (variable.Success)
            {
                block.Variables[variable.Groups[1].Value] = variable.Groups[2].Value.Trim();
            }
            else if (statement.StartsWith("@"))
            {
                // An @import is copied to the CSS as written. dotless reads an imported .less file
                // and compiles its rules in.
                block.Items.Add(new Line { Value = statement });
            }
            else
            {
                int colon = statement.IndexOf(':');
                // A statement with no colon, such as the mixin call .bordered;, throws here.
                // dotless would instead copy the mixin's declarations into this block.
                if (colon <= 0) throw new ParserException("Not supported by the LESS stand-in: " + statement);
                block.Items.Add(new Line { Property = statement.Substring(0, colon).Trim(), Value = statement.Substring(colon + 1).Trim() });
            }
        }

        // ---------------------------------------------------------------- writing

        private void Write(Block block, List<string> selectors, StringBuilder css, string indent)
        {
            var lines = block.Items.OfType<Line>().ToList();
            if (lines.Count > 0)
            {
                string inner = indent;
                if (selectors.Count > 0)
                {
                    css.Append(indent).Append(string.Join(",\n" + indent, selectors)).Append(" {\n");
                    inner = indent + "  ";
                }
                foreach (Line line in lines)
                {
                    css.Append(inner);
                    if (line.Property == null) css.Append(AtRule(line.Value, block));
                    else css.Append(line.Property).Append(": ").Append(Evaluate(line.Value, block));
                    css.Append(";\n");
                }
                if (selectors.Count > 0) css.Append(indent).Append("}\n");
            }
            foreach (Block child in block.Items.OfType<Block>())
            {
                if (child.IsAtRule)
                {
                    css.Append(indent).Append(AtRule(child.Prelude, block)).Append(" {\n");
                    Write(child, selectors, css, indent + "  ");
                    css.Append(indent).Append("}\n");
                }
                else
                {
                    Write(child, Combine(selectors, child.Prelude), css, indent);
                }
            }
        }

        /// <summary>An at-rule's keyword as written, the rest evaluated (variables in a media query).</summary>
        private string AtRule(string text, Block scope)
        {
            Match keyword = Regex.Match(text, @"^@[\w-]+");
            return keyword.Value + (text.Length > keyword.Length ? " " + Evaluate(text.Substring(keyword.Length), scope) : "");
        }

        /// <summary>Each parent selector with each own selector: &amp; stands for the parent, else a descendant.</summary>
        private static List<string> Combine(List<string> parents, string own)
        {
            List<string> mine = SplitTopLevel(own, ',').Select(s => s.Trim()).Where(s => s.Length > 0).ToList();
            if (parents.Count == 0) return mine.Select(s => s.Replace("&", "").Trim()).ToList();
            return parents.SelectMany(p => mine.Select(s => s.Contains("&") ? s.Replace("&", p) : p + " " + s)).ToList();
        }

        // ---------------------------------------------------------------- values

        private string Evaluate(string value, Block scope)
        {
            return Evaluate(Tokenize(value), scope).Trim();
        }

        private string Evaluate(List<Token> tokens, Block scope)
        {
            var sb = new StringBuilder();
            foreach (Token token in tokens)
            {
                switch (token.Kind)
                {
                    case Kind.Space: sb.Append(' '); break;
                    case Kind.Escaped: sb.Append(token.Inner); break;
                    case Kind.Variable: sb.Append(WithVariable(token.Text, scope, (text, where) => Evaluate(text, where))); break;
                    case Kind.Call: sb.Append(Call(token, scope)); break;
                    // Operators are copied as they stand. With @width: 10px, the value @width * 2
                    // becomes "10px * 2" here, while dotless works it out as 20px.
                    default: sb.Append(token.Text); break;
                }
            }
            return sb.ToString();
        }

        /// <summary>A registered function's value, or the call written as it stands with its arguments evaluated.</summary>
        private string Call(Token call, Block scope)
        {
            Node node = CallRegistered(call, scope);
            return node != null ? node.ToCSS(_env) : call.Text + "(" + Evaluate(call.Inner, scope) + ")";
        }

        private Node CallRegistered(Token call, Block scope)
        {
            var function = _env.GetFunction(call.Text);
            if (function == null) return null;
            List<Node> arguments = SplitTopLevel(call.Inner, ',')
                .Where((a, i) => a.Trim().Length > 0 || i > 0)
                .Select(a => ToNode(a, scope)).ToList();
            try
            {
                return function.Call(_env, arguments);
            }
            catch (Exception ex)
            {
                throw new ParserException("Error evaluating function " + call.Text + ": " + ex.Message, ex);
            }
        }

        /// <summary>A function argument as a node: a word is a Keyword, a string a Quoted, a variable its value's node.</summary>
        private Node ToNode(string text, Block scope)
        {
            List<Token> tokens = Tokenize(text.Trim());
            if (tokens.Count != 1) return new TextNode(Evaluate(tokens, scope).Trim());
            Token token = tokens[0];
            switch (token.Kind)
            {
                case Kind.Ident: return new Keyword(token.Text);
                case Kind.Quoted: return new Quoted(token.Inner, token.Text[0], false);
                case Kind.Escaped: return new Quoted(token.Inner, '"', true);
                case Kind.Hash: return new Color(token.Text);
                case Kind.Variable: return WithVariable(token.Text, scope, ToNode);
                case Kind.Call: return CallRegistered(token, scope) ?? new TextNode(Call(token, scope));
                case Kind.Number:
                    Match number = NumberParts.Match(token.Text);
                    return new Number(number.Groups[1].Value, number.Groups[2].Value);
                default: return new TextNode(token.Text);
            }
        }

        /// <summary>Evaluates the value of variable name (nearest block first) in the block that defines it.</summary>
        private T WithVariable<T>(string name, Block scope, Func<string, Block, T> evaluate)
        {
            Block where = scope;
            while (where != null && !where.Variables.ContainsKey(name)) where = where.Parent;
            if (where == null) throw new ParserException("variable @" + name + " is undefined");
            string key = name + "#" + where.GetHashCode();
            if (!_evaluating.Add(key)) throw new ParserException("Recursive variable definition for @" + name);
            try
            {
                return evaluate(where.Variables[name], where);
            }
            finally
            {
                _evaluating.Remove(key);
            }
        }

        private static List<string> SplitTopLevel(string text, char separator)
        {
            var parts = new List<string>();
            int depth = 0, start = 0;
            for (int i = 0; i < text.Length; i++)
            {
                char c = text[i];
                if (c == '"' || c == '\'') { i = EndOfString(text, i) - 1; continue; }
                if (c == '(' || c == '[') depth++;
                else if (c == ')' || c == ']') depth--;
                else if (c == separator && depth == 0)
                {
                    parts.Add(text.Substring(start, i - start));
                    start = i + 1;
                }
            }
            parts.Add(text.Substring(start));
            return parts;
        }

        private static List<Token> Tokenize(string text)
        {
            var tokens = new List<Token>();
            int i = 0;
            while (i < text.Length)
            {
                char c = text[i];
                int start = i;
                if (char.IsWhiteSpace(c))
                {
                    while (i < text.Length && char.IsWhiteSpace(text[i])) i++;
                    tokens.Add(new Token { Kind = Kind.Space, Text = " " });
                }
                else if (c == '"' || c == '\'' || (c == '~' && i + 1 < text.Length && (text[i + 1] == '"' || text[i + 1] == '\'')))
                {
                    int quote = c == '~' ? i + 1 : i;
                    i = EndOfString(text, quote);
                    // The text between the quotes is kept as written, including any @{name} in it.
                    // dotless replaces that with the variable's value.
                    tokens.Add(new Token { Kind = c == '~' ? Kind.Escaped : Kind.Quoted, Text = text.Substring(quote, i - quote), Inner = text.Substring(quote + 1, i - quote - 2) });
                }
                else if (c == '@' && i + 1 < text.Length && IsNameChar(text[i + 1]))
                {
                    i++;
                    while (i < text.Length && IsNameChar(text[i])) i++;
                    tokens.Add(new Token { Kind = Kind.Variable, Text = text.Substring(start + 1, i - start - 1) });
                }
                else if (c == '#' && i + 1 < text.Length && IsNameChar(text[i + 1]))
                {
                    i++;
                    while (i < text.Length && IsNameChar(text[i])) i++;
                    tokens.Add(new Token { Kind = Kind.Hash, Text = text.Substring(start, i - start) });
                }
                else if (StartsNumber(text, i))
                {
                    i++;
                    while (i < text.Length && (char.IsDigit(text[i]) || text[i] == '.')) i++;
                    if (i < text.Length && text[i] == '%') i++;
                    else while (i < text.Length && char.IsLetter(text[i])) i++;
                    tokens.Add(new Token { Kind = Kind.Number, Text = text.Substring(start, i - start) });
                }
                else if (char.IsLetter(c) || c == '_' || (c == '-' && i + 1 < text.Length && (char.IsLetter(text[i + 1]) || text[i + 1] == '-' || text[i + 1] == '_')))
                {
                    while (i < text.Length && IsNameChar(text[i])) i++;
                    string name = text.Substring(start, i - start);
                    if (i < text.Length && text[i] == '(')
                    {
                        int close = ClosingParenthesis(text, i);
                        string inner = text.Substring(i + 1, close - i - 1);
                        bool url = string.Equals(name, "url", StringComparison.OrdinalIgnoreCase);
                        tokens.Add(url ? new Token { Kind = Kind.Url, Text = text.Substring(start, close + 1 - start) }
                                       : new Token { Kind = Kind.Call, Text = name, Inner = inner });
                        i = close + 1;
                    }
                    else tokens.Add(new Token { Kind = Kind.Ident, Text = name });
                }
                else
                {
                    i++;
                    tokens.Add(new Token { Kind = Kind.Other, Text = c.ToString() });
                }
            }
            while (tokens.Count > 0 && tokens[0].Kind == Kind.Space) tokens.RemoveAt(0);
            while (tokens.Count > 0 && tokens[tokens.Count - 1].Kind == Kind.Space) tokens.RemoveAt(tokens.Count - 1);
            return tokens;
        }

        private static bool IsNameChar(char c)
        {
            return char.IsLetterOrDigit(c) || c == '-' || c == '_';
        }

        private static bool StartsNumber(string text, int i)
        {
            char c = text[i];
            bool digitAt(int j) => j < text.Length && char.IsDigit(text[j]);
            if (char.IsDigit(c)) return i == 0 || !IsNameChar(text[i - 1]);
            if (c == '.') return digitAt(i + 1);
            if (c == '-' || c == '+') return (digitAt(i + 1) || (i + 2 < text.Length && text[i + 1] == '.' && digitAt(i + 2))) && (i == 0 || !IsNameChar(text[i - 1]));
            return false;
        }

        private static int ClosingParenthesis(string text, int open)
        {
            int depth = 0;
            for (int i = open; i < text.Length; i++)
            {
                char c = text[i];
                if (c == '"' || c == '\'') { i = EndOfString(text, i) - 1; continue; }
                if (c == '(') depth++;
                else if (c == ')' && --depth == 0) return i;
            }
            throw new ParserException("Missing ')' in " + text);
        }
    }
}
