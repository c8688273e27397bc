// Stand-in for the DAO COM library: Database. Each Database holds one SQLite connection to the
// file; recordsets read their rows at once and write each change straight back, so several
// databases may be open on one file. Jet metadata SQLite has no place for (the database
// password, field properties) lives in a hidden table __dao_meta.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using Mono.Data.Sqlite;

namespace DAO
{
    internal sealed class ColInfo
    {
        public string Name;
        public DataTypeEnum Type;
        public int Size;
        public bool AutoIncr;
        public bool NotNull;
        public string Default;
        public string Declared;
    }

    public class Database
    {
        internal SqliteConnection Conn;
        internal readonly List<Recordset> OpenSets = new List<Recordset>();
        private readonly Workspace mobjWorkspace;
        private readonly string mstrPath;
        private bool mblnReadOnly;
        private bool mblnClosed;
        private Properties mobjProperties;

        private Database(Workspace ws, string path, string connect, bool readOnly)
        {
            mobjWorkspace = ws;
            // SQLite opens the file natively, where MONO_IOMAP does not map Windows separators.
            mstrPath = Path.DirectorySeparatorChar == '/' ? path.Replace('\\', '/') : path;
            Connect = connect;
            mblnReadOnly = readOnly;
        }

        #region Opening
        /// <summary>
        /// The exclusive argument is ignored. Real DAO, when exclusive is True, keeps other users
        /// from opening the file. Here the file stays open to any other Database, just as it does
        /// in shared mode.
        /// </summary>
        internal static Database Open(Workspace ws, string name, bool exclusive, bool readOnly, string connect)
        {
            string path = ResolvePath(name, connect);
            if (!File.Exists(path)) throw DaoErr.Make(3024, "Could not find file '" + path + "'.");
            var db = new Database(ws, path, connect, readOnly);
            db.OpenConnection();
            string pwd = db.GetMeta("db", "PWD") ?? "";
            if (pwd != "" && pwd != ConnectValue(connect, "PWD"))
            {
                db.Conn.Dispose();
                throw DaoErr.Make(3031, "Not a valid password.");
            }
            return db;
        }

        /// <summary>
        /// Only the PWD part of locale is read. The collation that real DAO takes from this
        /// argument (the dbLang constants) is ignored, so text compares by SQLite's own rules.
        /// </summary>
        internal static Database Create(Workspace ws, string name, string locale)
        {
            if (File.Exists(name)) throw DaoErr.Make(3204, "Database already exists.");
            string dir = Path.GetDirectoryName(Path.GetFullPath(name));
            if (!Directory.Exists(dir)) throw DaoErr.Make(3044, "'" + dir + "' isn't a valid path.");
            var db = new Database(ws, name, "", false);
            db.OpenConnection();
            db.Exec("PRAGMA user_version = 1");
            string pwd = ConnectValue(locale, "PWD");
            if (pwd != "") db.SetMeta("db", "PWD", pwd);
            return db;
        }

        /// <summary>Jet ISAMs other than Access are not there; ODBC connections name the file in DBQ.</summary>
        private static string ResolvePath(string name, string connect)
        {
            string c = (connect ?? "").Trim();
            if (c.StartsWith("ODBC;", StringComparison.OrdinalIgnoreCase))
            {
                string dbq = ConnectValue(c, "DBQ");
                if (dbq == "") throw DaoErr.Make(3151, "ODBC--connection to '" + name + "' failed.");
                return dbq;
            }
            int semi = c.IndexOf(';');
            string kind = semi > 0 ? c.Substring(0, semi).Trim() : "";
            if (kind != "" && !kind.StartsWith("MS Access", StringComparison.OrdinalIgnoreCase) && kind.IndexOf('=') < 0)
                throw DaoErr.Make(3170, "Could not find installable ISAM.");
            return name;
        }

        internal static string ConnectValue(string connect, string key)
        {
            foreach (var part in (connect ?? "").Split(';'))
            {
                int eq = part.IndexOf('=');
                if (eq > 0 && string.Equals(part.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase))
                    return part.Substring(eq + 1);
            }
            return "";
        }

