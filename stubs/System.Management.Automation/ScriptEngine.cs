// Stand-in for the PowerShell language of a remote session: runs the small subset of script text the SCVMM connector
// sends (statements, assignments, pipelines, cmdlet parameters, hashtables, script blocks, if/while, comparisons).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Management.Automation;
using System.Text;

namespace ScvmmStandIn
{
    /// <summary>A script block: its text, run when a cmdlet calls it.</summary>
    public sealed class ScriptBlock
    {
        internal ScriptBlock(string text) { Text = text; }
        internal string Text { get; }
        public override string ToString() => Text;
    }

    /// <summary>The parameters a cmdlet is called with.</summary>
    internal sealed class CmdletCall
    {
        internal string Name;
        internal ScriptEngine Engine;
        internal Dictionary<string, object> Named = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        internal List<object> Positional = new List<object>();
        internal List<object> Input = new List<object>();

        internal bool Has(string name) => Named.ContainsKey(name);
        internal object Arg(string name, int position = -1)
        {
            if (Named.TryGetValue(name, out object value)) return value;
            return position >= 0 && position < Positional.Count ? Positional[position] : null;
        }
        internal string Text(string name, int position = -1) => Arg(name, position)?.ToString();
        internal bool Switch(string name) => Named.TryGetValue(name, out object value) && ScriptEngine.IsTrue(value);

        /// <summary>Reports an error: terminating with -ErrorAction Stop, else written to the error stream.</summary>
        internal void Error(string message, string errorId)
        {
            var record = new ErrorRecord(new RuntimeException(message), errorId, Name);
            // Only the -ErrorAction parameter decides this; $ErrorActionPreference, which
            // PowerShell also honours, is never read.
            if (string.Equals(Text("ErrorAction"), "Stop", StringComparison.OrdinalIgnoreCase)) throw new RemoteException(record);
            Engine.Errors.Add(record);
        }
    }

    internal sealed class ScriptEngine
    {
        private readonly Dictionary<string, object> m_variables = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        internal readonly ScvmmServer Server;
        internal readonly List<ErrorRecord> Errors = new List<ErrorRecord>();
        /// <summary>Set by "return": the statements of the script or block stop there.</summary>
        internal bool Returning;

        internal ScriptEngine(ScvmmServer server) { Server = server; }

        internal object GetVariable(string name) => m_variables.TryGetValue(name, out object value) ? value : null;
        internal void SetVariable(string name, object value) => m_variables[name] = value;

        internal List<object> RunScript(string text, List<object> input)
        {
            lock (Server)
            {
                Server.AdvanceJobs();
                object saved = GetVariable("input");
                SetVariable("input", input);
                try { return new Parser(this, text).RunStatements(); }
                finally { SetVariable("input", saved); Returning = false; }
            }
        }

        internal List<object> RunCommand(string name, Dictionary<string, object> parameters, List<object> input)
        {
            lock (Server)
            {
                var call = new CmdletCall { Name = name, Engine = this, Input = input ?? new List<object>() };
                foreach (var parameter in parameters) call.Named[parameter.Key] = parameter.Value;
                return Invoke(call);
            }
        }

        /// <summary>Runs a script block with $_ set to the given object.</summary>
        internal object RunBlock(ScriptBlock block, object current)
        {
            object saved = GetVariable("_");
            SetVariable("_", current);
            try { return Unwrap(new Parser(this, block.Text).RunStatements()); }
            finally { SetVariable("_", saved); Returning = false; }
        }

        internal List<object> Invoke(CmdletCall call)
        {
            if (!Cmdlets.Table.TryGetValue(call.Name, out Func<CmdletCall, IEnumerable<object>> cmdlet))
                throw new RemoteException(new ErrorRecord(new RuntimeException($"The term '{call.Name}' is not recognized as the name of a cmdlet, function, script file, or operable program."), "CommandNotFoundException", call.Name));
            Server.LastJob = null;
            var output = (cmdlet(call) ?? Enumerable.Empty<object>()).ToList();
            string jobVariable = call.Text("JobVariable");
            if (jobVariable != null && call.Engine.Server.LastJob != null) SetVariable(jobVariable, call.Engine.Server.LastJob);
            return output;
        }

        internal static object Unwrap(List<object> values) => values.Count == 0 ? null : values.Count == 1 ? values[0] : (object)values.ToArray();

