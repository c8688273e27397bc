// Stand-in for the DAO COM library: QueryDef and its Parameters. A parameter named in the SQL
// ([prmName] or a PARAMETERS declaration) is bound as an SQLite parameter, never spliced in.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace DAO
{
    public class QueryDef
    {
        private readonly Database mobjDb;
        private readonly Parameters mobjParameters;

        internal QueryDef(Database db, string name, string sql)
        {
            mobjDb = db;
            Name = name;
            mobjParameters = new Parameters(this);
            SQL = sql;
        }

        public string Name { get; set; }
        public string SQL { get; set; }
        public Parameters Parameters => mobjParameters;
        /// <summary>
        /// Always true in this stub; in DAO, Updatable reports whether the query definition can be
        /// changed.
        /// </summary>
        public bool Updatable => true;

        /// <summary>
        /// LockEdit is ignored in this stub, while DAO uses it to choose how the opened recordset
        /// locks records.
        /// </summary>
        public Recordset OpenRecordset(object Type = null, object Options = null, object LockEdit = null)
        {
            mobjDb.Check();
            return mobjDb.OpenSql(SQL, Type, Options, Args());
        }

        /// <summary>
        /// Options is ignored in this stub, so flags such as dbFailOnError, which DAO reads from
        /// it, change nothing here.
        /// </summary>
        public void Execute(object Options = null)
        {
            mobjDb.Check();
            if (mobjDb.IsReadOnly) throw DaoErr.ReadOnly();
            string sql = JetSql.Translate(SQL, Args().Keys);
            try
            {
                using (var cmd = mobjDb.Cmd(sql, Args())) cmd.ExecuteNonQuery();
            }
            catch (Exception ex) when (!(ex is System.Runtime.InteropServices.COMException))
            {
                throw DaoErr.FromSqlite(ex, sql);
            }
        }

        public void Close() { }

        private IDictionary<string, object> Args()
        {
            var d = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            foreach (Parameter p in mobjParameters) d[p.Name] = p.Value;
            return d;
        }

        /// <summary>True when the SQL names the parameter, as [name] or in its PARAMETERS clause.</summary>
        internal bool Names(string name)
        {
            if (SQL.IndexOf("[" + name + "]", StringComparison.OrdinalIgnoreCase) >= 0) return true;
            var m = Regex.Match(SQL, @"^\s*PARAMETERS\s+(.*?);", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            return m.Success && Regex.IsMatch(m.Groups[1].Value, @"(^|,)\s*\[?" + Regex.Escape(name) + @"\]?\s", RegexOptions.IgnoreCase);
        }
    }

    public class Parameters : IEnumerable
    {
        private readonly QueryDef mobjQuery;
        private readonly List<Parameter> mobjItems = new List<Parameter>();

        internal Parameters(QueryDef query) { mobjQuery = query; }

        public int Count => mobjItems.Count;

        public Parameter this[object Item]
        {
            get
            {
                if (Item is string name)
                {
                    var p = mobjItems.FirstOrDefault(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase));
                    if (p != null) return p;
                    if (!mobjQuery.Names(name)) throw DaoErr.NotFound();
                    p = new Parameter(name);
                    mobjItems.Add(p);
                    return p;
                }
                return Collections.Find(mobjItems, Item, x => x.Name);
            }
        }

        public void Refresh() { }
        public IEnumerator GetEnumerator() => mobjItems.ToArray().GetEnumerator();
    }

    public class Parameter
    {
        internal Parameter(string name) { Name = name; }
        public string Name { get; }
        public object Value { get; set; }
        public short Type { get; set; } = (short)DataTypeEnum.dbText;
    }
}
