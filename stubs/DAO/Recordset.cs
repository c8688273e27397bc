// Stand-in for the DAO COM library: Recordset. The rows are read into a System.Data.DataTable
// when the recordset opens; AddNew/Edit/Update/Delete write each change to the SQLite table
// through the row id at once. Filter and the Find methods take Jet criteria, which SQLite
// evaluates for each row's values; Sort orders the rows as Jet does.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Mono.Data.Sqlite;

namespace DAO
{
    internal sealed class ColMeta
    {
        public string Name;
        public DataTypeEnum Type;
        public int Size;
        public bool AutoIncr;
        public string SourceTable;
        public string SourceField;
        public string Default;
        public int DtCol;
    }

    /// <summary>The rows behind a recordset, shared by the recordsets opened from it.</summary>
    internal sealed class RowData
    {
        public DataTable Table = new DataTable();
        public List<ColMeta> Cols = new List<ColMeta>();
        public int RowIdCol = -1;
        public string BaseTable;

        public List<DataRow> AllRows() => Table.Rows.Cast<DataRow>().ToList();

        private Database mobjDb;
        private string mstrSql;
        private IDictionary<string, object> mobjArgs;
        private int[] mintOrdinals;
        private bool mblnFilled;

        /// <summary>
        /// Reads the columns, and the rows unless lazy: a whole table opened by name is read only
        /// when a record is first needed, so AddNew/Update on a big table does not read it.
        /// </summary>
        internal static RowData Load(Database db, string sql, IDictionary<string, object> args, string baseTable, bool lazy)
        {
            var rd = new RowData { BaseTable = baseTable, mobjDb = db, mstrSql = sql, mobjArgs = args };
            var baseCols = baseTable != null ? db.Columns(baseTable) : new List<ColInfo>();
            var raw = new List<object[]>();
            int n;
            string[] names, decl, bcol, btab;
            using (var cmd = rd.Command())
            using (var r = cmd.ExecuteReader(lazy ? CommandBehavior.SchemaOnly : CommandBehavior.Default))
            {
                n = r.FieldCount;
                names = new string[n]; decl = new string[n]; bcol = new string[n]; btab = new string[n];
                for (int i = 0; i < n; i++)
                {
                    names[i] = r.GetName(i);
                    try { decl[i] = r.GetDataTypeName(i); } catch (Exception) { decl[i] = ""; }
                }
                try
                {
                    var schema = r.GetSchemaTable();
                    for (int i = 0; i < n && i < schema.Rows.Count; i++)
                    {
                        bcol[i] = schema.Rows[i]["BaseColumnName"] as string;
                        btab[i] = schema.Rows[i]["BaseTableName"] as string;
                    }
                }
                catch (Exception) { }
                if (!lazy) raw = ReadAll(r);
            }

            var used = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            int rowIdOrdinal = -1;
            rd.mintOrdinals = new int[n];
            for (int i = 0; i < n; i++)
            {
                if (names[i] == JetSql.RowIdCol && rowIdOrdinal < 0) { rowIdOrdinal = i; continue; }
                var m = new ColMeta { Name = names[i] };
                ColInfo ci = null;
                if (baseTable != null && !string.IsNullOrEmpty(bcol[i]) && string.Equals(btab[i], baseTable, StringComparison.OrdinalIgnoreCase))
                    ci = baseCols.FirstOrDefault(c => string.Equals(c.Name, bcol[i], StringComparison.OrdinalIgnoreCase));
                if (ci != null)
                {
                    m.Type = ci.Type; m.Size = ci.Size; m.AutoIncr = ci.AutoIncr; m.Default = ci.Default;
                    m.SourceField = ci.Name; m.SourceTable = baseTable;
                }
                else if (!string.IsNullOrEmpty(decl[i]))
                {
                    m.Type = JetSql.FromDeclared(decl[i], out m.Size);
                    if (!string.IsNullOrEmpty(bcol[i])) m.SourceTable = btab[i];
                }
                else
                {
                    object first = raw.Select(v => v[i]).FirstOrDefault(v => !(v is DBNull) && v != null);
                    m.Type = first == null ? DataTypeEnum.dbText : JetSql.FromValue(first);
                }
                string colName = m.Name;
                for (int k = 1; used.Contains(colName); k++) colName = m.Name + "_" + k;
                used.Add(colName);
                m.DtCol = rd.Table.Columns.Count;
                rd.Table.Columns.Add(colName, JetSql.ClrType(m.Type));
                rd.mintOrdinals[i] = rd.Cols.Count;
                rd.Cols.Add(m);
            }
            if (rowIdOrdinal >= 0)
            {
                rd.RowIdCol = rd.Table.Columns.Count;
                rd.Table.Columns.Add(JetSql.RowIdCol, typeof(long));
                rd.mintOrdinals[rowIdOrdinal] = -1;
            }
            else rd.BaseTable = null;
            if (!lazy) rd.Add(raw);
            return rd;
        }