        internal static IEnumerable<object> Enumerate(object value)
        {
            if (value == null) yield break;
            if (value is string || value is PSObject || value is Hashtable || !(value is IEnumerable list)) { yield return value; yield break; }
            foreach (object item in list) yield return item;
        }

        internal static bool IsTrue(object value)
        {
            switch (value)
            {
                case null: return false;
                case bool b: return b;
                case string s: return s.Length > 0;
                case int i: return i != 0;
                case long l: return l != 0;
                case double d: return d != 0;
                // Any non-empty collection counts as true here, so @(0) and @($false) are true;
                // PowerShell judges a one-element collection by the truth of that element.
                case ICollection c: return c.Count > 0;
                // Other types are true, a decimal or unsigned zero included; PowerShell treats any
                // numeric zero as false.
                default: return true;
            }
        }

        /// <summary>The member of an object, with member enumeration over collections.</summary>
        internal static object Member(object target, string name)
        {
            switch (target)
            {
                case null: return null;
                case PSObject ps when ps.Properties[name] != null: return ps.Properties[name].Value;
                case PSObject ps when !ReferenceEquals(ps.BaseObject, ps): return Member(ps.BaseObject, name);
                case PSObject _: return null;
                // A Hashtable gives only its keys, so $h.Count is null unless a key named Count
                // exists; PowerShell falls back to the Hashtable's own properties.
                case Hashtable table: return table.ContainsKey(name) ? table[name] : null;
                case string s when name.Equals("Length", StringComparison.OrdinalIgnoreCase): return s.Length;
                case ICollection c when name.Equals("Count", StringComparison.OrdinalIgnoreCase): return c.Count;
            }
            if (!(target is string) && target is IEnumerable items)
                return Unwrap(items.Cast<object>().SelectMany(item => Enumerate(Member(item, name))).ToList());
            var property = target.GetType().GetProperties().FirstOrDefault(p => p.Name.Equals(name, StringComparison.OrdinalIgnoreCase) && p.GetIndexParameters().Length == 0);
            return property?.GetValue(target);
        }

        internal static bool Equal(object left, object right)
        {
            if (left == null || right == null) return left == null && right == null;
            if (IsNumber(left) && IsNumber(right)) return Convert.ToDouble(left) == Convert.ToDouble(right);
            if (left is bool || right is bool) return IsTrue(left) == IsTrue(right);
            // A collection on the left is compared as a whole through its ToString; PowerShell's
            // -eq filters it element by element instead.
            return string.Equals(left.ToString(), right.ToString(), StringComparison.OrdinalIgnoreCase);
        }

        internal static int Compare(object left, object right)
        {
            // If either side is a number, both become doubles; PowerShell converts the right side
            // to the left side's type instead. So '10' -lt 9 is false here (10 < 9) but true in
            // PowerShell (string order). A non-numeric string throws FormatException here.
            if (IsNumber(left) || IsNumber(right)) return Convert.ToDouble(left ?? 0, CultureInfo.InvariantCulture).CompareTo(Convert.ToDouble(right ?? 0, CultureInfo.InvariantCulture));
            if (left is DateTime dl && right is DateTime dr) return dl.CompareTo(dr);
            return string.Compare(left?.ToString(), right?.ToString(), StringComparison.OrdinalIgnoreCase);
        }

        internal static bool IsNumber(object value) => value is int || value is long || value is double || value is decimal || value is uint || value is ulong;

        internal static bool Like(object value, object pattern)
        {
            // Only * and ? are wildcards; [a-z] ranges and backtick escapes, which PowerShell's
            // -like accepts, are matched as literal text.
            string regex = "^" + System.Text.RegularExpressions.Regex.Escape(pattern?.ToString() ?? "").Replace("\\*", ".*").Replace("\\?", ".") + "$";
            return System.Text.RegularExpressions.Regex.IsMatch(value?.ToString() ?? "", regex, System.Text.RegularExpressions.RegexOptions.IgnoreCase);
        }
    }

    /// <summary>Parses and runs script text in one pass; blocks are kept as text and parsed when they run.</summary>
    internal sealed class Parser
    {
        private readonly ScriptEngine m_engine;
        private readonly string m_text;
        private int m_pos;

        internal Parser(ScriptEngine engine, string text) { m_engine = engine; m_text = text ?? string.Empty; }

