// The record selection formula of the Crystal Reports stand-in (see ReportDocument.cs), translated into a SQL WHERE.
// The subset it reads: {Table.Field} and {?Parameter} references, 'quoted' and "quoted" strings (a doubled quote
// stands for itself), numbers, true and false, = <> < > <= >=, and, or, not, parentheses, IsNull({Table.Field}),
// and // comments. Every value goes into the command as a parameter; anything else is refused.
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Globalization;
using System.Linq;
using CrystalDecisions.Shared;

namespace CrystalDecisions
{
    internal sealed class SelectionFormula
    {
        private enum Kind { Field, Parameter, Text, Number, Word, Symbol, End }

        private sealed class Token
        {
            public Kind Kind;
            public string Value;
        }

        private static readonly string[] Comparisons = { "<=", ">=", "<>", "=", "<", ">" };

        private readonly List<Token> tokens;
        private readonly List<string> aliases;
        private readonly ParameterFields parameters;
        private readonly DbCommand command;
        private int next;

        private SelectionFormula(string formula, List<string> aliases, ParameterFields parameters, DbCommand command)
        {
            tokens = Tokenize(formula);
            this.aliases = aliases;
            this.parameters = parameters;
            this.command = command;
        }

        /// <summary>The formula as SQL over the given table aliases, its values added to command; "" for no formula.</summary>
        internal static string ToSql(string formula, List<string> aliases, ParameterFields parameters, DbCommand command)
        {
            // The real engine evaluates on each record itself whatever part of the formula it
            // cannot pass to the database. Here the database evaluates the whole formula, so text
            // comparisons follow the connection's collation.
            var reader = new SelectionFormula(formula ?? "", aliases, parameters, command);
            if (reader.Peek.Kind == Kind.End)
                return "";
            string sql = reader.Or();
            if (reader.Peek.Kind != Kind.End)
                throw reader.Unexpected();
            return sql;
        }

        /// <summary>A parameter's single current value, converted to its kind; Nothing when it has none.</summary>
        internal static object CurrentValue(ParameterField field)
        {
            // The real engine supports multi-valued and range parameters. Here a parameter with
            // more than one current value, or with a range value, counts as having none, so a
            // formula that uses it throws.
            if (field.CurrentValues.Count != 1 || !(field.CurrentValues[0] is ParameterDiscreteValue discrete) || discrete.Value == null)
                return null;
            object value = discrete.Value;
            switch (field.ParameterValueType)
            {
                case ParameterValueKind.BooleanParameter: return Convert.ToBoolean(value);
                case ParameterValueKind.NumberParameter:
                case ParameterValueKind.CurrencyParameter: return Convert.ToDecimal(value);
                case ParameterValueKind.DateParameter:
                case ParameterValueKind.DateTimeParameter: return Convert.ToDateTime(value);
                case ParameterValueKind.StringParameter: return Convert.ToString(value);
                default: return value;
            }
        }

        private Token Peek => tokens[next];

        private bool Take(Kind kind, string value)
        {
            if (Peek.Kind != kind || !string.Equals(Peek.Value, value, StringComparison.OrdinalIgnoreCase))
                return false;
            next++;
            return true;
        }

        private void Expect(string symbol)
        {
            if (!Take(Kind.Symbol, symbol))
                throw Unexpected();
        }

        private FormatException Unexpected()
        {
            string what = Peek.Kind == Kind.End ? "the end" : "'" + Peek.Value + "'";
            return new FormatException("The record selection formula has " + what + " where the stand-in cannot read it.");
        }

        private string Or()
        {
            var parts = new List<string> { And() };
            while (Take(Kind.Word, "or"))
                parts.Add(And());
            return parts.Count == 1 ? parts[0] : "(" + string.Join(" OR ", parts) + ")";
        }

        private string And()
        {
            var parts = new List<string> { Not() };
            while (Take(Kind.Word, "and"))
                parts.Add(Not());
            return parts.Count == 1 ? parts[0] : "(" + string.Join(" AND ", parts) + ")";
        }

        private string Not()
        {
            if (Take(Kind.Word, "not"))
                return "(NOT " + Not() + ")";
            string left = Operand();
            // Crystal's formula language also has arithmetic, the & join, and operators such as
            // in, like and startswith. None of these is a comparison here, so they fail as
            // unexpected input, in Operand or in Tokenize.
            string op = Comparisons.FirstOrDefault(c => Take(Kind.Symbol, c));
            return op == null ? left : "(" + left + " " + op + " " + Operand() + ")";
        }

