// Stand-in for the DAO COM library: the Jet side of it. Turns the Jet SQL that callers send into
// SQLite SQL, maps Jet field types to SQLite declared types and back, converts values, and maps
// SQLite failures to the DAO error numbers that callers test (Err.Number).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Text;
using Microsoft.VisualBasic.CompilerServices;
using Mono.Data.Sqlite;

namespace DAO
{
    internal enum TK { Space, Word, Bracket, Str, Date, Num, Sym }

    internal struct Tok
    {
        public TK K;
        public string T; // text as written
        public string V; // value: string contents, bracket name, date text
        public Tok(TK k, string t, string v) { K = k; T = t; V = v; }
        public bool Is(string word) => (K == TK.Word) && string.Equals(T, word, StringComparison.OrdinalIgnoreCase);
        public bool IsName => K == TK.Word || K == TK.Bracket;
        public string Name => K == TK.Bracket ? V : T;
    }

    internal static class DaoErr
    {
        // Err.Number in VB reads the low word of a COMException whose HRESULT is 0x800A....
        public static COMException Make(int number, string message)
        {
            var ex = new COMException(message, unchecked((int)0x800A0000) | number);
            ex.Source = "DAO";
            DBEngine.LastErrors.Clear();
            DBEngine.LastErrors.Add(new Error(number, message, "DAO"));
            return ex;
        }

        public static COMException NoCurrent() => Make(3021, "No current record.");
        public static COMException NotFound() => Make(3265, "Item not found in this collection.");
        public static COMException Closed() => Make(3420, "Object invalid or no longer set.");
        public static COMException ReadOnly() => Make(3027, "Cannot update. Database or object is read-only.");

        public static Exception FromSqlite(Exception ex, string sql)
        {
            if (ex is COMException) return ex;
            string m = ex.Message ?? "";
            string lm = m.ToLowerInvariant();
            int i;
            if ((i = lm.IndexOf("no such table:", StringComparison.Ordinal)) >= 0)
            {
                string t = m.Substring(i + 14).Trim().Split('\n')[0].Trim();
                return Make(3078, "The database engine cannot find the input table or query '" + t + "'. Make sure it exists and that its name is spelled correctly.");
            }
            if (lm.Contains("no such column"))
            {
                if (sql != null && sql.TrimStart().StartsWith("ALTER", StringComparison.OrdinalIgnoreCase))
                    return Make(3381, "There is no field with that name in the table. (" + m.Trim() + ")");
                return Make(3061, "Too few parameters. Expected 1. (" + m.Trim() + ")");
            }
            if (lm.Contains("already exists")) return Make(lm.Contains("table") ? 3010 : 3380, m.Trim());
            if (lm.Contains("duplicate column")) return Make(3380, m.Trim());
            if (lm.Contains("unique constraint")) return Make(3022, "The changes you requested to the table were not successful because they would create duplicate values in the index, primary key, or relationship.");
            if (lm.Contains("not null constraint")) return Make(3314, "The field cannot contain a Null value because the Required property for this field is set to True. (" + m.Trim() + ")");
            if (lm.Contains("readonly")) return ReadOnly();
            if (lm.Contains("locked") || lm.Contains("busy")) return Make(3218, "Could not update; currently locked.");
            if (lm.Contains("not a database") || lm.Contains("encrypted")) return Make(3343, "Unrecognized database format.");
            if (lm.Contains("unable to open")) return Make(3024, "Could not find file. (" + m.Trim() + ")");
            // Every failure not matched above becomes 3075 here, whereas Jet raises more specific
            // numbers, such as 3131 for a syntax error in a FROM clause or 3134 for one in an
            // INSERT INTO statement.
            return Make(3075, "Syntax error in query expression. (" + m.Trim() + ")");
        }
    }

    internal static class JetSql
    {
        internal static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        internal const string DateFormat = "yyyy-MM-dd HH:mm:ss";
        internal const string RowIdCol = "__dao_rowid";
        internal const string MetaTable = "__dao_meta";

        static JetSql()
        {
            SqliteFunction.RegisterFunction(typeof(FormatFunction));
            SqliteFunction.RegisterFunction(typeof(JetDateFunction));
            SqliteFunction.RegisterFunction(typeof(ValFunction));
        }

        internal static void EnsureFunctions() { }