        private char Peek(int offset = 0) => m_pos + offset < m_text.Length ? m_text[m_pos + offset] : '\0';
        private bool AtEnd => m_pos >= m_text.Length;

        private void SkipBlanks()
        {
            while (!AtEnd)
            {
                char c = Peek();
                if (c == ' ' || c == '\t') m_pos++;
                else if (c == '`' && (Peek(1) == '\n' || Peek(1) == '\r')) { m_pos++; while (Peek() == '\r' || Peek() == '\n') m_pos++; }
                else if (c == '#') { while (!AtEnd && Peek() != '\n') m_pos++; }
                else break;
            }
        }

        private void SkipAllWhite()
        {
            while (true)
            {
                SkipBlanks();
                if (Peek() == '\r' || Peek() == '\n') m_pos++; else break;
            }
        }

        private bool StatementEnds()
        {
            SkipBlanks();
            char c = Peek();
            return AtEnd || c == ';' || c == '\r' || c == '\n' || c == '}' || c == ')';
        }

        private bool Keyword(string word)
        {
            if (string.Compare(m_text, m_pos, word, 0, word.Length, StringComparison.OrdinalIgnoreCase) != 0) return false;
            char next = Peek(word.Length);
            if (char.IsLetterOrDigit(next) || next == '-' || next == '_') return false;
            m_pos += word.Length;
            return true;
        }

        private void Expect(char c)
        {
            SkipAllWhite();
            if (Peek() != c) throw Fail($"Missing '{c}'.");
            m_pos++;
        }

        private Exception Fail(string message) =>
            new RemoteException(new ErrorRecord(new RuntimeException($"{message} At char {m_pos}."), "ParseException", "Parser"));

        /// <summary>The text of a bracketed group starting at the opening bracket, the brackets left out.</summary>
        private string Group(char open, char close)
        {
            Expect(open);
            int start = m_pos, depth = 1;
            while (!AtEnd)
            {
                char c = Peek();
                if (c == '\'' || c == '"') { ReadString(); continue; }
                if (c == open) depth++;
                else if (c == close && --depth == 0) { m_pos++; return m_text.Substring(start, m_pos - 1 - start); }
                m_pos++;
            }
            throw Fail($"Missing '{close}'.");
        }

        internal List<object> RunStatements()
        {
            var output = new List<object>();
            while (true)
            {
                SkipAllWhite();
                while (Peek() == ';') { m_pos++; SkipAllWhite(); }
                if (AtEnd || m_engine.Returning) return output;
                output.AddRange(RunStatement());
            }
        }

        private List<object> RunStatement()
        {
            if (Keyword("while"))
            {
                string condition = Group('(', ')');
                string body = Group('{', '}');
                var output = new List<object>();
                // The loop stops silently after 100000 passes; PowerShell would keep looping while
                // the condition holds.
                for (int guard = 0; guard < 100000 && !m_engine.Returning && ScriptEngine.IsTrue(Evaluate(condition)); guard++)
                    output.AddRange(new Parser(m_engine, body).RunStatements());
                return output;
            }
            if (Keyword("if"))
            {
                while (true)
                {
                    bool condition = ScriptEngine.IsTrue(Evaluate(Group('(', ')')));
                    string body = Group('{', '}');
                    if (condition) { SkipElse(); return new Parser(m_engine, body).RunStatements(); }
                    SkipAllWhite();
                    if (Keyword("elseif")) continue;
                    if (Keyword("else")) return new Parser(m_engine, Group('{', '}')).RunStatements();
                    return new List<object>();
                }
            }
            if (Keyword("return"))
            {
                List<object> value = StatementEnds() ? new List<object>() : RunPipeline();
                m_engine.Returning = true;
                return value;
            }
            int start = m_pos;
            if (Peek() == '$')
            {
                m_pos++;
                string name = ReadName();
                SkipBlanks();
                if (Peek() == '=' && Peek(1) != '=')
                {
                    m_pos++;
                    SkipAllWhite();
                    m_engine.SetVariable(name, ScriptEngine.Unwrap(RunPipeline()));
                    return new List<object>();
                }
                m_pos = start;
            }
            return RunPipeline();
        }

        private void SkipElse()
        {
            while (true)
            {
                int save = m_pos;
                SkipAllWhite();
                if (Keyword("elseif")) { Group('(', ')'); Group('{', '}'); continue; }
                if (Keyword("else")) { Group('{', '}'); return; }
                m_pos = save;
                return;
            }
        }

