// Stand-in for the MSScriptControl COM library: turns a VBScript expression into a Flee
// expression. VBScript precedence is kept by the parser here; each operator becomes a call into
// VbsRuntime (VB runtime semantics: "5" + 3 = 8, 10 / 4 = 2.5, "a" & 1 = "a1"), and Flee, the
// served evaluator, evaluates the calls, literals and functions.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace MSScriptControl
{
    /// <summary>
    /// Translates a VBScript expression into Flee source text. Lex turns the text into number,
    /// string, date, name and operator tokens closed by an End token. A recursive-descent parser
    /// then climbs from Imp, the loosest operator, down to Primary, wrapping each operation in an
    /// Op_ call, so '1 + 2 * 3' becomes 'Op_Add(1, Op_Mul(2, 3))'. The isName callback tells script
    /// names from functions. Members become Op_Get or Op_Call with the member name as a string, and
    /// any error throws VbsSyntaxException with a 1-based column.
    /// </summary>
    internal sealed class VbsSyntaxException : Exception
    {
        public VbsSyntaxException(string message, int column) : base(message) { Column = column; }
        public int Column { get; }
    }

    internal sealed class VbsExpression
    {
        private enum K { Num, Str, Date, Name, Op, End }

        private struct T
        {
            public K Kind;
            public string Text;
            public int Col;
            public bool Is(string s) => (Kind == K.Op || Kind == K.Name) && string.Equals(Text, s, StringComparison.OrdinalIgnoreCase);
        }

        private static readonly HashSet<string> ZeroArgFunctions = new HashSet<string>(StringComparer.OrdinalIgnoreCase) { "Now", "Date", "Time", "Timer", "Rnd" };
        private static readonly HashSet<string> WordOps = new HashSet<string>(StringComparer.OrdinalIgnoreCase) { "And", "Or", "Xor", "Not", "Mod", "Eqv", "Imp", "Is" };

        private readonly List<T> mobjToks;
        private readonly Func<string, bool> mobjIsName;
        private int mintPos;

        private VbsExpression(string text, Func<string, bool> isName)
        {
            mobjToks = Lex(text);
            mobjIsName = isName;
        }

        /// <summary>The Flee text for a VBScript expression; isName tells script variables and added objects.</summary>
        internal static string ToFlee(string expression, Func<string, bool> isName)
        {
            var p = new VbsExpression(expression ?? "", isName);
            if (p.Peek.Kind == K.End) throw new VbsSyntaxException("Expected expression", 1);
            string r = p.Imp();
            if (p.Peek.Kind != K.End) throw new VbsSyntaxException("Expected end of statement", p.Peek.Col);
            return r;
        }

        #region Lexer
        private static List<T> Lex(string s)
        {
            var list = new List<T>();
            int i = 0, n = s.Length;
            while (i < n)
            {
                char c = s[i];
                int st = i;
                if (char.IsWhiteSpace(c)) { i++; continue; }
                if (c == '_' && (i + 1 >= n || s[i + 1] == '\r' || s[i + 1] == '\n' || char.IsWhiteSpace(s[i + 1]))) { i++; continue; }
                if (c == '"')
                {
                    var sb = new StringBuilder();
                    i++;
                    bool closed = false;
                    while (i < n)
                    {
                        if (s[i] == '"')
                        {
                            if (i + 1 < n && s[i + 1] == '"') { sb.Append('"'); i += 2; continue; }
                            i++; closed = true; break;
                        }
                        sb.Append(s[i++]);
                    }
                    if (!closed) throw new VbsSyntaxException("Unterminated string constant", st + 1);
                    list.Add(new T { Kind = K.Str, Text = sb.ToString(), Col = st + 1 });
                }
                else if (c == '#')
                {
                    int e = s.IndexOf('#', i + 1);
                    if (e < 0) throw new VbsSyntaxException("Invalid character", st + 1);
                    list.Add(new T { Kind = K.Date, Text = s.Substring(i + 1, e - i - 1), Col = st + 1 });
                    i = e + 1;
                }
                else if (c == '&' && i + 1 < n && (s[i + 1] == 'H' || s[i + 1] == 'h' || s[i + 1] == 'O' || s[i + 1] == 'o'))
                {
                    bool hex = s[i + 1] == 'H' || s[i + 1] == 'h';
                    i += 2;
                    int ds = i;
                    while (i < n && (hex ? Uri.IsHexDigit(s[i]) : (s[i] >= '0' && s[i] <= '7'))) i++;
                    if (i < n && s[i] == '&') i++;
                    string digits = s.Substring(ds, i - ds).TrimEnd('&');
                    if (digits.Length == 0) throw new VbsSyntaxException("Syntax error", st + 1);
                    // &HFFFF gives 65535 here, while VBScript reads up to four hex digits as a
                    // 16-bit Integer, giving -1; likewise &HFFFFFFFF is 4294967295 here but -1 in
                    // VBScript.
                    long v = Convert.ToInt64(digits, hex ? 16 : 8);
                    list.Add(new T { Kind = K.Num, Text = v.ToString(CultureInfo.InvariantCulture), Col = st + 1 });
                }
                else if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(s[i + 1])))
                {
                    while (i < n && (char.IsDigit(s[i]) || s[i] == '.')) i++;
                    if (i < n && (s[i] == 'e' || s[i] == 'E')) { i++; if (i < n && (s[i] == '+' || s[i] == '-')) i++; while (i < n && char.IsDigit(s[i])) i++; }
                    string num = s.Substring(st, i - st);
                    if (num.StartsWith(".")) num = "0" + num;
                    if (num.EndsWith(".")) num += "0";
                    list.Add(new T { Kind = K.Num, Text = num, Col = st + 1 });
                }
                else if (char.IsLetter(c) || c == '[')
                {
                    string name;
                    if (c == '[')
                    {
                        int e = s.IndexOf(']', i);
                        if (e < 0) throw new VbsSyntaxException("Expected ']'", st + 1);
                        name = s.Substring(i + 1, e - i - 1);
                        i = e + 1;
                    }
                    else
                    {
                        while (i < n && (char.IsLetterOrDigit(s[i]) || s[i] == '_')) i++;
                        name = s.Substring(st, i - st);
                    }
                    list.Add(new T { Kind = WordOps.Contains(name) ? K.Op : K.Name, Text = name, Col = st + 1 });
                }
                else
                {
                    string two = i + 1 < n ? s.Substring(i, 2) : "";
                    if (two == "<>" || two == "<=" || two == ">=" || two == "=<" || two == "=>")
                    {
                        list.Add(new T { Kind = K.Op, Text = two == "=<" ? "<=" : (two == "=>" ? ">=" : two), Col = st + 1 });
                        i += 2;
                    }
                    else if ("+-*/\\^&=<>(),.".IndexOf(c) >= 0)
                    {
                        list.Add(new T { Kind = K.Op, Text = c.ToString(), Col = st + 1 });
                        i++;
                    }
                    else throw new VbsSyntaxException("Invalid character", st + 1);
                }
            }
            list.Add(new T { Kind = K.End, Text = "", Col = n + 1 });
            return list;
        }
        #endregion

        #region Parser (VBScript precedence, lowest first)
        private T Peek => mobjToks[mintPos];
        private T Next() => mobjToks[mintPos++];

        private bool Accept(string op)
        {
            if (Peek.Kind == K.Op && string.Equals(Peek.Text, op, StringComparison.OrdinalIgnoreCase)) { mintPos++; return true; }
            return false;
        }

        private void Expect(string op)
        {
            if (!Accept(op)) throw new VbsSyntaxException("Expected '" + op + "'", Peek.Col);
        }

        private static string Call(string f, params string[] args) => "Op_" + f + "(" + string.Join(", ", args) + ")";

        private string Imp() { string l = Eqv(); while (Accept("Imp")) l = Call("Imp", l, Eqv()); return l; }
        private string Eqv() { string l = Xor(); while (Accept("Eqv")) l = Call("Eqv", l, Xor()); return l; }
        private string Xor() { string l = Or(); while (Accept("Xor")) l = Call("Xor", l, Or()); return l; }
        private string Or() { string l = And(); while (Accept("Or")) l = Call("Or", l, And()); return l; }
        private string And() { string l = Not(); while (Accept("And")) l = Call("And", l, Not()); return l; }
        private string Not() => Accept("Not") ? Call("Not", Not()) : Compare();

        private string Compare()
        {
            string l = Concat();
            while (true)
            {
                if (Accept("=")) l = Call("Eq", l, Concat());
                else if (Accept("<>")) l = Call("Ne", l, Concat());
                else if (Accept("<=")) l = Call("Le", l, Concat());
                else if (Accept(">=")) l = Call("Ge", l, Concat());
                else if (Accept("<")) l = Call("Lt", l, Concat());
                else if (Accept(">")) l = Call("Gt", l, Concat());
                else if (Accept("Is")) l = Call("Is", l, Concat());
                else return l;
            }
        }

        private string Concat() { string l = AddSub(); while (Accept("&")) l = Call("Cat", l, AddSub()); return l; }

        private string AddSub()
        {
            string l = Mod();
            while (true)
            {
                if (Accept("+")) l = Call("Add", l, Mod());
                else if (Accept("-")) l = Call("Sub", l, Mod());
                else return l;
            }
        }

        private string Mod() { string l = IntDiv(); while (Accept("Mod")) l = Call("Mod", l, IntDiv()); return l; }
        private string IntDiv() { string l = MulDiv(); while (Accept("\\")) l = Call("IntDiv", l, MulDiv()); return l; }

        private string MulDiv()
        {
            string l = Unary();
            while (true)
            {
                if (Accept("*")) l = Call("Mul", l, Unary());
                else if (Accept("/")) l = Call("Div", l, Unary());
                else return l;
            }
        }

        private string Unary()
        {
            if (Accept("-")) return Call("Neg", Unary());
            if (Accept("+")) return Unary();
            return Pow();
        }

        private string Pow()
        {
            string l = Primary();
            while (Accept("^"))
            {
                string r = Accept("-") ? Call("Neg", Primary()) : Primary();
                l = Call("Pow", l, r);
            }
            return l;
        }

        private string Primary()
        {
            T t = Next();
            switch (t.Kind)
            {
                case K.Num: return t.Text;
                case K.Str: return "\"" + t.Text.Replace("\\", "\\\\").Replace("\"", "\\\"").Replace("\r", "\\r").Replace("\n", "\\n").Replace("\t", "\\t") + "\"";
                case K.Date: return "CDate(\"" + t.Text.Replace("\"", "") + "\")";
                case K.Op:
                    if (t.Text == "(") { string e = Imp(); Expect(")"); return "(" + e + ")"; }
                    break;
                case K.Name:
                    return Name(t);
            }
            throw new VbsSyntaxException(t.Kind == K.End ? "Expected expression" : "Syntax error", t.Col);
        }

        private string Name(T t)
        {
            string n = t.Text;
            switch (n.ToUpperInvariant())
            {
                case "TRUE": return "true";
                case "FALSE": return "false";
                case "EMPTY": return "Op_Empty()";
                case "NULL": return "Op_Null()";
                // Nothing gives the same value as Empty here, while VBScript keeps Nothing, an
                // object reference, apart from Empty.
                case "NOTHING": return "Op_Empty()";
            }
            string r;
            if (Peek.Is("(")) r = n + Args();
            else if (mobjIsName(n)) r = n;
            else if (ZeroArgFunctions.Contains(n)) r = n + "()";
            else if (Peek.Is(".")) throw new VbsSyntaxException("Object required: '" + n + "'", t.Col);
            else r = "Op_Empty()"; // an undeclared VBScript variable is Empty
            while (Accept("."))
            {
                // Members of added objects are reached by late binding, as a script reaches them.
                T m = Next();
                if (m.Kind != K.Name) throw new VbsSyntaxException("Expected identifier", m.Col);
                string member = "\"" + m.Text + "\"";
                if (Peek.Is("("))
                {
                    string args = Args();
                    r = args == "()" ? "Op_Call(" + r + ", " + member + ")" : "Op_Call(" + r + ", " + member + ", " + args.Substring(1);
                }
                else r = "Op_Get(" + r + ", " + member + ")";
            }
            return r;
        }

        private string Args()
        {
            Expect("(");
            var args = new List<string>();
            if (!Accept(")"))
            {
                do args.Add(Imp()); while (Accept(","));
                Expect(")");
            }
            return "(" + string.Join(", ", args) + ")";
        }
        #endregion
    }
}