        #region Lexer
        internal static List<Tok> Lex(string s)
        {
            var list = new List<Tok>();
            int i = 0, n = s.Length;
            while (i < n)
            {
                char c = s[i];
                int st = i;
                if (char.IsWhiteSpace(c))
                {
                    while (i < n && char.IsWhiteSpace(s[i])) i++;
                    list.Add(new Tok(TK.Space, s.Substring(st, i - st), null));
                }
                else if (c == '\'' || c == '"')
                {
                    var sb = new StringBuilder();
                    i++;
                    while (i < n)
                    {
                        if (s[i] == c)
                        {
                            if (i + 1 < n && s[i + 1] == c) { sb.Append(c); i += 2; continue; }
                            i++;
                            break;
                        }
                        sb.Append(s[i++]);
                    }
                    list.Add(new Tok(TK.Str, s.Substring(st, i - st), sb.ToString()));
                }
                else if (c == '[')
                {
                    int e = s.IndexOf(']', i + 1);
                    // An unclosed bracket takes the rest of the statement as the name, just as an
                    // unclosed quote above takes the rest as the string, while Jet rejects both
                    // with a syntax error.
                    if (e < 0) e = n - 1;
                    list.Add(new Tok(TK.Bracket, s.Substring(st, e - st + 1), s.Substring(st + 1, Math.Max(0, e - st - 1))));
                    i = e + 1;
                }
                else if (c == '#' && LooksLikeDate(s, i, out int end))
                {
                    list.Add(new Tok(TK.Date, s.Substring(st, end - st + 1), s.Substring(st + 1, end - st - 1)));
                    i = end + 1;
                }
                else if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(s[i + 1])))
                {
                    while (i < n && (char.IsDigit(s[i]) || s[i] == '.')) i++;
                    if (i < n && (s[i] == 'e' || s[i] == 'E') && i + 1 < n && (char.IsDigit(s[i + 1]) || s[i + 1] == '-' || s[i + 1] == '+'))
                    {
                        i += 2;
                        while (i < n && char.IsDigit(s[i])) i++;
                    }
                    list.Add(new Tok(TK.Num, s.Substring(st, i - st), null));
                }
                else if (char.IsLetter(c) || c == '_' || c == '@' || c == '$')
                {
                    while (i < n && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '@' || s[i] == '$')) i++;
                    list.Add(new Tok(TK.Word, s.Substring(st, i - st), null));
                }
                else
                {
                    string two = i + 1 < n ? s.Substring(i, 2) : null;
                    if (two == "<>" || two == "<=" || two == ">=" || two == "!=" || two == "||") { i += 2; list.Add(new Tok(TK.Sym, two, null)); }
                    else { i++; list.Add(new Tok(TK.Sym, c.ToString(), null)); }
                }
            }
            return list;
        }

        private static bool LooksLikeDate(string s, int start, out int end)
        {
            end = s.IndexOf('#', start + 1);
            if (end < 0) return false;
            string body = s.Substring(start + 1, end - start - 1);
            if (body.Length == 0 || !char.IsDigit(body[0])) return false;
            foreach (char ch in body)
                if (!(char.IsLetterOrDigit(ch) || ch == '/' || ch == '-' || ch == ':' || ch == ' ' || ch == '.')) return false;
            return true;
        }

        internal static int NextSig(List<Tok> t, int i)
        {
            for (int j = i + 1; j < t.Count; j++) if (t[j].K != TK.Space) return j;
            return -1;
        }

        internal static int PrevSig(List<Tok> t, int i)
        {
            for (int j = i - 1; j >= 0; j--) if (t[j].K != TK.Space) return j;
            return -1;
        }

        internal static int FirstSig(List<Tok> t) => NextSig(t, -1);
        #endregion

        #region Jet SQL to SQLite
        internal static string Quote(string name) => "[" + name.Replace("]", "") + "]";

        internal static string DateLiteral(string jetDate)
        {
            DateTime d;
            if (DateTime.TryParse(jetDate, Inv, DateTimeStyles.AllowWhiteSpaces, out d))
                return "'" + d.ToString(DateFormat, Inv) + "'";
            // A date that does not parse passes through as plain quoted text, where Jet rejects
            // the statement with a syntax error in the date.
            return "'" + jetDate.Replace("'", "''") + "'";
        }

        /// <summary>Translates one Jet statement. Parameter names (QueryDef) become @name.</summary>
        internal static string Translate(string sql, ICollection<string> parameterNames = null)
        {
            var t = Lex(sql.Trim().TrimEnd(';'));
            int first = FirstSig(t);
            if (first >= 0 && t[first].Is("PARAMETERS"))
            {
                // PARAMETERS a Text, b Long; SELECT ...
                int semi = t.FindIndex(first, x => x.K == TK.Sym && x.T == ";");
                if (semi >= 0) t.RemoveRange(0, semi + 1);
                first = FirstSig(t);
            }
            bool ddl = first >= 0 && (t[first].Is("CREATE") || t[first].Is("ALTER"));
            if (ddl) MapDdlTypes(t);

            string limit = null;
            var sb = new StringBuilder();
            int depth = 0;
            bool seenSelect = false;
            for (int i = 0; i < t.Count; i++)
            {
                Tok k = t[i];
                switch (k.K)
                {
                    case TK.Str:
                        {
                            string v = k.V;
                            int p = PrevSig(t, i);
                            // Only * and ? become wildcards here; Jet's # for a digit and its [ ]
                            // character lists are not translated, and a % or _ in the pattern,
                            // which Jet matches literally, turns into a SQLite wildcard.
                            if (p >= 0 && t[p].Is("LIKE")) v = v.Replace('*', '%').Replace('?', '_');
                            sb.Append('\'').Append(v.Replace("'", "''")).Append('\'');
                            break;
                        }
                    case TK.Date:
                        sb.Append(DateLiteral(k.V));
                        break;
                    case TK.Bracket:
                        if (parameterNames != null && Contains(parameterNames, k.V)) sb.Append("@" + Safe(k.V));
                        else sb.Append(k.T);
                        break;
                    case TK.Word:
                        {
                            string u = k.T.ToUpperInvariant();
                            // DISTINCTROW is rewritten to DISTINCT further down, but Jet's
                            // DISTINCTROW removes duplicates by whole rows of the underlying
                            // tables, so Jet can return repeated output rows that DISTINCT
                            // collapses into one.
                            if (u == "TRUE") sb.Append("-1");
                            else if (u == "FALSE") sb.Append("0");
                            else if (u == "MOD" && !ddl) sb.Append("%");
                            else if (u == "DISTINCTROW") sb.Append("DISTINCT");
                            else if (u == "TOP" && depth == 0 && seenSelect && limit == null)
                            {
                                // TOP n becomes a LIMIT appended to the end of the statement, but
                                // Jet's TOP also returns every row that ties with the last one on
                                // the ORDER BY columns, which LIMIT does not.
                                int nx = NextSig(t, i);
                                if (nx >= 0 && t[nx].K == TK.Num)
                                {
                                    limit = t[nx].T;
                                    i = nx;
                                    int pc = NextSig(t, i);
                                    // TOP n PERCENT drops the limit altogether, so every row comes
                                    // back instead of the given share of them.
                                    if (pc >= 0 && t[pc].Is("PERCENT")) { i = pc; limit = null; }
                                }
                                else sb.Append(k.T);
                            }
                            else if (parameterNames != null && Contains(parameterNames, k.T) && !IsQualified(t, i))
                                sb.Append("@" + Safe(k.T));
                            else
                            {
                                if (u == "SELECT" && depth == 0) seenSelect = true;
                                sb.Append(k.T);
                            }
                            break;
                        }
                    case TK.Sym:
                        if (k.T == "(") depth++;
                        else if (k.T == ")") depth--;
                        // & becomes ||, which in SQLite yields NULL when either side is NULL,
                        // whereas Jet's & treats a Null operand as an empty string, so 'a' & Null
                        // gives 'a' there.
                        sb.Append(k.T == "&" ? "||" : k.T);
                        break;
                    default:
                        sb.Append(k.T);
                        break;
                }
            }
            if (limit != null) sb.Append(" LIMIT ").Append(limit);
            return sb.ToString();
        }

        private static bool IsQualified(List<Tok> t, int i)
        {
            int p = PrevSig(t, i);
            return p >= 0 && t[p].K == TK.Sym && t[p].T == ".";
        }

        internal static string Safe(string name)
        {
            var sb = new StringBuilder();
            foreach (char c in name) sb.Append(char.IsLetterOrDigit(c) ? c : '_');
            return sb.ToString();
        }

        private static bool Contains(ICollection<string> names, string n)
        {
            foreach (var s in names) if (string.Equals(s, n, StringComparison.OrdinalIgnoreCase)) return true;
            return false;
        }

        /// <summary>CREATE TABLE / ALTER TABLE ADD: the Jet type after each column name gets its SQLite declared type.</summary>
        private static void MapDdlTypes(List<Tok> t)
        {
            int first = FirstSig(t);
            if (t[first].Is("ALTER"))
            {
                for (int i = 0; i < t.Count; i++)
                {
                    if (!t[i].Is("ADD")) continue;
                    int n = NextSig(t, i);
                    if (n >= 0 && t[n].Is("COLUMN")) n = NextSig(t, n);
                    if (n >= 0 && t[n].IsName) MapTypeAt(t, NextSig(t, n));
                    break;
                }
                return;
            }
            int depth = 0;
            for (int i = 0; i < t.Count; i++)
            {
                if (t[i].K != TK.Sym) continue;
                if (t[i].T == "(") depth++;
                else if (t[i].T == ")") depth--;
                if ((t[i].T == "(" && depth == 1) || (t[i].T == "," && depth == 1))
                {
                    int n = NextSig(t, i);
                    if (n < 0 || !t[n].IsName) continue;
                    if (t[n].Is("CONSTRAINT") || t[n].Is("PRIMARY") || t[n].Is("UNIQUE") || t[n].Is("FOREIGN")) continue;
                    MapTypeAt(t, NextSig(t, n));
                }
            }
        }

        private static void MapTypeAt(List<Tok> t, int i)
        {
            if (i < 0 || t[i].K != TK.Word) return;
            int size = 0;
            int nx = NextSig(t, i);
            int last = i;
            if (nx >= 0 && t[nx].K == TK.Sym && t[nx].T == "(")
            {
                int close = t.FindIndex(nx, x => x.K == TK.Sym && x.T == ")");
                if (close > 0)
                {
                    for (int j = nx + 1; j < close; j++)
                        if (t[j].K == TK.Num) { int.TryParse(t[j].T, out size); break; }
                    last = close;
                }
            }
            DataTypeEnum type; bool auto;
            if (!JetTypeFromName(t[i].T, size, out type, out size, out auto)) return;
            // A COUNTER column always becomes the table's INTEGER PRIMARY KEY here, while Jet lets
            // it be an ordinary column beside a different primary key, and a table that declares
            // both fails in SQLite. For COUNTER(100, 5), Jet starts at 100 and steps by 5, while
            // here the 100 is read as a size, the 5 is skipped, and the numbering ignores both.
            string decl = auto ? "INTEGER PRIMARY KEY AUTOINCREMENT" : DeclaredType(type, size);
            t.RemoveRange(i, last - i + 1);
            t.Insert(i, new Tok(TK.Word, decl, null));
            if (auto)
            {
                // "COUNTER PRIMARY KEY" would name the key twice.
                int a = NextSig(t, i), b = a >= 0 ? NextSig(t, a) : -1;
                if (a >= 0 && b >= 0 && t[a].Is("PRIMARY") && t[b].Is("KEY")) t.RemoveRange(a, b - a + 1);
            }
        }

        /// <summary>Jet DDL type names.</summary>
        private static bool JetTypeFromName(string name, int sizeIn, out DataTypeEnum type, out int size, out bool auto)
        {
            auto = false; size = sizeIn;
            switch (name.ToUpperInvariant())
            {
                case "COUNTER": case "AUTOINCREMENT": case "IDENTITY": type = DataTypeEnum.dbLong; auto = true; return true;
                case "TEXT": case "VARCHAR": case "NVARCHAR": case "CHARACTER": case "STRING": case "ALPHANUMERIC":
                    type = DataTypeEnum.dbText; if (size <= 0) size = 255; return true;
                case "CHAR": case "NCHAR": type = DataTypeEnum.dbChar; if (size <= 0) size = 255; return true;
                case "MEMO": case "LONGTEXT": case "LONGCHAR": case "NOTE": case "NTEXT": type = DataTypeEnum.dbMemo; return true;
                case "YESNO": case "BIT": case "LOGICAL": case "LOGICAL1": case "BOOLEAN": type = DataTypeEnum.dbBoolean; return true;
                case "BYTE": case "TINYINT": case "INTEGER1": type = DataTypeEnum.dbByte; return true;
                case "SHORT": case "SMALLINT": case "INTEGER2": type = DataTypeEnum.dbInteger; return true;
                case "LONG": case "INT": case "INTEGER": case "INTEGER4": type = DataTypeEnum.dbLong; return true;
                case "BIGINT": type = DataTypeEnum.dbBigInt; return true;
                case "CURRENCY": case "MONEY": type = DataTypeEnum.dbCurrency; return true;
                case "SINGLE": case "REAL": case "FLOAT4": case "IEEESINGLE": type = DataTypeEnum.dbSingle; return true;
                case "DOUBLE": case "FLOAT": case "FLOAT8": case "NUMBER": case "IEEEDOUBLE": type = DataTypeEnum.dbDouble; return true;
                // DECIMAL(p, s) keeps only p as a size, and DeclaredType writes plain DECIMAL, so
                // the precision and scale that Jet stores for the column are lost.
                case "DECIMAL": case "NUMERIC": case "DEC": type = DataTypeEnum.dbDecimal; return true;
                case "DATETIME": case "DATE": case "TIME": case "TIMESTAMP": type = DataTypeEnum.dbDate; return true;
                case "BINARY": case "VARBINARY": type = DataTypeEnum.dbBinary; if (size <= 0) size = 255; return true;
                case "LONGBINARY": case "OLEOBJECT": case "GENERAL": case "IMAGE": type = DataTypeEnum.dbLongBinary; return true;
                case "GUID": case "UNIQUEIDENTIFIER": type = DataTypeEnum.dbGUID; return true;
            }
            type = DataTypeEnum.dbText;
            return false;
        }
        #endregion

        #region Types and values
        /// <summary>
        /// The SQLite declared type a DAO field type is stored under (read back by FromDeclared).
        /// Text compares without case, as in Jet.
        /// </summary>
        internal static string DeclaredType(DataTypeEnum type, int size)
        {
            switch (type)
            {
                case DataTypeEnum.dbBoolean: return "YESNO NOT NULL DEFAULT 0";
                case DataTypeEnum.dbByte: return "BYTE";
                case DataTypeEnum.dbInteger: return "SHORT";
                case DataTypeEnum.dbLong: return "LONG";
                case DataTypeEnum.dbCurrency: return "CURRENCY";
                case DataTypeEnum.dbSingle: return "SINGLE";
                case DataTypeEnum.dbDouble: return "DOUBLE";
                case DataTypeEnum.dbDate: return "DATETIME";
                case DataTypeEnum.dbBinary: return "BINARY(" + (size > 0 ? size : 255) + ")";
                case DataTypeEnum.dbLongBinary: return "LONGBINARY";
                case DataTypeEnum.dbMemo: return "LONGTEXT COLLATE NOCASE";
                case DataTypeEnum.dbGUID: return "GUID";
                case DataTypeEnum.dbBigInt: return "BIGINT";
                case DataTypeEnum.dbVarBinary: return "VARBINARY(" + (size > 0 ? size : 255) + ")";
                case DataTypeEnum.dbChar: return "CHAR(" + (size > 0 ? size : 255) + ") COLLATE NOCASE";
                case DataTypeEnum.dbNumeric: return "NUMERIC";
                case DataTypeEnum.dbDecimal: return "DECIMAL";
                case DataTypeEnum.dbFloat: return "FLOAT";
                case DataTypeEnum.dbTime: return "TIME";
                case DataTypeEnum.dbTimeStamp: return "TIMESTAMP";
                default: return "VARCHAR(" + (size > 0 ? size : 255) + ") COLLATE NOCASE";
            }
        }

        internal static DataTypeEnum FromDeclared(string decl, out int size)
        {
            size = 0;
            if (string.IsNullOrEmpty(decl)) return DataTypeEnum.dbText;
            string u = decl.ToUpperInvariant().Trim();
            int p = u.IndexOf('(');
            if (p > 0)
            {
                int q = u.IndexOf(')', p);
                string inner = q > p ? u.Substring(p + 1, q - p - 1).Split(',')[0] : "";
                int.TryParse(inner.Trim(), out size);
                u = u.Substring(0, p).Trim();
            }
            int sp = u.IndexOf(' ');
            if (sp > 0) u = u.Substring(0, sp);
            switch (u)
            {
                case "YESNO": case "BIT": case "BOOL": case "BOOLEAN": case "LOGICAL": return DataTypeEnum.dbBoolean;
                case "BYTE": case "TINYINT": return DataTypeEnum.dbByte;
                case "SHORT": case "SMALLINT": return DataTypeEnum.dbInteger;
                case "LONG": case "INT": case "INTEGER": case "COUNTER": return DataTypeEnum.dbLong;
                case "BIGINT": case "INT64": return DataTypeEnum.dbBigInt;
                case "CURRENCY": case "MONEY": return DataTypeEnum.dbCurrency;
                case "SINGLE": case "REAL": return DataTypeEnum.dbSingle;
                case "DOUBLE": case "NUMBER": return DataTypeEnum.dbDouble;
                case "FLOAT": return DataTypeEnum.dbFloat;
                case "NUMERIC": return DataTypeEnum.dbNumeric;
                case "DECIMAL": return DataTypeEnum.dbDecimal;
                case "DATETIME": case "DATE": case "SMALLDATETIME": return DataTypeEnum.dbDate;
                case "TIME": return DataTypeEnum.dbTime;
                case "TIMESTAMP": return DataTypeEnum.dbTimeStamp;
                case "CHAR": case "NCHAR": if (size <= 0) size = 255; return DataTypeEnum.dbChar;
                case "VARCHAR": case "NVARCHAR": case "TEXT": if (size <= 0) size = 255; return DataTypeEnum.dbText;
                case "LONGTEXT": case "MEMO": case "NOTE": case "CLOB": case "NTEXT": return DataTypeEnum.dbMemo;
                case "BINARY": if (size <= 0) size = 255; return DataTypeEnum.dbBinary;
                case "VARBINARY": if (size <= 0) size = 255; return DataTypeEnum.dbVarBinary;
                case "LONGBINARY": case "BLOB": case "OLEOBJECT": case "IMAGE": case "GENERAL": return DataTypeEnum.dbLongBinary;
                case "GUID": case "UNIQUEIDENTIFIER": return DataTypeEnum.dbGUID;
            }
            if (u.Contains("INT")) return DataTypeEnum.dbLong;
            if (u.Contains("CHAR") || u.Contains("TEXT")) { if (size <= 0) size = 255; return DataTypeEnum.dbText; }
            if (u.Contains("REAL") || u.Contains("FLOA") || u.Contains("DOUB")) return DataTypeEnum.dbDouble;
            return DataTypeEnum.dbText;
        }

        /// <summary>DataTypeEnum for a value read from an expression column (no declared type).</summary>
        internal static DataTypeEnum FromValue(object v)
        {
            switch (v)
            {
                case bool _: return DataTypeEnum.dbBoolean;
                case long l: return (l >= int.MinValue && l <= int.MaxValue) ? DataTypeEnum.dbLong : DataTypeEnum.dbDouble;
                case int _: return DataTypeEnum.dbLong;
                case short _: return DataTypeEnum.dbInteger;
                case byte _: return DataTypeEnum.dbByte;
                case double _: case float _: return DataTypeEnum.dbDouble;
                case decimal _: return DataTypeEnum.dbCurrency;
                case DateTime _: return DataTypeEnum.dbDate;
                case byte[] _: return DataTypeEnum.dbLongBinary;
                default: return DataTypeEnum.dbText;
            }
        }

        internal static Type ClrType(DataTypeEnum t)
        {
            switch (t)
            {
                case DataTypeEnum.dbBoolean: return typeof(bool);
                case DataTypeEnum.dbByte: return typeof(byte);
                case DataTypeEnum.dbInteger: return typeof(short);
                case DataTypeEnum.dbLong: return typeof(int);
                case DataTypeEnum.dbBigInt: return typeof(long);
                case DataTypeEnum.dbCurrency: case DataTypeEnum.dbDecimal: case DataTypeEnum.dbNumeric: return typeof(decimal);
                case DataTypeEnum.dbSingle: return typeof(float);
                case DataTypeEnum.dbDouble: case DataTypeEnum.dbFloat: return typeof(double);
                case DataTypeEnum.dbDate: case DataTypeEnum.dbTime: case DataTypeEnum.dbTimeStamp: return typeof(DateTime);
                case DataTypeEnum.dbBinary: case DataTypeEnum.dbVarBinary: case DataTypeEnum.dbLongBinary: return typeof(byte[]);
                default: return typeof(string);
            }
        }

        internal static int FixedSize(DataTypeEnum t, int size)
        {
            switch (t)
            {
                case DataTypeEnum.dbBoolean: case DataTypeEnum.dbByte: return 1;
                case DataTypeEnum.dbInteger: return 2;
                case DataTypeEnum.dbLong: case DataTypeEnum.dbSingle: return 4;
                case DataTypeEnum.dbDouble: case DataTypeEnum.dbFloat: case DataTypeEnum.dbCurrency: case DataTypeEnum.dbDate:
                case DataTypeEnum.dbTime: case DataTypeEnum.dbTimeStamp: case DataTypeEnum.dbBigInt: return 8;
                case DataTypeEnum.dbGUID: return 16;
                case DataTypeEnum.dbMemo: case DataTypeEnum.dbLongBinary: return 0;
                case DataTypeEnum.dbDecimal: case DataTypeEnum.dbNumeric: return 16;
                default: return size;
            }
        }

        internal static bool IsMissing(object v) => v == null || v is System.Reflection.Missing || v is DBNull;

        internal static T Opt<T>(object v, T def)
        {
            if (IsMissing(v)) return def;
            try { return (T)Convert.ChangeType(v is Enum ? Convert.ToInt32(v) : v, typeof(T), Inv); }
            catch { return def; }
        }

        /// <summary>A value read from SQLite, as DAO hands it out for the field type.</summary>
        internal static object FromStore(object v, DataTypeEnum t)
        {
            if (v == null || v is DBNull) return t == DataTypeEnum.dbBoolean ? (object)false : DBNull.Value;
            try
            {
                switch (t)
                {
                    case DataTypeEnum.dbBoolean: return v is string s0 ? Conversions.ToBoolean(s0) : Convert.ToDouble(v, Inv) != 0;
                    case DataTypeEnum.dbByte: return Convert.ToByte(v, Inv);
                    case DataTypeEnum.dbInteger: return Convert.ToInt16(v, Inv);
                    case DataTypeEnum.dbLong: return Convert.ToInt32(v, Inv);
                    case DataTypeEnum.dbBigInt: return Convert.ToInt64(v, Inv);
                    case DataTypeEnum.dbCurrency: case DataTypeEnum.dbDecimal: case DataTypeEnum.dbNumeric: return Convert.ToDecimal(v, Inv);
                    case DataTypeEnum.dbSingle: return Convert.ToSingle(v, Inv);
                    case DataTypeEnum.dbDouble: case DataTypeEnum.dbFloat: return Convert.ToDouble(v, Inv);
                    case DataTypeEnum.dbDate: case DataTypeEnum.dbTime: case DataTypeEnum.dbTimeStamp:
                        if (v is DateTime) return v;
                        if (v is string ds) return ParseDate(ds) ?? (object)ds;
                        return DateTime.FromOADate(Convert.ToDouble(v, Inv));
                    case DataTypeEnum.dbBinary: case DataTypeEnum.dbVarBinary: case DataTypeEnum.dbLongBinary:
                        return v is byte[] ? v : Encoding.Unicode.GetBytes(Convert.ToString(v, Inv));
                    default:
                        if (v is byte[] b) return Encoding.UTF8.GetString(b);
                        if (v is double d) return d.ToString("R", Inv);
                        if (v is DateTime dt) return dt.ToString(DateFormat, Inv);
                        return Convert.ToString(v, Inv);
                }
            }
            catch (Exception)
            {
                return v;
            }
        }

        internal static DateTime? ParseDate(string s)
        {
            DateTime d;
            if (DateTime.TryParseExact(s, new[] { DateFormat, "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd" }, Inv, DateTimeStyles.None, out d)) return d;
            if (DateTime.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, out d)) return d;
            if (DateTime.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, out d)) return d;
            return null;
        }

        /// <summary>A DAO value as it is bound into SQLite.</summary>
        internal static object ToStore(object v)
        {
            if (IsMissing(v)) return DBNull.Value;
            switch (v)
            {
                case bool b: return b ? -1L : 0L;
                case DateTime d: return d.ToString(DateFormat, Inv);
                // Currency and decimal values are stored as double, unlike Jet, which keeps
                // Currency exact to four decimal places, so a value such as 12345678901234.5678 is
                // read back through FromStore's Convert.ToDecimal with at most 15 significant
                // digits, as 12345678901234.6.
                case decimal m: return (double)m;
                case float f: return (double)f;
                case Enum e: return Convert.ToInt64(e);
                case byte[] _: case string _: case long _: case int _: case short _: case byte _: case double _: return v;
                case char c: return c.ToString();
                default: return Convert.ToString(v, Inv);
            }
        }

        /// <summary>A value assigned to a field, converted as Jet does for the field type.</summary>
        internal static object Coerce(object v, DataTypeEnum t, int size, string fieldName)
        {
            if (IsMissing(v)) return t == DataTypeEnum.dbBoolean ? (object)false : DBNull.Value;
            try
            {
                switch (t)
                {
                    case DataTypeEnum.dbBoolean: return Conversions.ToBoolean(v);
                    case DataTypeEnum.dbByte: return Conversions.ToByte(v);
                    case DataTypeEnum.dbInteger: return Conversions.ToShort(v);
                    case DataTypeEnum.dbLong: return Conversions.ToInteger(v);
                    case DataTypeEnum.dbBigInt: return Conversions.ToLong(v);
                    case DataTypeEnum.dbCurrency: case DataTypeEnum.dbDecimal: case DataTypeEnum.dbNumeric: return Conversions.ToDecimal(v);
                    case DataTypeEnum.dbSingle: return Conversions.ToSingle(v);
                    case DataTypeEnum.dbDouble: case DataTypeEnum.dbFloat: return Conversions.ToDouble(v);
                    case DataTypeEnum.dbDate: case DataTypeEnum.dbTime: case DataTypeEnum.dbTimeStamp: return Conversions.ToDate(v);
                    case DataTypeEnum.dbBinary: case DataTypeEnum.dbVarBinary: case DataTypeEnum.dbLongBinary:
                        if (v is byte[]) return v;
                        return Encoding.Unicode.GetBytes(Conversions.ToString(v));
                    default:
                        string s = Conversions.ToString(v);
                        if ((t == DataTypeEnum.dbText || t == DataTypeEnum.dbChar) && size > 0 && s.Length > size)
                            throw DaoErr.Make(3163, "The field is too small to accept the amount of data you attempted to add. Try inserting or pasting less data. (" + fieldName + ")");
                        return s;
                }
            }
            catch (OverflowException)
            {
                throw DaoErr.Make(3349, "Numeric field overflow.");
            }
            catch (COMException)
            {
                throw;
            }
            catch (Exception)
            {
                throw DaoErr.Make(3421, "Data type conversion error.");
            }
        }
        #endregion

    }

    /// <summary>Jet's Format(value, format) inside SQL, e.g. Format(Timestamp, 'YYYYMMDD').</summary>
    [SqliteFunction(Name = "FORMAT", Arguments = 2, FuncType = FunctionType.Scalar)]
    internal sealed class FormatFunction : SqliteFunction
    {
        /// <summary>
        /// Exactly two arguments are registered, so Format with one argument, or with the
        /// first-day-of-week arguments, fails in SQLite, whereas Jet accepts one to four.
        /// </summary>
        public override object Invoke(object[] args)
        {
            object v = args[0];
            if (v == null || v is DBNull) return DBNull.Value;
            string fmt = args[1] as string ?? "";
            DateTime? d = v is string s ? JetSql.ParseDate(s) : null;
            if (d.HasValue) return d.Value.ToString(NetDateFormat(fmt), CultureInfo.CurrentCulture);
            return Microsoft.VisualBasic.Strings.Format(v, fmt);
        }

        /// <summary>VB6/Jet date format letters (case-insensitive, n = minutes) to .NET ones.</summary>
        internal static string NetDateFormat(string f)
        {
            var sb = new StringBuilder();
            for (int i = 0; i < f.Length; i++)
            {
                char c = char.ToLowerInvariant(f[i]);
                int run = 1;
                while (i + run < f.Length && char.ToLowerInvariant(f[i + run]) == c) run++;
                string chunk;
                switch (c)
                {
                    case 'y': chunk = new string('y', run); break;
                    case 'd': chunk = new string('d', run); break;
                    case 'h': chunk = new string('H', run); break;
                    case 'n': chunk = new string('m', run); break;
                    case 's': chunk = new string('s', run); break;
                    case 'm':
                        {
                            int p = sb.Length - 1;
                            while (p >= 0 && !char.IsLetter(sb[p])) p--;
                            bool minute = p >= 0 && sb[p] == 'H';
                            chunk = new string(minute ? 'm' : 'M', run);
                            break;
                        }
                    default:
                        // Any other letter is copied as quoted literal text, so named formats such
                        // as 'Short Date' or 'Long Time' and Jet's w, ww, q and AM/PM codes are
                        // not interpreted the way Jet interprets them.
                        chunk = char.IsLetter(c) ? "'" + f.Substring(i, run) + "'" : (c == '\'' ? "\\'" : f.Substring(i, run));
                        break;
                }
                sb.Append(chunk);
                i += run - 1;
            }
            return sb.ToString();
        }
    }

    /// <summary>Jet's Val(text) in SQL and criteria, e.g. val(RECORDNMBR)=23.</summary>
    [SqliteFunction(Name = "VAL", Arguments = 1, FuncType = FunctionType.Scalar)]
    internal sealed class ValFunction : SqliteFunction
    {
        public override object Invoke(object[] args)
        {
            object v = args[0];
            if (v == null || v is DBNull) return DBNull.Value;
            return Microsoft.VisualBasic.Conversion.Val(Convert.ToString(v, CultureInfo.InvariantCulture));
        }
    }

    /// <summary>Dates written as text by SQL statements are stored in the one form the stand-in reads.</summary>
    [SqliteFunction(Name = "JETDATE", Arguments = 1, FuncType = FunctionType.Scalar)]
    internal sealed class JetDateFunction : SqliteFunction
    {
        public override object Invoke(object[] args)
        {
            object v = args[0];
            if (v is string s)
            {
                DateTime? d = JetSql.ParseDate(s);
                if (d.HasValue) return d.Value.ToString(JetSql.DateFormat, JetSql.Inv);
            }
            return v;
        }
    }
}