        private object Evaluate(string expression)
        {
            var parser = new Parser(m_engine, expression);
            parser.SkipAllWhite();
            return parser.ParseExpression();
        }

        private List<object> RunPipeline()
        {
            List<object> pipe = null;
            while (true)
            {
                SkipBlanks();
                char c = Peek();
                if (char.IsLetter(c)) pipe = RunCmdlet(pipe);
                else pipe = ScriptEngine.Enumerate(ParseExpression()).ToList();
                SkipBlanks();
                if (Peek() != '|') return pipe;
                m_pos++;
                SkipAllWhite();
            }
        }

        private List<object> RunCmdlet(List<object> input)
        {
            var call = new CmdletCall { Name = ReadBareWord(), Engine = m_engine, Input = input ?? new List<object>() };
            while (!StatementEnds() && Peek() != '|')
            {
                if (Peek() == '-' && char.IsLetter(Peek(1)))
                {
                    m_pos++;
                    string name = ReadName();
                    if (Peek() == ':') { m_pos++; call.Named[name] = ParseArgument(); continue; }
                    if (StatementEnds() || Peek() == '|' || (Peek() == '-' && char.IsLetter(Peek(1)))) call.Named[name] = true;
                    else call.Named[name] = ParseArgument();
                }
                else call.Positional.Add(ParseArgument());
            }
            return m_engine.Invoke(call);
        }

        /// <summary>A value in argument mode: one atom or a comma list.</summary>
        private object ParseArgument()
        {
            var items = new List<object> { ParseArgumentAtom() };
            while (true)
            {
                SkipBlanks();
                if (Peek() != ',') break;
                m_pos++;
                SkipAllWhite();
                items.Add(ParseArgumentAtom());
            }
            return items.Count == 1 ? items[0] : items.ToArray();
        }

        private object ParseArgumentAtom()
        {
            SkipBlanks();
            char c = Peek();
            if (c == '$' || c == '\'' || c == '"' || c == '(' || c == '@' || c == '{')
                return ParsePostfix();
            int start = m_pos;
            while (!AtEnd && " \t\r\n,|;)}".IndexOf(Peek()) < 0) m_pos++;
            string word = m_text.Substring(start, m_pos - start);
            if (char.IsDigit(c) || (c == '-' && char.IsDigit(Peek(1))))
            {
                var number = new Parser(m_engine, word);
                object value = number.ReadNumber();
                if (number.AtEnd) return value;
            }
            return word;
        }

        private string ReadName()
        {
            int start = m_pos;
            while (!AtEnd && (char.IsLetterOrDigit(Peek()) || Peek() == '_')) m_pos++;
            if (m_pos == start && Peek() == '_') m_pos++;
            return m_text.Substring(start, m_pos - start);
        }

        private string ReadBareWord()
        {
            int start = m_pos;
            while (!AtEnd && (char.IsLetterOrDigit(Peek()) || Peek() == '-' || Peek() == '_' || Peek() == '.')) m_pos++;
            return m_text.Substring(start, m_pos - start);
        }

        #region Expressions

        internal object ParseExpression()
        {
            object left = ParseAnd();
            // Both sides are always evaluated, commands included; PowerShell's -or and -and skip
            // the right side once the left side decides the result.
            while (Operator("-or")) { object right = ParseAnd(); left = ScriptEngine.IsTrue(left) || ScriptEngine.IsTrue(right); }
            return left;
        }

        private object ParseAnd()
        {
            object left = ParseNot();
            while (Operator("-and")) { object right = ParseNot(); left = ScriptEngine.IsTrue(left) && ScriptEngine.IsTrue(right); }
            return left;
        }

        private object ParseNot()
        {
            SkipBlanks();
            if (Operator("-not")) return !ScriptEngine.IsTrue(ParseNot());
            if (Peek() == '!') { m_pos++; return !ScriptEngine.IsTrue(ParseNot()); }
            return ParseComparison();
        }

