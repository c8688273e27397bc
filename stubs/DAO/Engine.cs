// Stand-in for the DAO COM library: DBEngine, Workspace, Database(s) collection, Error(s).
// A database is an SQLite file at the path the caller names (.mdb, .fsp, ...).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;

namespace DAO
{
    [ProgId("DAO.DBEngine.36")]
    public class DBEngine
    {
        internal static readonly List<Error> LastErrors = new List<Error>();
        private readonly Workspace mobjDefaultWorkspace;

        public DBEngine()
        {
            mobjDefaultWorkspace = new Workspace(this, "#Default Workspace#", "admin", WorkspaceTypeEnum.dbUseJet);
        }

        public Errors Errors => new Errors(LastErrors);
        public string Version => "3.6";

        private Workspace DefaultWorkspace => mobjDefaultWorkspace;

        public Workspace CreateWorkspace(string Name, string UserName, string Password = "", object UseType = null)
        {
            // Password is ignored in this stub, and so is any workgroup security, whereas DAO
            // checks UserName and Password against the workgroup information file and raises an
            // error when they do not match.
            return new Workspace(this, Name, UserName, (WorkspaceTypeEnum)JetSql.Opt(UseType, (int)WorkspaceTypeEnum.dbUseJet));
        }

        public Database OpenDatabase(string Name, object Options = null, object ReadOnly = null, object Connect = null)
            => DefaultWorkspace.OpenDatabase(Name, Options, ReadOnly, Connect);

        public Database CreateDatabase(string Name, string Locale = "", object Option = null)
            => DefaultWorkspace.CreateDatabase(Name, Locale, Option);

        /// <summary>Copies the source into a new compacted file (SQLite VACUUM INTO).</summary>
        public void CompactDatabase(string SrcName, string DstName, object DstLocale = null, object Options = null, object SrcLocale = null)
        {
            if (File.Exists(DstName)) throw DaoErr.Make(3204, "Database already exists.");
            // DstLocale and Options are ignored here, while DAO uses them for the new file's
            // collating order, password, version and encryption.
            var db = Database.Open(DefaultWorkspace, SrcName, false, false, JetSql.IsMissing(SrcLocale) ? "" : SrcLocale.ToString());
            try
            {
                db.Exec("VACUUM INTO @p0", DstName);
            }
            finally
            {
                db.Close();
            }
        }
    }

    public class Workspace
    {
        private readonly DBEngine mobjEngine;
        private readonly Databases mobjDatabases = new Databases();
        private bool mblnClosed;

        internal Workspace(DBEngine engine, string name, string user, WorkspaceTypeEnum type)
        {
            mobjEngine = engine;
            Name = name;
            UserName = user;
            Type = (int)type;
        }

        public string Name { get; set; }
        public string UserName { get; }
        public int Type { get; }
        public Databases Databases => mobjDatabases;

        public Database OpenDatabase(string Name, object Options = null, object ReadOnly = null, object Connect = null)
        {
            CheckOpen();
            bool exclusive = Options is bool b && b;
            var db = Database.Open(this, Name, exclusive, JetSql.Opt(ReadOnly, false), JetSql.IsMissing(Connect) ? "" : Connect.ToString());
            mobjDatabases.Items.Add(db);
            return db;
        }

        public Database CreateDatabase(string Name, string Locale = "", object Option = null)
        {
            CheckOpen();
            // Option is ignored here, unlike DAO, where it selects the file format version and
            // encryption of the new database.
            var db = Database.Create(this, Name, Locale ?? "");
            mobjDatabases.Items.Add(db);
            return db;
        }

        /// <summary>Closes the workspace and every database opened through it.</summary>
        public void Close()
        {
            foreach (var db in mobjDatabases.Items.ToArray()) db.Close();
            mobjDatabases.Items.Clear();
            mblnClosed = true;
        }

        internal void Forget(Database db) => mobjDatabases.Items.Remove(db);

        private void CheckOpen()
        {
            if (mblnClosed) throw DaoErr.Closed();
        }
    }

    public class Databases : IEnumerable
    {
        internal readonly List<Database> Items = new List<Database>();
        public int Count => Items.Count;
        public Database this[object Item] => Collections.Find(Items, Item, d => d.Name);
        public void Refresh() { }
        public IEnumerator GetEnumerator() => Items.ToArray().GetEnumerator();
    }

    public class Error
    {
        internal Error(int number, string description, string source)
        {
            Number = number;
            Description = description;
            Source = source;
        }

        public int Number { get; }
        public string Description { get; }
        public string Source { get; }
    }

    public class Errors : IEnumerable
    {
        private readonly List<Error> mobjItems;
        internal Errors(List<Error> items) { mobjItems = new List<Error>(items); }
        public int Count => mobjItems.Count;
        public Error this[object Item] => Collections.Find(mobjItems, Item, e => e.Number.ToString());
        public void Refresh() { }
        public IEnumerator GetEnumerator() => mobjItems.GetEnumerator();
    }

    internal static class Collections
    {
        /// <summary>Item lookup by ordinal or by name (case-insensitive); 3265 when absent.</summary>
        internal static T Find<T>(IList<T> items, object key, Func<T, string> name)
        {
            if (key is string s)
            {
                foreach (var it in items)
                    if (string.Equals(name(it), s, StringComparison.OrdinalIgnoreCase)) return it;
                throw DaoErr.NotFound();
            }
            if (JetSql.IsMissing(key)) throw DaoErr.NotFound();
            int i;
            try { i = Convert.ToInt32(key); }
            catch { throw DaoErr.NotFound(); }
            if (i < 0 || i >= items.Count) throw DaoErr.NotFound();
            return items[i];
        }
    }
}