        private void OpenConnection()
        {
            JetSql.EnsureFunctions();
            var csb = "Data Source=" + mstrPath + ";Version=3;Pooling=False" + (mblnReadOnly ? ";Read Only=True" : "");
            Conn = new SqliteConnection(csb);
            try
            {
                Conn.Open();
                Exec("PRAGMA busy_timeout = 5000");
                Scalar("SELECT count(*) FROM sqlite_master");
            }
            catch (SqliteException ex)
            {
                Conn.Dispose();
                if (ex.Message.IndexOf("not a database", StringComparison.OrdinalIgnoreCase) >= 0)
                    throw DaoErr.Make(3343, "Unrecognized database format '" + mstrPath + "'.");
                throw DaoErr.FromSqlite(ex, null);
            }
        }
        #endregion

        #region Properties
        public string Name => mstrPath;
        public string Connect { get; set; }
        public bool Updatable => !mblnReadOnly;
        /// <summary>
        /// This is a fixed value. Real DAO reports the version of the engine format the file was
        /// created in, so it differs between older files and newer ones.
        /// </summary>
        public string Version => "4.0";
        public TableDefs TableDefs { get { Check(); return new TableDefs(this); } }
        public Properties Properties { get { Check(); return mobjProperties ?? (mobjProperties = new Properties(this, "db")); } }
        public Recordsets Recordsets => new Recordsets(OpenSets);
        #endregion

        #region Methods
        /// <summary>
        /// LockEdit is ignored. Real DAO uses it to choose pessimistic or optimistic locking, and
        /// with it when edits from others raise conflicts. Here every change is written straight
        /// back with no lock held.
        /// </summary>
        public Recordset OpenRecordset(string Name, object Type = null, object Options = null, object LockEdit = null)
        {
            Check();
            return OpenSql(Name, Type, Options, null);
        }

        internal Recordset OpenSql(string source, object type, object options, IDictionary<string, object> args)
        {
            string name = (source ?? "").Trim();
            int opts = JetSql.Opt(options, 0);
            bool isSql = name.IndexOfAny(new[] { ' ', '\t', '\r', '\n' }) >= 0;
            string sql, baseTable = null;
            var defType = RecordsetTypeEnum.dbOpenDynaset;
            if (!isSql)
            {
                string bare = name.StartsWith("[") && name.EndsWith("]") ? name.Substring(1, name.Length - 2) : name;
                string kind = ObjectType(bare, out string realName);
                if (kind == null)
                    throw DaoErr.Make(3078, "The database engine cannot find the input table or query '" + bare + "'. Make sure it exists and that its name is spelled correctly.");
                if (kind == "table")
                {
                    sql = "SELECT _ROWID_ AS " + JetSql.RowIdCol + ", * FROM " + JetSql.Quote(realName);
                    baseTable = realName;
                    defType = RecordsetTypeEnum.dbOpenTable;
                }
                else sql = "SELECT * FROM " + JetSql.Quote(realName);
            }
            else
            {
                sql = JetSql.Translate(name, args?.Keys);
                baseTable = SingleTable(ref sql);
            }
            var rsType = (RecordsetTypeEnum)JetSql.Opt(type, (int)defType);
            bool updatable = baseTable != null && !mblnReadOnly && (opts & (int)RecordsetOptionEnum.dbReadOnly) == 0
                             && rsType != RecordsetTypeEnum.dbOpenSnapshot && rsType != RecordsetTypeEnum.dbOpenForwardOnly;
            RowData data;
            try
            {
                data = RowData.Load(this, sql, args, baseTable, !isSql && baseTable != null);
            }
            catch (Exception ex) when (!(ex is System.Runtime.InteropServices.COMException))
            {
                throw DaoErr.FromSqlite(ex, sql);
            }
            var rs = new Recordset(this, data, data.Filled ? data.AllRows() : null, (short)rsType, updatable, name);
            OpenSets.Add(rs);
            return rs;
        }