        private object ParseComparison()
        {
            object left = ParseAdditive();
            if (Operator("-is"))
            {
                string type = Convert.ToString(ParseAdditive());
                // -is only tests the TypeName set on a PSObject, so a plain .NET value never
                // matches, and neither do base types or interfaces, unlike PowerShell's type test.
                return left is PSObject ps && string.Equals(ps.TypeName, type, StringComparison.OrdinalIgnoreCase);
            }
            foreach (string op in new[] { "-eq", "-ne", "-lt", "-le", "-gt", "-ge", "-notlike", "-like" })
            {
                if (!Operator(op)) continue;
                object right = ParseAdditive();
                switch (op)
                {
                    case "-eq": return ScriptEngine.Equal(left, right);
                    case "-ne": return !ScriptEngine.Equal(left, right);
                    case "-lt": return ScriptEngine.Compare(left, right) < 0;
                    case "-le": return ScriptEngine.Compare(left, right) <= 0;
                    case "-gt": return ScriptEngine.Compare(left, right) > 0;
                    case "-ge": return ScriptEngine.Compare(left, right) >= 0;
                    case "-like": return ScriptEngine.Like(left, right);
                    default: return !ScriptEngine.Like(left, right);
                }
            }
            return left;
        }

        private object ParseAdditive()
        {
            object left = ParseMultiplicative();
            while (true)
            {
                SkipBlanks();
                if (Peek() != '+') return left;
                m_pos++;
                SkipBlanks();
                object right = ParseMultiplicative();
                // If either side is a string, this concatenates, so 1 + '2' gives '12' here and 3
                // in PowerShell, where only the left operand's type decides.
                left = left is string || right is string ? (object)(Convert.ToString(left) + Convert.ToString(right))
                    : left is int li && right is int ri ? (object)(li + ri)
                    : Convert.ToDouble(left) + Convert.ToDouble(right);
            }
        }

        private object ParseMultiplicative()
        {
            object left = ParsePostfix();
            while (true)
            {
                SkipBlanks();
                if (Peek() != '*') return left;
                m_pos++;
                SkipBlanks();
                object right = ParsePostfix();
                left = left is int li && right is int ri ? (object)(li * ri) : Convert.ToDouble(left) * Convert.ToDouble(right);
            }
        }

        private bool Operator(string op)
        {
            SkipBlanks();
            return Keyword(op);
        }

        private object ParsePostfix()
        {
            object value = ParsePrimary();
            while (true)
            {
                if (Peek() == '.' && (char.IsLetter(Peek(1)) || Peek(1) == '_'))
                {
                    m_pos++;
                    string name = ReadName();
                    if (Peek() == '(') value = CallMethod(value, name, ParseArguments());
                    else value = ScriptEngine.Member(value, name);
                }
                else if (Peek() == '[')
                {
                    object index = Evaluate(Group('[', ']'));
                    var items = ScriptEngine.Enumerate(value).ToList();
                    if (value is Hashtable table) value = table[index];
                    else { int i = Convert.ToInt32(index); if (i < 0) i += items.Count; value = i >= 0 && i < items.Count ? items[i] : null; }
                }
                else return value;
            }
        }

        private List<object> ParseArguments()
        {
            string text = Group('(', ')');
            var parser = new Parser(m_engine, text);
            var args = new List<object>();
            parser.SkipAllWhite();
            while (!parser.AtEnd)
            {
                args.Add(parser.ParseExpression());
                parser.SkipAllWhite();
                if (parser.Peek() == ',') { parser.m_pos++; parser.SkipAllWhite(); }
            }
            return args;
        }

        private static object CallMethod(object target, string name, List<object> args)
        {
            // Only ToString and Add on a string dictionary can be called; any other .NET method,
            // such as 'a'.ToUpper(), throws MethodNotFound even though the type has it.
            if (name.Equals("ToString", StringComparison.OrdinalIgnoreCase)) return Convert.ToString(target, CultureInfo.InvariantCulture);
            if (target is IDictionary<string, string> dictionary && name.Equals("Add", StringComparison.OrdinalIgnoreCase))
            {
                dictionary.Add(Convert.ToString(args[0]), Convert.ToString(args[1]));
                return null;
            }
            throw new RemoteException(new ErrorRecord(new RuntimeException($"Method invocation failed because [{target?.GetType().FullName}] does not contain a method named '{name}'."), "MethodNotFound", name));
        }

