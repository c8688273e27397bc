// Stand-in for the MSScriptControl COM library (Microsoft Script Control). Eval hands VBScript
// expressions to Flee (see VbsExpression); ExecuteStatement runs assignments
// ("x = expr", "obj.Prop = expr") and calls ("obj.Method a, b") and nothing else: any other
// VBScript statement raises the Error event with a script error, as a failing script does.
// ScriptControl is the interface VB declares (WithEvents ... As MSScriptControl.ScriptControl,
// New MSScriptControl.ScriptControl), carrying the Error property and the Error event.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using Flee.PublicTypes;
using Microsoft.VisualBasic.CompilerServices;

namespace MSScriptControl
{
    /// <summary>
    /// Runs VBScript against host objects. ScriptControlClass keeps added objects and script
    /// variables in two case-insensitive maps. ExecuteStatement splits text into lines and ':'
    /// parts and runs Dim, assignments and calls. Every expression goes through
    /// VbsExpression.ToFlee to Flee, with all names bound as object variables. Script errors pass
    /// through Fail, which records them in ScriptError, raises the Error event and throws a
    /// COMException.
    /// </summary>
    public interface IScriptError
    {
        int Number { get; }
        string Description { get; }
        string Text { get; }
        int Line { get; }
        int Column { get; }
        void Clear();
    }

    /// <summary>
    /// Declares five members, while the real IScriptControl also has AddCode, Run, Reset, Timeout,
    /// UseSafeSubset, Modules and more; none of these exist in this stub.
    /// </summary>
    public interface IScriptControl
    {
        string Language { get; set; }
        IScriptError Error { get; }
        void AddObject(string Name, object Object, bool AddMembers = false);
        object Eval(string Expression);
        void ExecuteStatement(string Statement);
    }

    public delegate void DScriptControlSource_ErrorEventHandler();

    public interface DScriptControlSource_Event
    {
        event DScriptControlSource_ErrorEventHandler Error;
    }

    [ComImport, Guid("3C1A7F52-9B0E-4F6D-A8E2-5D7C19B04E61"), CoClass(typeof(ScriptControlClass))]
    public interface ScriptControl : IScriptControl, DScriptControlSource_Event
    {
    }

    internal sealed class ScriptError : IScriptError
    {
        public int Number { get; private set; }
        public string Description { get; private set; } = "";
        public string Text { get; private set; } = "";
        public int Line { get; private set; }
        public int Column { get; private set; }

        internal void Set(int number, string description, string text, int line, int column)
        {
            Number = number; Description = description; Text = text; Line = line; Column = column;
        }

        public void Clear() => Set(0, "", "", 0, 0);
    }

    [ProgId("MSScriptControl.ScriptControl")]
    public class ScriptControlClass : ScriptControl
    {
        private readonly Dictionary<string, object> mobjObjects = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<string, object> mobjVariables = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        private readonly ScriptError mobjError = new ScriptError();
        private DScriptControlSource_ErrorEventHandler mobjOnError;

        public string Language { get; set; } = "";
        public IScriptError Error => mobjError;

        event DScriptControlSource_ErrorEventHandler DScriptControlSource_Event.Error
        {
            add => mobjOnError += value;
            remove => mobjOnError -= value;
        }

        /// <summary>
        /// AddMembers is ignored. In the real control, true makes the object's members callable
        /// without its name; here they are reached only as Name.Member.
        /// </summary>
        public void AddObject(string Name, object Object, bool AddMembers = false)
        {
            if (mobjObjects.ContainsKey(Name)) throw new COMException("Specified name is already in use", unchecked((int)0x800A0411));
            mobjObjects[Name] = Object;
        }

        public object Eval(string Expression)
        {
            CheckLanguage();
            return Evaluate(Expression ?? "", Expression ?? "");
        }

        /// <summary>Runs assignments and calls, one per line or ':'-separated.</summary>
        public void ExecuteStatement(string Statement)
        {
            CheckLanguage();
            int line = 0;
            foreach (string raw in (Statement ?? "").Replace("\r\n", "\n").Split('\n'))
            {
                line++;
                foreach (string part in SplitStatements(raw))
                {
                    string s = part.Trim();
                    if (s == "" || s.StartsWith("'") || Regex.IsMatch(s, @"^(Rem\b|Option\s+Explicit\b)", RegexOptions.IgnoreCase)) continue;
                    RunStatement(s, line);
                }
            }
        }