        /// <summary>Runs an action query. Dates written as text are stored in the stand-in's form.</summary>
        public void Execute(string Query, object Options = null)
        {
            // Options is ignored. In real DAO, dbFailOnError decides whether a failing action
            // query rolls back and raises an error; without that flag, the failure passes without
            // an error. Here any SQLite failure throws whatever Options holds, and nothing done
            // before the failure is rolled back.
            Check();
            string sql = JetSql.Translate(Query);
            var t = JetSql.Lex(sql);
            int f = JetSql.FirstSig(t);
            if (f >= 0 && t[f].Is("SELECT")) throw DaoErr.Make(3065, "Cannot execute a select query.");
            if (mblnReadOnly) throw DaoErr.ReadOnly();
            try
            {
                Exec(sql);
                NormalizeDates(t, f);
            }
            catch (Exception ex) when (!(ex is System.Runtime.InteropServices.COMException))
            {
                throw DaoErr.FromSqlite(ex, sql);
            }
        }

        public QueryDef CreateQueryDef(object Name = null, object SQLText = null)
        {
            Check();
            return new QueryDef(this, JetSql.IsMissing(Name) ? "" : Name.ToString(), JetSql.IsMissing(SQLText) ? "" : SQLText.ToString());
        }

        /// <summary>
        /// DDL is ignored. In real DAO, True makes the property changeable only by users with the
        /// right permissions. Here the property can be changed like any other.
        /// </summary>
        public Property CreateProperty(object Name = null, object Type = null, object Value = null, object DDL = null)
            => new Property(JetSql.IsMissing(Name) ? "" : Name.ToString(), (short)JetSql.Opt(Type, (int)DataTypeEnum.dbText), Value);

        /// <summary>Changes the database password; the old one must match.</summary>
        public void NewPassword(string bstrOld, string bstrNew)
        {
            Check();
            string cur = GetMeta("db", "PWD") ?? "";
            if (cur != (bstrOld ?? "")) throw DaoErr.Make(3031, "Not a valid password.");
            if (string.IsNullOrEmpty(bstrNew)) DeleteMeta("db", "PWD");
            else SetMeta("db", "PWD", bstrNew);
        }

        public void Close()
        {
            if (mblnClosed) return;
            foreach (var rs in OpenSets.ToArray()) rs.Close();
            mblnClosed = true;
            try { Conn.Close(); Conn.Dispose(); } catch (Exception) { }
            mobjWorkspace?.Forget(this);
        }
        #endregion

        #region Internals
        internal void Check()
        {
            if (mblnClosed) throw DaoErr.Closed();
        }

        internal bool IsReadOnly => mblnReadOnly;

        internal SqliteCommand Cmd(string sql, IList<object> args)
        {
            var cmd = Conn.CreateCommand();
            cmd.CommandText = sql;
            if (args != null)
                for (int i = 0; i < args.Count; i++) cmd.Parameters.Add(new SqliteParameter("@p" + i, JetSql.ToStore(args[i])));
            return cmd;
        }

        internal SqliteCommand Cmd(string sql, IDictionary<string, object> named)
        {
            var cmd = Conn.CreateCommand();
            cmd.CommandText = sql;
            if (named != null)
                foreach (var kv in named) cmd.Parameters.Add(new SqliteParameter("@" + JetSql.Safe(kv.Key), JetSql.ToStore(kv.Value)));
            return cmd;
        }

        internal int Exec(string sql, params object[] args)
        {
            using (var cmd = Cmd(sql, args)) return cmd.ExecuteNonQuery();
        }

        internal object Scalar(string sql, params object[] args)
        {
            using (var cmd = Cmd(sql, args)) return cmd.ExecuteScalar();
        }

        /// <summary>"table", "view" or null; realName gets the stored spelling.</summary>
        internal string ObjectType(string name, out string realName)
        {
            realName = name;
            using (var cmd = Cmd("SELECT type, name FROM sqlite_master WHERE name = @p0 COLLATE NOCASE AND type IN ('table','view')", new object[] { name }))
            using (var r = cmd.ExecuteReader())
            {
                if (!r.Read()) return null;
                realName = r.GetString(1);
                return r.GetString(0);
            }
        }

