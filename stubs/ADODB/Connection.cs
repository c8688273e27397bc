// Stand-in for the ADODB COM library: Connection. The database named in the connection string
// (DBQ= or Data Source=) is an SQLite file, the format the DAO stand-in writes for .mdb/.accdb
// paths; OpenSchema(adSchemaTables) lists its tables as the Jet provider does.
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using Mono.Data.Sqlite;

namespace ADODB
{
    [ProgId("ADODB.Connection")]
    public class Connection
    {
        private SqliteConnection mobjConn;

        private string ConnectionString = "";

        public void Open(string ConnectionString = "", string UserID = "", string Password = "", int Options = -1)
        {
            if (mobjConn != null) throw AdoErr.Make(3705, "Operation is not allowed when the object is open.");
            if (!string.IsNullOrEmpty(ConnectionString)) this.ConnectionString = ConnectionString;
            string path = Value("DBQ");
            if (path == "") path = Value("Data Source");
            if (path == "" || !File.Exists(path))
                throw new COMException("Could not find file '" + path + "'.", unchecked((int)0x80004005));
            var conn = new SqliteConnection("Data Source=" + path + ";Version=3;Pooling=False;Read Only=True");
            try
            {
                conn.Open();
                using (var cmd = conn.CreateCommand())
                {
                    cmd.CommandText = "SELECT count(*) FROM sqlite_master";
                    cmd.ExecuteScalar();
                    cmd.CommandText = "SELECT value FROM __dao_meta WHERE obj = 'db' AND name = 'PWD'";
                    string pwd = null;
                    try { pwd = cmd.ExecuteScalar() as string; } catch (SqliteException) { }
                    string given = Value("PWD") != "" ? Value("PWD") : (Value("Jet OLEDB:Database Password") != "" ? Value("Jet OLEDB:Database Password") : Password ?? "");
                    if (!string.IsNullOrEmpty(pwd) && pwd != given)
                        throw new COMException("Not a valid password.", unchecked((int)0x80040E4D));
                }
            }
            catch (SqliteException ex)
            {
                conn.Dispose();
                throw new COMException("Unrecognized database format '" + path + "'. (" + ex.Message + ")", unchecked((int)0x80004005));
            }
            catch (COMException)
            {
                conn.Dispose();
                throw;
            }
            mobjConn = conn;
        }

        public void Close()
        {
            if (mobjConn == null) throw AdoErr.Closed();
            mobjConn.Dispose();
            mobjConn = null;
        }

        /// <summary>adSchemaTables: TABLE_NAME and TABLE_TYPE ("TABLE", "VIEW", "SYSTEM TABLE") of each table.</summary>
        public Recordset OpenSchema(SchemaEnum Schema, object Restrictions = null, object SchemaID = null)
        {
            if (mobjConn == null) throw AdoErr.Closed();
            if (Schema != SchemaEnum.adSchemaTables) throw AdoErr.Make(3251, "Object or provider is not capable of performing requested operation.");
            var rows = new List<object[]>();
            using (var cmd = mobjConn.CreateCommand())
            {
                cmd.CommandText = "SELECT name, type FROM sqlite_master WHERE type IN ('table','view')";
                using (var r = cmd.ExecuteReader())
                    while (r.Read())
                    {
                        string name = r.GetString(0);
                        string type = r.GetString(1) == "view" ? "VIEW"
                            : (name.StartsWith("sqlite_", StringComparison.OrdinalIgnoreCase) || name.StartsWith("__dao_", StringComparison.OrdinalIgnoreCase) ? "SYSTEM TABLE" : "TABLE");
                        rows.Add(new object[] { name, type });
                    }
            }
            rows.Sort((a, b) =>
            {
                int c = string.CompareOrdinal((string)a[1], (string)b[1]);
                return c != 0 ? c : string.Compare((string)a[0], (string)b[0], StringComparison.OrdinalIgnoreCase);
            });
            var rs = new Recordset();
            foreach (var n in new[] { "TABLE_NAME", "TABLE_TYPE" })
                rs.Fields.Append(n, DataTypeEnum.adVarWChar, 255);
            rs.OpenWith(rows);
            return rs;
        }

        private string Value(string key)
        {
            foreach (var part in (ConnectionString ?? "").Split(';'))
            {
                int eq = part.IndexOf('=');
                if (eq > 0 && string.Equals(part.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase))
                    return part.Substring(eq + 1).Trim();
            }
            return "";
        }
    }
}