        private string Operand()
        {
            Token token = Peek;
            if (Take(Kind.Symbol, "("))
            {
                string inner = Or();
                Expect(")");
                return inner;
            }
            // IsNull is the only function read. Any other function of the Crystal formula
            // language, such as ToText or CurrentDate, is a Word token that falls through to
            // Unexpected.
            if (Take(Kind.Word, "isnull"))
            {
                Expect("(");
                if (Peek.Kind != Kind.Field)
                    throw Unexpected();
                string field = Operand();
                Expect(")");
                return "(" + field + " IS NULL)";
            }
            if (Take(Kind.Word, "true"))
                return Value(true);
            if (Take(Kind.Word, "false"))
                return Value(false);
            if (token.Kind == Kind.Field || token.Kind == Kind.Parameter || token.Kind == Kind.Text || token.Kind == Kind.Number)
                next++;
            switch (token.Kind)
            {
                case Kind.Field: return Field(token.Value);
                case Kind.Parameter:
                    object value = CurrentValue(parameters[token.Value]);
                    if (value == null)
                        throw new InvalidOperationException("The parameter " + token.Value + " has no current value.");
                    return Value(value);
                case Kind.Text: return Value(token.Value);
                case Kind.Number: return Value(decimal.Parse(token.Value, CultureInfo.InvariantCulture));
                default: throw Unexpected();
            }
        }

        private string Field(string reference)
        {
            int dot = reference.IndexOf('.');
            string alias = dot < 0 ? null : aliases.FirstOrDefault(a => string.Equals(a, reference.Substring(0, dot).Trim(), StringComparison.OrdinalIgnoreCase));
            if (alias == null)
                throw new FormatException("The record selection formula names {" + reference + "}, which is no field of the report's tables.");
            return ReportQuery.Quote(alias) + "." + ReportQuery.Quote(reference.Substring(dot + 1).Trim());
        }

        private string Value(object value)
        {
            DbParameter parameter = command.CreateParameter();
            parameter.ParameterName = "@f" + command.Parameters.Count;
            parameter.Value = value;
            command.Parameters.Add(parameter);
            return parameter.ParameterName;
        }

        private static List<Token> Tokenize(string text)
        {
            var tokens = new List<Token>();
            int i = 0;
            while (i < text.Length)
            {
                char c = text[i];
                if (char.IsWhiteSpace(c))
                {
                    i++;
                }
                else if (c == '/' && i + 1 < text.Length && text[i + 1] == '/')
                {
                    int end = text.IndexOf('\n', i);
                    i = end < 0 ? text.Length : end;
                }
                else if (c == '{')
                {
                    int end = text.IndexOf('}', i);
                    if (end < 0)
                        throw new FormatException("The record selection formula has a '{' that is not closed.");
                    string inner = text.Substring(i + 1, end - i - 1).Trim();
                    if (inner.StartsWith("@"))
                        throw new FormatException("The stand-in reads no formula fields such as {" + inner + "}.");
                    tokens.Add(inner.StartsWith("?")
                        ? new Token { Kind = Kind.Parameter, Value = inner.Substring(1) }
                        : new Token { Kind = Kind.Field, Value = inner });
                    i = end + 1;
                }
                else if (c == '\'' || c == '"')
                {
                    var value = new System.Text.StringBuilder();
                    i++;
                    while (true)
                    {
                        if (i >= text.Length)
                            throw new FormatException("The record selection formula has a string that is not closed.");
                        if (text[i] == c && i + 1 < text.Length && text[i + 1] == c)
                        {
                            value.Append(c);
                            i += 2;
                        }
                        else if (text[i] == c)
                        {
                            i++;
                            break;
                        }
                        else
                        {
                            value.Append(text[i++]);
                        }
                    }
                    tokens.Add(new Token { Kind = Kind.Text, Value = value.ToString() });
                }
                else if (char.IsDigit(c) || (c == '.' && i + 1 < text.Length && char.IsDigit(text[i + 1])))
                {
                    int start = i;
                    while (i < text.Length && (char.IsDigit(text[i]) || text[i] == '.'))
                        i++;
                    tokens.Add(new Token { Kind = Kind.Number, Value = text.Substring(start, i - start) });
                }
                else if (char.IsLetter(c) || c == '_')
                {
                    int start = i;
                    while (i < text.Length && (char.IsLetterOrDigit(text[i]) || text[i] == '_'))
                        i++;
                    tokens.Add(new Token { Kind = Kind.Word, Value = text.Substring(start, i - start) });
                }
                else
                {
                    string symbol = Comparisons.Concat(new[] { "(", ")" }).FirstOrDefault(s => string.CompareOrdinal(text, i, s, 0, s.Length) == 0);
                    if (symbol == null)
                        throw new FormatException("The record selection formula has '" + c + "', which the stand-in cannot read.");
                    tokens.Add(new Token { Kind = Kind.Symbol, Value = symbol });
                    i += symbol.Length;
                }
            }
            tokens.Add(new Token { Kind = Kind.End, Value = "" });
            return tokens;
        }
    }
}