        /// <summary>Reads the rows of a lazily opened recordset (once).</summary>
        internal void Fill()
        {
            if (mblnFilled) return;
            using (var cmd = Command())
            using (var r = cmd.ExecuteReader()) Add(ReadAll(r));
        }

        private SqliteCommand Command() => mobjArgs != null ? mobjDb.Cmd(mstrSql, mobjArgs) : mobjDb.Cmd(mstrSql, (IList<object>)null);

        private static List<object[]> ReadAll(SqliteDataReader r)
        {
            var raw = new List<object[]>();
            int n = r.FieldCount;
            while (r.Read())
            {
                var vals = new object[n];
                for (int i = 0; i < n; i++) vals[i] = ReadRaw(r, i);
                raw.Add(vals);
            }
            return raw;
        }

        private void Add(List<object[]> raw)
        {
            mblnFilled = true;
            Table.BeginLoadData();
            foreach (var vals in raw)
            {
                var row = Table.NewRow();
                for (int i = 0; i < vals.Length; i++)
                {
                    int c = mintOrdinals[i];
                    if (c < 0) { row[RowIdCol] = Convert.ToInt64(vals[i]); continue; }
                    object v = JetSql.FromStore(vals[i], Cols[c].Type);
                    try { row[Cols[c].DtCol] = v; }
                    catch (Exception) { row[Cols[c].DtCol] = DBNull.Value; }
                }
                Table.Rows.Add(row);
            }
            Table.EndLoadData();
            Table.AcceptChanges();
        }

        internal bool Filled => mblnFilled;

        private static object ReadRaw(SqliteDataReader r, int i)
        {
            if (r.IsDBNull(i)) return DBNull.Value;
            try { return r.GetValue(i); }
            catch (Exception)
            {
                try { return r.GetString(i); }
                catch (Exception)
                {
                    try { return r.GetDouble(i); }
                    catch (Exception) { return DBNull.Value; }
                }
            }
        }
    }

    public class Recordset
    {
        internal readonly Database Db;
        internal readonly RowData Data;
        private List<DataRow> mobjRows;
        internal readonly List<Field> FieldList = new List<Field>();
        private readonly bool mblnUpdatable;
        private readonly short mintType;
        private int mintPos;
        private bool mblnCurDeleted;
        private bool mblnClosed;
        private EditModeEnum menmEdit = EditModeEnum.dbEditNone;
        private object[] mobjBuffer;
        private readonly HashSet<int> mobjSet = new HashSet<int>();

        internal Recordset(Database db, RowData data, List<DataRow> rows, short type, bool updatable, string name)
        {
            Db = db;
            Data = data;
            mobjRows = rows;
            mintType = type;
            mblnUpdatable = updatable && data.BaseTable != null;
            Name = name;
            for (int i = 0; i < data.Cols.Count; i++) FieldList.Add(Field.ForRecordset(this, i));
            mintPos = 0;
        }

        #region Properties
        public string Name { get; }
        public short Type => mintType;
        public bool Updatable => mblnUpdatable;
        public bool NoMatch { get; private set; }
        public string Filter { get; set; } = "";
        public string Sort { get; set; } = "";
        public short EditMode => (short)menmEdit;
        public Fields Fields { get { Check(); return new Fields(this); } }

        /// <summary>Default member: rs("Field") and rs!Field are rs.Fields("Field").</summary>
        public Field this[object Item] => Fields[Item];

        public bool BOF { get { Check(); return RowList.Count == 0 || mintPos < 0; } }
        public bool EOF { get { Check(); return RowList.Count == 0 || mintPos >= RowList.Count; } }
        /// <summary>
        /// Gives the full count at once, reading every row first if the recordset was opened
        /// lazily; in DAO a dynaset or snapshot reports only the records accessed so far until it
        /// reaches the last record.
        /// </summary>
        public int RecordCount { get { Check(); return RowList.Count; } }