        internal List<string> TableNames()
        {
            var list = new List<string>();
            using (var cmd = Cmd("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite!_%' ESCAPE '!' AND name <> '" + JetSql.MetaTable + "' ORDER BY rowid", (IList<object>)null))
            using (var r = cmd.ExecuteReader())
                while (r.Read()) list.Add(r.GetString(0));
            return list;
        }

        internal List<ColInfo> Columns(string table)
        {
            var list = new List<ColInfo>();
            string create = Scalar("SELECT sql FROM sqlite_master WHERE name = @p0 COLLATE NOCASE", table) as string ?? "";
            bool autoinc = create.IndexOf("AUTOINCREMENT", StringComparison.OrdinalIgnoreCase) >= 0;
            using (var cmd = Cmd("PRAGMA table_info(" + JetSql.Quote(table) + ")", (IList<object>)null))
            using (var r = cmd.ExecuteReader())
            {
                while (r.Read())
                {
                    var ci = new ColInfo();
                    ci.Name = Convert.ToString(r.GetValue(1));
                    ci.Declared = Convert.ToString(r.GetValue(2));
                    ci.Type = JetSql.FromDeclared(ci.Declared, out ci.Size);
                    ci.NotNull = Convert.ToInt64(r.GetValue(3)) != 0;
                    ci.Default = r.IsDBNull(4) ? null : Convert.ToString(r.GetValue(4));
                    ci.AutoIncr = autoinc && Convert.ToInt64(r.GetValue(5)) == 1 && string.Equals(ci.Declared, "INTEGER", StringComparison.OrdinalIgnoreCase);
                    list.Add(ci);
                }
            }
            return list;
        }

        /// <summary>
        /// For "SELECT ... FROM oneTable [WHERE/ORDER BY ...]" adds the row id to the select list and
        /// returns the table, so the recordset can write back. Joins, grouping, DISTINCT: null.
        /// </summary>
        internal string SingleTable(ref string sql)
        {
            var t = JetSql.Lex(sql);
            int sel = JetSql.FirstSig(t);
            if (sel < 0 || !t[sel].Is("SELECT")) return null;
            int nx = JetSql.NextSig(t, sel);
            if (nx < 0 || t[nx].Is("DISTINCT") || t[nx].Is("ALL")) return null;
            int depth = 0, from = -1;
            for (int i = nx; i < t.Count; i++)
            {
                var k = t[i];
                if (k.K == TK.Sym && k.T == "(") depth++;
                else if (k.K == TK.Sym && k.T == ")") depth--;
                else if (depth == 0 && k.Is("FROM")) { from = i; break; }
                else if (depth == 0 && k.K == TK.Word)
                {
                    string u = k.T.ToUpperInvariant();
                    int after = JetSql.NextSig(t, i);
                    if ((u == "COUNT" || u == "SUM" || u == "MIN" || u == "MAX" || u == "AVG" || u == "FIRST" || u == "LAST")
                        && after >= 0 && t[after].T == "(") return null;
                }
            }
            if (from < 0) return null;
            int tb = JetSql.NextSig(t, from);
            if (tb < 0 || !t[tb].IsName) return null;
            depth = 0;
            for (int i = tb + 1; i < t.Count; i++)
            {
                var k = t[i];
                if (k.K == TK.Sym && k.T == "(") depth++;
                else if (k.K == TK.Sym && k.T == ")") depth--;
                else if (depth == 0 && (k.T == "," || k.Is("JOIN") || k.Is("INNER") || k.Is("LEFT") || k.Is("RIGHT") || k.Is("OUTER")
                         || k.Is("CROSS") || k.Is("GROUP") || k.Is("UNION") || k.Is("HAVING") || k.Is("EXCEPT") || k.Is("INTERSECT")))
                    return null;
            }
            if (ObjectType(t[tb].Name, out string real) != "table") return null;
            var sb = new System.Text.StringBuilder();
            for (int i = 0; i < t.Count; i++)
            {
                sb.Append(t[i].T);
                if (i == sel) sb.Append(" _ROWID_ AS " + JetSql.RowIdCol + ",");
            }
            sql = sb.ToString();
            return real;
        }