        #region Statements
        private void RunStatement(string s, int line)
        {
            Match m = Regex.Match(s, @"^Dim\s+(.+)$", RegexOptions.IgnoreCase);
            if (m.Success)
            {
                foreach (string v in m.Groups[1].Value.Split(','))
                {
                    string name = Regex.Replace(v, @"\(.*\)", "").Trim();
                    if (!mobjVariables.ContainsKey(name)) mobjVariables[name] = null;
                }
                return;
            }
            // Set is optional and dropped here, so 'x = obj' stores the object itself, where
            // VBScript without Set would read a default property.
            m = Regex.Match(s, @"^(?:Set\s+)?([A-Za-z]\w*)(?:\.([A-Za-z]\w*))?\s*=(.*)$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            if (m.Success)
            {
                object value = Evaluate(m.Groups[3].Value, s, line);
                string target = m.Groups[1].Value;
                if (!m.Groups[2].Success) { mobjVariables[target] = value; return; }
                Guard(s, line, () => NewLateBinding.LateSet(Lookup(target, s, line), null, m.Groups[2].Value, new[] { value }, null, null));
                return;
            }
            m = Regex.Match(s, @"^(?:Call\s+)?([A-Za-z]\w*)((?:\.[A-Za-z]\w*)*)\s*(.*)$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            if (m.Success && m.Groups[2].Value != "")
            {
                string argText = m.Groups[3].Value.Trim();
                if (argText.StartsWith("(") && argText.EndsWith(")")) argText = argText.Substring(1, argText.Length - 2);
                var args = new List<object>();
                foreach (string a in SplitArgs(argText)) args.Add(Evaluate(a, s, line));
                string[] members = m.Groups[2].Value.Substring(1).Split('.');
                Guard(s, line, () =>
                {
                    object target = Lookup(m.Groups[1].Value, s, line);
                    for (int i = 0; i < members.Length - 1; i++) target = NewLateBinding.LateGet(target, null, members[i], new object[0], null, null, null);
                    NewLateBinding.LateCall(target, null, members[members.Length - 1], args.ToArray(), null, null, null, true);
                });
                return;
            }
            // Other statements, such as If, For, Sub or Function, end here with error 445, where
            // the real control runs them.
            Fail(445, "Object doesn't support this action (the script stand-in runs assignments and calls only)", s, line, 1);
        }

        private object Lookup(string name, string text, int line)
        {
            if (mobjObjects.TryGetValue(name, out object o)) return o;
            if (mobjVariables.TryGetValue(name, out o) && o != null) return o;
            Fail(424, "Object required: '" + name + "'", text, line, 1);
            return null;
        }

        private void Guard(string text, int line, Action a)
        {
            try { a(); }
            catch (Exception ex) when (!(ex is COMException)) { Fail(Map(ex, out string d), d, text, line, 1); }
        }

        private static IEnumerable<string> SplitStatements(string line) => SplitOutsideQuotes(line, ':');
        private static IEnumerable<string> SplitArgs(string text) => text.Trim() == "" ? new string[0] : SplitOutsideQuotes(text, ',');

        private static IEnumerable<string> SplitOutsideQuotes(string s, char sep)
        {
            var parts = new List<string>();
            var sb = new StringBuilder();
            bool q = false;
            int depth = 0;
            foreach (char c in s)
            {
                if (c == '"') q = !q;
                if (!q && c == '(') depth++;
                if (!q && c == ')') depth--;
                if (c == sep && !q && depth == 0) { parts.Add(sb.ToString()); sb.Clear(); }
                else sb.Append(c);
            }
            parts.Add(sb.ToString());
            return parts;
        }
        #endregion

        #region Evaluation
        private object Evaluate(string expression, string text, int line = 1)
        {
            string flee = null;
            try
            {
                flee = VbsExpression.ToFlee(expression, n => mobjObjects.ContainsKey(n) || mobjVariables.ContainsKey(n));
            }
            catch (VbsSyntaxException ex)
            {
                Fail(1002, "Syntax error (" + ex.Message + ")", text, line, ex.Column);
            }
            try
            {
                var ctx = new ExpressionContext();
                ctx.Options.ParseCulture = CultureInfo.InvariantCulture;
                ctx.Imports.AddType(typeof(VbsRuntime));
                var names = new Dictionary<string, object>(mobjVariables, StringComparer.OrdinalIgnoreCase);
                foreach (var kv in mobjObjects) names[kv.Key] = kv.Value;
                foreach (var kv in names)
                {
                    ctx.Variables.DefineVariable(kv.Key, typeof(object));
                    ctx.Variables[kv.Key] = kv.Value;
                }
                object r = ctx.CompileDynamic(flee).Evaluate();
                return r is bool b ? (object)b : r;
            }
            catch (ExpressionCompileException ex)
            {
                Fail(13, "Type mismatch (" + ex.Message.Split('\n')[0].Trim() + ")", text, line, 1);
            }
            catch (Exception ex) when (!(ex is COMException))
            {
                Fail(Map(ex, out string d), d, text, line, 1);
            }
            return null;
        }

        private static int Map(Exception ex, out string description)
        {
            while (ex is TargetInvocationException && ex.InnerException != null) ex = ex.InnerException;
            description = ex.Message;
            switch (ex)
            {
                case DivideByZeroException _: description = "Division by zero"; return 11;
                case OverflowException _: description = "Overflow"; return 6;
                case InvalidCastException _: description = "Type mismatch"; return 13;
                case FormatException _: description = "Type mismatch"; return 13;
                case MissingMemberException _: description = "Object doesn't support this property or method"; return 438;
                case ArgumentException _: description = "Invalid procedure call or argument"; return 5;
                default: return 5;
            }
        }

        /// <summary>Records the script error, raises the Error event, then fails the call.</summary>
        private void Fail(int number, string description, string text, int line, int column)
        {
            mobjError.Set(number, description, text, line, column);
            mobjOnError?.Invoke();
            throw new COMException(description, unchecked((int)0x800A0000) | number);
        }

        private void CheckLanguage()
        {
            // Only VBScript passes here, while the real control also accepts JScript.
            if (!string.Equals(Language, "VBScript", StringComparison.OrdinalIgnoreCase))
                throw new COMException("The script language is not set to VBScript", unchecked((int)0x800A0BB8));
        }
        #endregion
    }
}