        public int AbsolutePosition
        {
            get { Check(); return HasCurrent ? mintPos : -1; }
            set
            {
                Check();
                if (value < 0 || value >= RowList.Count) throw DaoErr.Make(3001, "Invalid argument.");
                Leave();
                mintPos = value;
            }
        }

        /// <summary>The records, read on first use when the recordset was opened lazily.</summary>
        private List<DataRow> RowList
        {
            get
            {
                if (mobjRows == null)
                {
                    Data.Fill();
                    mobjRows = Data.AllRows();
                }
                return mobjRows;
            }
        }

        private bool HasCurrent => !mblnCurDeleted && mintPos >= 0 && mintPos < RowList.Count;
        #endregion

        #region Navigation
        public void MoveFirst()
        {
            Check(); Leave();
            if (RowList.Count == 0) throw DaoErr.NoCurrent();
            mintPos = 0;
        }

        /// <summary>
        /// Options is ignored in this stub, while DAO accepts dbRunAsync in it.
        /// </summary>
        public void MoveLast(object Options = null)
        {
            Check(); Leave();
            if (RowList.Count == 0) throw DaoErr.NoCurrent();
            mintPos = RowList.Count - 1;
        }

        public void MoveNext()
        {
            Check(); Leave();
            if (mblnCurDeleted) { mblnCurDeleted = false; return; }
            if (EOF) throw DaoErr.NoCurrent();
            mintPos++;
        }

        public void MovePrevious()
        {
            Check(); Leave();
            if (mblnCurDeleted) { mblnCurDeleted = false; mintPos--; return; }
            if (BOF) throw DaoErr.NoCurrent();
            mintPos--;
        }

        /// <summary>
        /// StartBookmark is ignored in this stub, so the move always counts from the current
        /// record; DAO counts from the bookmark when one is given.
        /// </summary>
        public void Move(int Rows, object StartBookmark = null)
        {
            Check(); Leave();
            int from = mintPos;
            if (mblnCurDeleted) { from = mintPos - 1; mblnCurDeleted = false; }
            else if (RowList.Count == 0 || (EOF && Rows >= 0) || (BOF && Rows <= 0)) throw DaoErr.NoCurrent();
            int np = from + Rows;
            mintPos = np < 0 ? -1 : (np > RowList.Count ? RowList.Count : np);
        }

        private void Leave()
        {
            menmEdit = EditModeEnum.dbEditNone;
            mobjBuffer = null;
            mobjSet.Clear();
        }
        #endregion

        #region Values
        internal object GetValue(int i)
        {
            Check();
            if (menmEdit != EditModeEnum.dbEditNone) return mobjBuffer[i];
            if (mblnCurDeleted) throw DaoErr.Make(3167, "Record is deleted.");
            if (!HasCurrent) throw DaoErr.NoCurrent();
            var row = RowList[mintPos];
            if (row.RowState == DataRowState.Detached || row.RowState == DataRowState.Deleted) throw DaoErr.Make(3167, "Record is deleted.");
            return row[Data.Cols[i].DtCol];
        }

        internal void SetValue(int i, object value)
        {
            Check();
            if (menmEdit == EditModeEnum.dbEditNone) throw DaoErr.Make(3020, "Update or CancelUpdate without AddNew or Edit.");
            var c = Data.Cols[i];
            if (c.SourceField == null || c.AutoIncr) throw DaoErr.Make(3164, "Field cannot be updated.");
            mobjBuffer[i] = JetSql.Coerce(value, c.Type, c.Size, c.Name);
            mobjSet.Add(i);
        }

        internal void AppendChunk(int i, object value)
        {
            Check();
            if (menmEdit == EditModeEnum.dbEditNone) throw DaoErr.Make(3020, "Update or CancelUpdate without AddNew or Edit.");
            object cur = mobjBuffer[i];
            if (value is byte[] add)
            {
                var old = cur as byte[] ?? new byte[0];
                var all = new byte[old.Length + add.Length];
                Buffer.BlockCopy(old, 0, all, 0, old.Length);
                Buffer.BlockCopy(add, 0, all, old.Length, add.Length);
                SetValue(i, all);
            }
            else SetValue(i, (cur is DBNull ? "" : Convert.ToString(cur)) + Convert.ToString(value));
        }
        #endregion