        private object ParsePrimary()
        {
            SkipBlanks();
            char c = Peek();
            if (c == '$')
            {
                m_pos++;
                string name = ReadName();
                if (name.Equals("true", StringComparison.OrdinalIgnoreCase)) return true;
                if (name.Equals("false", StringComparison.OrdinalIgnoreCase)) return false;
                if (name.Equals("null", StringComparison.OrdinalIgnoreCase)) return null;
                return m_engine.GetVariable(name);
            }
            if (c == '\'' || c == '"') return ReadString();
            if (c == '@' && Peek(1) == '{') { m_pos++; return ParseHashtable(Group('{', '}')); }
            if (c == '@' && Peek(1) == '(') { m_pos++; return new Parser(m_engine, Group('(', ')')).RunStatements().ToArray(); }
            if (c == '(')
            {
                var parser = new Parser(m_engine, Group('(', ')'));
                parser.SkipAllWhite();
                return ScriptEngine.Unwrap(parser.RunPipeline());
            }
            if (c == '{') return new ScriptBlock(Group('{', '}'));
            // A type literal such as [int] yields its text, int, not a Type object as in
            // PowerShell.
            if (c == '[') return Group('[', ']').Trim();
            if (char.IsDigit(c) || c == '-') return ReadNumber();
            if (char.IsLetter(c)) return ReadBareWord();
            throw Fail($"Unexpected '{c}'.");
        }

        private object ReadNumber()
        {
            int start = m_pos;
            if (Peek() == '-') m_pos++;
            while (char.IsDigit(Peek()) || Peek() == '.') m_pos++;
            string digits = m_text.Substring(start, m_pos - start);
            long factor = 1;
            // KB, MB, GB and TB are recognised; PowerShell's PB suffix, hexadecimal literals and
            // type suffixes such as L are not.
            foreach (var unit in new[] { ("KB", 1L << 10), ("MB", 1L << 20), ("GB", 1L << 30), ("TB", 1L << 40) })
                if (string.Compare(m_text, m_pos, unit.Item1, 0, 2, StringComparison.OrdinalIgnoreCase) == 0) { factor = unit.Item2; m_pos += 2; break; }
            if (digits.Contains(".")) return double.Parse(digits, CultureInfo.InvariantCulture) * factor;
            long value = long.Parse(digits, CultureInfo.InvariantCulture) * factor;
            return value >= int.MinValue && value <= int.MaxValue ? (object)(int)value : value;
        }

        private string ReadString()
        {
            char quote = Peek();
            m_pos++;
            var sb = new StringBuilder();
            while (!AtEnd)
            {
                char c = Peek();
                if (c == quote)
                {
                    if (Peek(1) == quote) { sb.Append(quote); m_pos += 2; continue; }
                    m_pos++;
                    return sb.ToString();
                }
                if (quote == '"' && c == '`' && m_pos + 1 < m_text.Length)
                {
                    char e = Peek(1);
                    // Only `n, `r and `t are translated; any other escaped character is kept as
                    // itself, so `0 gives the digit 0 rather than PowerShell's null character.
                    sb.Append(e == 'n' ? '\n' : e == 'r' ? '\r' : e == 't' ? '\t' : e);
                    m_pos += 2;
                    continue;
                }
                if (quote == '"' && c == '$' && (char.IsLetter(Peek(1)) || Peek(1) == '_'))
                {
                    m_pos++;
                    sb.Append(Convert.ToString(m_engine.GetVariable(ReadName()), CultureInfo.InvariantCulture));
                    continue;
                }
                // The subexpression is read as a single expression, not as statements, so a
                // command name inside $( ) comes back as its own text instead of running.
                if (quote == '"' && c == '$' && Peek(1) == '(')
                {
                    m_pos++;
                    sb.Append(Convert.ToString(Evaluate(Group('(', ')')), CultureInfo.InvariantCulture));
                    continue;
                }
                sb.Append(c);
                m_pos++;
            }
            throw Fail("The string is missing the terminator.");
        }

        private Hashtable ParseHashtable(string text)
        {
            var table = new Hashtable(StringComparer.OrdinalIgnoreCase);
            var parser = new Parser(m_engine, text);
            while (true)
            {
                parser.SkipAllWhite();
                while (parser.Peek() == ';') { parser.m_pos++; parser.SkipAllWhite(); }
                if (parser.AtEnd) return table;
                object key = parser.Peek() == '\'' || parser.Peek() == '"' ? parser.ReadString() : parser.ReadBareWord();
                parser.Expect('=');
                parser.SkipAllWhite();
                table[key] = parser.ParseExpression();
            }
        }

        #endregion
    }
}