        /// <summary>After UPDATE/INSERT: dates that came as text are rewritten as yyyy-MM-dd HH:mm:ss.</summary>
        private void NormalizeDates(List<Tok> t, int first)
        {
            if (first < 0) return;
            int tb = -1;
            if (t[first].Is("UPDATE")) tb = JetSql.NextSig(t, first);
            else if (t[first].Is("INSERT")) { int into = JetSql.NextSig(t, first); if (into >= 0) tb = JetSql.NextSig(t, into); }
            if (tb < 0 || !t[tb].IsName) return;
            foreach (var c in Columns(t[tb].Name))
            {
                if (c.Type != DataTypeEnum.dbDate && c.Type != DataTypeEnum.dbTime && c.Type != DataTypeEnum.dbTimeStamp) continue;
                string q = JetSql.Quote(c.Name);
                Exec("UPDATE " + JetSql.Quote(t[tb].Name) + " SET " + q + " = JETDATE(" + q + ") WHERE typeof(" + q + ") = 'text' AND "
                     + q + " NOT GLOB '[0-9][0-9][0-9][0-9]-[0-9][0-9]-[0-9][0-9] [0-9][0-9]:[0-9][0-9]:[0-9][0-9]'");
            }
        }

        private bool MetaExists() => Scalar("SELECT count(*) FROM sqlite_master WHERE name = '" + JetSql.MetaTable + "'") is long n && n > 0;

        internal string GetMeta(string obj, string name)
        {
            if (!MetaExists()) return null;
            return Scalar("SELECT value FROM " + JetSql.MetaTable + " WHERE obj = @p0 AND name = @p1", obj, name) as string;
        }

        internal List<KeyValuePair<string, string>> MetaFor(string obj)
        {
            var list = new List<KeyValuePair<string, string>>();
            if (!MetaExists()) return list;
            using (var cmd = Cmd("SELECT name, value FROM " + JetSql.MetaTable + " WHERE obj = @p0", new object[] { obj }))
            using (var r = cmd.ExecuteReader())
                while (r.Read()) list.Add(new KeyValuePair<string, string>(r.GetString(0), r.IsDBNull(1) ? null : r.GetString(1)));
            return list;
        }

        internal void SetMeta(string obj, string name, string value)
        {
            if (mblnReadOnly) throw DaoErr.ReadOnly();
            Exec("CREATE TABLE IF NOT EXISTS " + JetSql.MetaTable + " (obj TEXT COLLATE NOCASE, name TEXT COLLATE NOCASE, value TEXT, PRIMARY KEY (obj, name))");
            Exec("INSERT OR REPLACE INTO " + JetSql.MetaTable + " (obj, name, value) VALUES (@p0, @p1, @p2)", obj, name, value);
        }

        internal void DeleteMeta(string obj, string name)
        {
            if (!MetaExists()) return;
            if (name == null) Exec("DELETE FROM " + JetSql.MetaTable + " WHERE obj = @p0 OR obj LIKE @p1", obj, obj + ".%");
            else Exec("DELETE FROM " + JetSql.MetaTable + " WHERE obj = @p0 AND name = @p1", obj, name);
        }

        internal void RenameMeta(string oldObj, string newObj)
        {
            if (!MetaExists()) return;
            Exec("UPDATE " + JetSql.MetaTable + " SET obj = @p1 || substr(obj, length(@p0) + 1) WHERE obj = @p0 OR obj LIKE @p2", oldObj, newObj, oldObj + ".%");
        }
        #endregion
    }

    public class Recordsets : System.Collections.IEnumerable
    {
        private readonly List<Recordset> mobjItems;
        internal Recordsets(List<Recordset> items) { mobjItems = new List<Recordset>(items); }
        public int Count => mobjItems.Count;
        public Recordset this[object Item] => Collections.Find(mobjItems, Item, r => r.Name);
        public System.Collections.IEnumerator GetEnumerator() => mobjItems.GetEnumerator();
    }
}