        #region Editing
        public void AddNew()
        {
            Check();
            if (!mblnUpdatable) throw DaoErr.ReadOnly();
            Leave();
            mobjBuffer = new object[Data.Cols.Count];
            for (int i = 0; i < Data.Cols.Count; i++)
            {
                var c = Data.Cols[i];
                mobjBuffer[i] = c.Type == DataTypeEnum.dbBoolean ? (object)false : DBNull.Value;
                if (c.AutoIncr) mobjBuffer[i] = NextAutoNumber(c.SourceField);
                else if (c.Default != null && c.SourceField != null) mobjBuffer[i] = DefaultOf(c);
            }
            menmEdit = EditModeEnum.dbEditAdd;
        }

        public void Edit()
        {
            Check();
            if (!mblnUpdatable) throw DaoErr.ReadOnly();
            if (!HasCurrent) throw DaoErr.NoCurrent();
            Leave();
            var row = RowList[mintPos];
            if (row.RowState == DataRowState.Detached || row.RowState == DataRowState.Deleted) throw DaoErr.Make(3167, "Record is deleted.");
            mobjBuffer = Data.Cols.Select(c => row[c.DtCol]).ToArray();
            menmEdit = EditModeEnum.dbEditInProgress;
        }

        /// <summary>
        /// UpdateType and Force are ignored in this stub and each change is written at once,
        /// whereas DAO uses them for batch updates and for forcing changes over those of other
        /// users.
        /// </summary>
        public void Update(object UpdateType = null, object Force = null)
        {
            Check();
            if (menmEdit == EditModeEnum.dbEditNone) throw DaoErr.Make(3020, "Update or CancelUpdate without AddNew or Edit.");
            string table = JetSql.Quote(Data.BaseTable);
            try
            {
                if (menmEdit == EditModeEnum.dbEditAdd)
                {
                    var cols = new List<string>();
                    var vals = new List<object>();
                    for (int i = 0; i < Data.Cols.Count; i++)
                    {
                        var c = Data.Cols[i];
                        if (c.SourceField == null || mobjBuffer[i] is DBNull) continue;
                        cols.Add(JetSql.Quote(c.SourceField));
                        vals.Add(mobjBuffer[i]);
                    }
                    string sql = cols.Count == 0 ? "INSERT INTO " + table + " DEFAULT VALUES"
                        : "INSERT INTO " + table + " (" + string.Join(", ", cols) + ") VALUES (" + string.Join(", ", vals.Select((v, k) => "@p" + k)) + ")";
                    Db.Exec(sql, vals.ToArray());
                    long id = Convert.ToInt64(Db.Scalar("SELECT last_insert_rowid()"));
                    if (mobjRows != null)
                    {
                        var row = Data.Table.NewRow();
                        for (int i = 0; i < Data.Cols.Count; i++) row[Data.Cols[i].DtCol] = mobjBuffer[i];
                        row[Data.RowIdCol] = id;
                        Data.Table.Rows.Add(row);
                        row.AcceptChanges();
                        mobjRows.Add(row);
                    }
                }
                else
                {
                    var row = RowList[mintPos];
                    var sets = new List<string>();
                    var vals = new List<object>();
                    foreach (int i in mobjSet.OrderBy(x => x))
                    {
                        sets.Add(JetSql.Quote(Data.Cols[i].SourceField) + " = @p" + vals.Count);
                        vals.Add(mobjBuffer[i]);
                    }
                    if (sets.Count > 0)
                    {
                        vals.Add(row[Data.RowIdCol]);
                        Db.Exec("UPDATE " + table + " SET " + string.Join(", ", sets) + " WHERE _ROWID_ = @p" + (vals.Count - 1), vals.ToArray());
                        foreach (int i in mobjSet) row[Data.Cols[i].DtCol] = mobjBuffer[i];
                        row.AcceptChanges();
                    }
                }
            }
            catch (Exception ex) when (!(ex is System.Runtime.InteropServices.COMException))
            {
                throw DaoErr.FromSqlite(ex, null);
            }
            Leave();
        }

        /// <summary>Deletes the current record; it stays current (deleted) until the next move.</summary>
        public void Delete()
        {
            Check();
            if (!mblnUpdatable) throw DaoErr.ReadOnly();
            if (!HasCurrent) throw DaoErr.NoCurrent();
            Leave();
            var row = RowList[mintPos];
            try { Db.Exec("DELETE FROM " + JetSql.Quote(Data.BaseTable) + " WHERE _ROWID_ = @p0", row[Data.RowIdCol]); }
            catch (Exception ex) when (!(ex is System.Runtime.InteropServices.COMException)) { throw DaoErr.FromSqlite(ex, null); }
            row.Delete();
            if (row.RowState != DataRowState.Detached) row.AcceptChanges();
            RowList.RemoveAt(mintPos);
            mblnCurDeleted = true;
        }

        private object NextAutoNumber(string column)
        {
            string t = Data.BaseTable;
            object seq = Db.Scalar("SELECT seq FROM sqlite_sequence WHERE name = @p0", t);
            object max = Db.Scalar("SELECT MAX(" + JetSql.Quote(column) + ") FROM " + JetSql.Quote(t));
            long a = seq is DBNull || seq == null ? 0 : Convert.ToInt64(seq);
            long b = max is DBNull || max == null ? 0 : Convert.ToInt64(max);
            return (int)(Math.Max(a, b) + 1);
        }

        private static object DefaultOf(ColMeta c)
        {
            string d = c.Default.Trim();
            if (d.Length >= 2 && (d[0] == '\'' || d[0] == '"') && d[d.Length - 1] == d[0]) d = d.Substring(1, d.Length - 2);
            try { return JetSql.Coerce(d, c.Type, 0, c.Name); }
            catch (Exception) { return DBNull.Value; }
        }
        #endregion

        #region Find, Filter, Sort
        /// <summary>
        /// The rows meeting Jet criteria. The criteria run in SQLite like a WHERE clause (same Jet
        /// translation, functions and text comparison), with each row's field values bound.
        /// </summary>
        private List<DataRow> Matching(string criteria, IEnumerable<DataRow> rows)
        {
            var t = JetSql.Lex(criteria);
            var sb = new System.Text.StringBuilder();
            var used = new SortedSet<int>();
            for (int i = 0; i < t.Count; i++)
            {
                var k = t[i];
                int nx = JetSql.NextSig(t, i);
                bool call = nx >= 0 && t[nx].T == "(";
                bool qualifier = nx >= 0 && t[nx].T == "." && k.IsName;
                int col = k.IsName && !call && !qualifier ? Data.Cols.FindIndex(c => string.Equals(c.Name, k.Name, StringComparison.OrdinalIgnoreCase)) : -1;
                if (qualifier && JetSql.NextSig(t, nx) >= 0) { i = nx; continue; } // Table.Field: the field alone
                if (col >= 0)
                {
                    used.Add(col);
                    var ty = Data.Cols[col].Type;
                    bool text = ty == DataTypeEnum.dbText || ty == DataTypeEnum.dbMemo || ty == DataTypeEnum.dbChar;
                    sb.Append(text ? "(@c" + col + " COLLATE NOCASE)" : "@c" + col);
                }
                else sb.Append(k.T);
            }
            string sql = "SELECT CASE WHEN (" + JetSql.Translate(sb.ToString()) + ") THEN 1 ELSE 0 END";
            var result = new List<DataRow>();
            try
            {
                using (var cmd = Db.Cmd(sql, (IList<object>)null))
                {
                    var pars = used.ToDictionary(c => c, c => new SqliteParameter("@c" + c, DBNull.Value));
                    foreach (var p in pars.Values) cmd.Parameters.Add(p);
                    foreach (var row in rows)
                    {
                        if (row.RowState == DataRowState.Detached || row.RowState == DataRowState.Deleted) continue;
                        foreach (var kv in pars) kv.Value.Value = JetSql.ToStore(row[Data.Cols[kv.Key].DtCol]);
                        if (Convert.ToInt64(cmd.ExecuteScalar()) == 1) result.Add(row);
                    }
                }
            }
            catch (Exception ex) when (!(ex is System.Runtime.InteropServices.COMException))
            {
                throw DaoErr.Make(3070, "The database engine does not recognize a field name or expression in '" + criteria + "'. (" + ex.Message + ")");
            }
            return result;
        }

        /// <summary>Orders rows by "Field [ASC|DESC], ..." as Jet does: Nulls first, text without case.</summary>
        private List<DataRow> Sorted(IEnumerable<DataRow> rows, string sort)
        {
            var keys = new List<KeyValuePair<int, bool>>();
            foreach (string part in sort.Split(','))
            {
                string p = part.Trim();
                bool desc = false;
                if (p.EndsWith(" DESC", StringComparison.OrdinalIgnoreCase)) { desc = true; p = p.Substring(0, p.Length - 5).Trim(); }
                else if (p.EndsWith(" ASC", StringComparison.OrdinalIgnoreCase)) p = p.Substring(0, p.Length - 4).Trim();
                p = p.Trim('[', ']');
                if (p.Contains(".")) p = p.Substring(p.LastIndexOf('.') + 1).Trim('[', ']');
                int col = Data.Cols.FindIndex(c => string.Equals(c.Name, p, StringComparison.OrdinalIgnoreCase));
                if (col < 0) throw DaoErr.Make(3070, "The database engine does not recognize '" + p + "' as a valid field name or expression.");
                keys.Add(new KeyValuePair<int, bool>(Data.Cols[col].DtCol, desc));
            }
            var list = rows.ToList();
            var order = list.Select((r, i) => i).ToList();
            order.Sort((x, y) =>
            {
                foreach (var k in keys)
                {
                    int c = CompareValues(list[x][k.Key], list[y][k.Key]);
                    if (c != 0) return k.Value ? -c : c;
                }
                return x.CompareTo(y);
            });
            return order.Select(i => list[i]).ToList();
        }

        private static int CompareValues(object a, object b)
        {
            bool an = a is DBNull, bn = b is DBNull;
            if (an || bn) return an == bn ? 0 : (an ? -1 : 1);
            if (a is string sa && b is string sb) return string.Compare(sa, sb, StringComparison.CurrentCultureIgnoreCase);
            if (a is byte[] || b is byte[]) return 0;
            return Comparer<object>.Default.Compare(a, b);
        }

        private void Find(string criteria, int start, int step)
        {
            Check();
            var m = new HashSet<DataRow>(Matching(criteria, RowList));
            for (int i = start; i >= 0 && i < RowList.Count; i += step)
            {
                if (m.Contains(RowList[i]))
                {
                    Leave();
                    mintPos = i;
                    mblnCurDeleted = false;
                    NoMatch = false;
                    return;
                }
            }
            NoMatch = true;
        }

        public void FindFirst(string Criteria) => Find(Criteria, 0, 1);
        public void FindNext(string Criteria) { Check(); Find(Criteria, mblnCurDeleted ? mintPos : Math.Max(mintPos + 1, 0), 1); }
        public void FindPrevious(string Criteria) { Check(); Find(Criteria, Math.Min(mintPos - 1, RowList.Count - 1), -1); }

        /// <summary>A new recordset over this one's rows with Filter and Sort applied.</summary>
        public Recordset OpenRecordset(object Type = null, object Options = null)
        {
            Check();
            IEnumerable<DataRow> rows = RowList;
            if (!string.IsNullOrEmpty(Filter)) rows = Matching(Filter, rows);
            if (!string.IsNullOrEmpty(Sort)) rows = Sorted(rows, Sort);
            short type = (short)JetSql.Opt(Type, (int)(mintType == (short)RecordsetTypeEnum.dbOpenTable ? RecordsetTypeEnum.dbOpenDynaset : (RecordsetTypeEnum)mintType));
            int opts = JetSql.Opt(Options, 0);
            bool upd = mblnUpdatable && type != (short)RecordsetTypeEnum.dbOpenSnapshot && type != (short)RecordsetTypeEnum.dbOpenForwardOnly
                       && (opts & (int)RecordsetOptionEnum.dbReadOnly) == 0;
            var rs = new Recordset(Db, Data, rows.ToList(), type, upd, Name);
            Db.OpenSets.Add(rs);
            return rs;
        }
        #endregion

        public void Close()
        {
            if (mblnClosed) return;
            Leave();
            mblnClosed = true;
            Db.OpenSets.Remove(this);
        }

        private void Check()
        {
            if (mblnClosed) throw DaoErr.Closed();
        }
    }
}
