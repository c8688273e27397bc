// Stand-in for the DAO COM library: TableDef(s), Field(s), Property/Properties. A TableDef
// appended to a database is a real SQLite table; fields appended to it become columns.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace DAO
{
    public class TableDefs : IEnumerable
    {
        private readonly Database mobjDb;
        internal TableDefs(Database db) { mobjDb = db; }

        private List<TableDef> Items() => mobjDb.TableNames().Select(n => new TableDef(mobjDb, n)).ToList();

        public int Count => mobjDb.TableNames().Count;
        public TableDef this[object Item] => Collections.Find(Items(), Item, t => t.Name);

        /// <summary>Creates the table with the TableDef's fields (CREATE TABLE).</summary>
        public void Append(object Object)
        {
            mobjDb.Check();
            var tdf = (TableDef)Object;
            if (tdf.Db != null) throw DaoErr.Make(3367, "Cannot append. An object with that name already exists in the collection.");
            if (string.IsNullOrEmpty(tdf.Name)) throw DaoErr.Make(3125, "'' isn't a valid name.");
            if (tdf.PendingFields.Count == 0) throw DaoErr.Make(3264, "No field defined--cannot append TableDef or Index.");
            if (mobjDb.ObjectType(tdf.Name, out _) != null) throw DaoErr.Make(3010, "Table '" + tdf.Name + "' already exists.");
            if (mobjDb.IsReadOnly) throw DaoErr.ReadOnly();
            var cols = new List<string>();
            bool auto = false;
            foreach (var f in tdf.PendingFields)
            {
                bool isAuto = !auto && (f.Attributes & (int)FieldAttributeEnum.dbAutoIncrField) != 0;
                auto |= isAuto;
                cols.Add(JetSql.Quote(f.Name) + " " + (isAuto ? "INTEGER PRIMARY KEY AUTOINCREMENT" : JetSql.DeclaredType((DataTypeEnum)f.Type, f.Size)));
            }
            try
            {
                mobjDb.Exec("CREATE TABLE " + JetSql.Quote(tdf.Name) + " (" + string.Join(", ", cols) + ")");
            }
            catch (Exception ex) when (!(ex is System.Runtime.InteropServices.COMException))
            {
                throw DaoErr.FromSqlite(ex, null);
            }
            var pending = tdf.PendingFields.ToList();
            tdf.Attach(mobjDb);
            foreach (var f in pending) f.Attach(mobjDb, tdf.Name);
            tdf.FlushProperties();
        }

        public void Delete(string Name)
        {
            mobjDb.Check();
            if (mobjDb.ObjectType(Name, out string real) != "table") throw DaoErr.NotFound();
            try { mobjDb.Exec("DROP TABLE " + JetSql.Quote(real)); }
            catch (Exception ex) when (!(ex is System.Runtime.InteropServices.COMException)) { throw DaoErr.FromSqlite(ex, null); }
            mobjDb.DeleteMeta("t:" + real, null);
        }

        /// <summary>
        /// Refresh does nothing in this stub, unlike DAO, where it re-reads the collection from the
        /// database; here Count, the indexer and enumeration already ask the database for the table
        /// list on every call.
        /// </summary>
        public void Refresh() { }
        public IEnumerator GetEnumerator() => Items().GetEnumerator();
    }

    public class TableDef
    {
        internal Database Db;
        internal readonly List<Field> PendingFields = new List<Field>();
        private string mstrName = "";
        private readonly List<Property> mobjPendingProps = new List<Property>();

        public TableDef() { }

        internal TableDef(Database db, string name)
        {
            Db = db;
            mstrName = name;
        }

        internal void Attach(Database db)
        {
            Db = db;
            PendingFields.Clear();
        }

        internal string MetaKey => "t:" + mstrName;

        /// <summary>Renames the table when it is in a database.</summary>
        public string Name
        {
            get => mstrName;
            set
            {
                if (Db != null && !string.Equals(value, mstrName, StringComparison.Ordinal))
                {
                    Db.Check();
                    try { Db.Exec("ALTER TABLE " + JetSql.Quote(mstrName) + " RENAME TO " + JetSql.Quote(value)); }
                    catch (Exception ex) when (!(ex is System.Runtime.InteropServices.COMException)) { throw DaoErr.FromSqlite(ex, null); }
                    Db.RenameMeta("t:" + mstrName, "t:" + value);
                }
                mstrName = value;
            }
        }

        public int Attributes { get; set; }
        /// <summary>
        /// Connect is only stored here. In DAO, a non-empty Connect string on a TableDef makes it a
        /// linked table, and this stub never sets that up.
        /// </summary>
        public string Connect { get; set; } = "";
        public bool Updatable => Db == null || !Db.IsReadOnly;

        public int RecordCount
        {
            get
            {
                if (Db == null) return 0;
                return Convert.ToInt32(Db.Scalar("SELECT count(*) FROM " + JetSql.Quote(mstrName)));
            }
        }

        public Fields Fields => new Fields(this);

        public Properties Properties => Db != null ? new Properties(Db, MetaKey) : new Properties(mobjPendingProps);

        public Field CreateField(object Name = null, object Type = null, object Size = null)
        {
            var f = new Field();
            if (!JetSql.IsMissing(Name)) f.Name = Name.ToString();
            if (!JetSql.IsMissing(Type)) f.Type = (short)JetSql.Opt(Type, (int)DataTypeEnum.dbText);
            if (!JetSql.IsMissing(Size)) f.Size = JetSql.Opt(Size, 0);
            return f;
        }

        /// <summary>
        /// The DDL argument is ignored in this stub. In DAO it makes the property a DDL object,
        /// which users can't change or delete without permission to write the design.
        /// </summary>
        public Property CreateProperty(object Name = null, object Type = null, object Value = null, object DDL = null)
            => new Property(JetSql.IsMissing(Name) ? "" : Name.ToString(), (short)JetSql.Opt(Type, (int)DataTypeEnum.dbText), Value);

        public Recordset OpenRecordset(object Type = null, object Options = null)
        {
            if (Db == null) throw DaoErr.Make(3219, "Invalid operation.");
            return Db.OpenRecordset(mstrName, Type, Options);
        }

        internal void FlushProperties()
        {
            foreach (var p in mobjPendingProps) Db.SetMeta(MetaKey, p.Name, Property.Encode(p.Value));
            mobjPendingProps.Clear();
        }

        /// <summary>Adds a column to the table in the database (ALTER TABLE ... ADD COLUMN).</summary>
        internal void AddColumn(Field f)
        {
            Db.Check();
            if (Db.IsReadOnly) throw DaoErr.ReadOnly();
            var cols = Db.Columns(mstrName);
            if (cols.Any(c => string.Equals(c.Name, f.Name, StringComparison.OrdinalIgnoreCase)))
                throw DaoErr.Make(3191, "Cannot define field '" + f.Name + "' more than once.");
            try
            {
                if ((f.Attributes & (int)FieldAttributeEnum.dbAutoIncrField) != 0 && !cols.Any(c => c.AutoIncr))
                    Rebuild(cols, f);
                else
                    Db.Exec("ALTER TABLE " + JetSql.Quote(mstrName) + " ADD COLUMN " + JetSql.Quote(f.Name) + " " + JetSql.DeclaredType((DataTypeEnum)f.Type, f.Size));
            }
            catch (Exception ex) when (!(ex is System.Runtime.InteropServices.COMException))
            {
                throw DaoErr.FromSqlite(ex, null);
            }
        }

        /// <summary>An AutoNumber column can only be the key of a new table: the table is rebuilt with it first.</summary>
        private void Rebuild(List<ColInfo> cols, Field auto)
        {
            string tmp = "__dao_tmp_" + JetSql.Safe(mstrName);
            var defs = new List<string> { JetSql.Quote(auto.Name) + " INTEGER PRIMARY KEY AUTOINCREMENT" };
            foreach (var c in cols)
                defs.Add(JetSql.Quote(c.Name) + " " + JetSql.DeclaredType(c.Type, c.Size));
            string list = string.Join(", ", cols.Select(c => JetSql.Quote(c.Name)));
            Db.Exec("BEGIN");
            try
            {
                Db.Exec("CREATE TABLE " + JetSql.Quote(tmp) + " (" + string.Join(", ", defs) + ")");
                if (cols.Count > 0)
                    Db.Exec("INSERT INTO " + JetSql.Quote(tmp) + " (" + list + ") SELECT " + list + " FROM " + JetSql.Quote(mstrName) + " ORDER BY _ROWID_");
                Db.Exec("DROP TABLE " + JetSql.Quote(mstrName));
                Db.Exec("ALTER TABLE " + JetSql.Quote(tmp) + " RENAME TO " + JetSql.Quote(mstrName));
                Db.Exec("COMMIT");
            }
            catch
            {
                Db.Exec("ROLLBACK");
                throw;
            }
        }
    }

    public class Fields : IEnumerable
    {
        private readonly TableDef mobjTable;
        private readonly Recordset mobjRecordset;

        internal Fields(TableDef table) { mobjTable = table; }
        internal Fields(Recordset rs) { mobjRecordset = rs; }

        private IList<Field> Items()
        {
            if (mobjRecordset != null) return mobjRecordset.FieldList;
            if (mobjTable.Db == null) return mobjTable.PendingFields;
            return mobjTable.Db.Columns(mobjTable.Name).Select((c, i) => Field.ForColumn(mobjTable.Db, mobjTable.Name, c, i)).ToList();
        }

        public int Count => Items().Count;
        public Field this[object Item] => Collections.Find(Items(), Item, f => f.Name);

        public void Append(object Object)
        {
            var f = (Field)Object;
            if (mobjRecordset != null) throw DaoErr.Make(3219, "Invalid operation.");
            if (string.IsNullOrEmpty(f.Name)) throw DaoErr.Make(3125, "'' isn't a valid name.");
            if (mobjTable.Db == null)
            {
                if (mobjTable.PendingFields.Any(x => string.Equals(x.Name, f.Name, StringComparison.OrdinalIgnoreCase)))
                    throw DaoErr.Make(3191, "Cannot define field '" + f.Name + "' more than once.");
                mobjTable.PendingFields.Add(f);
                return;
            }
            mobjTable.AddColumn(f);
            f.Attach(mobjTable.Db, mobjTable.Name);
        }

        public void Delete(string Name)
        {
            if (mobjRecordset != null) throw DaoErr.Make(3219, "Invalid operation.");
            if (mobjTable.Db == null)
            {
                var f = mobjTable.PendingFields.FirstOrDefault(x => string.Equals(x.Name, Name, StringComparison.OrdinalIgnoreCase));
                if (f == null) throw DaoErr.NotFound();
                mobjTable.PendingFields.Remove(f);
                return;
            }
            _ = this[Name];
            try { mobjTable.Db.Exec("ALTER TABLE " + JetSql.Quote(mobjTable.Name) + " DROP COLUMN " + JetSql.Quote(Name)); }
            catch (Exception ex) when (!(ex is System.Runtime.InteropServices.COMException)) { throw DaoErr.FromSqlite(ex, "ALTER"); }
            mobjTable.Db.DeleteMeta("t:" + mobjTable.Name + "." + Name, null);
        }

        /// <summary>
        /// Refresh does nothing in this stub, unlike DAO, where it re-reads the fields; here
        /// Items() builds the list again on each call.
        /// </summary>
        public void Refresh() { }
        public IEnumerator GetEnumerator() => Items().ToArray().GetEnumerator();
    }

    /// <summary>
    /// A field: new (from CreateField / New Field), a column of a table in a database, or a column
    /// of a recordset, whose Value is the current record's. Reads of the Value convert like VB
    /// default-member access (CStr(fld), fld &amp; "", ...) through IConvertible.
    /// </summary>
    public class Field : StandIns.ConvertibleValue
    {
        private string mstrName = "";
        private short mintType = (short)DataTypeEnum.dbText;
        private int mintSize;
        private int mintAttributes;
        private bool mblnAllowZeroLength;
        private bool mblnRequired;
        private object mobjDefault = "";
        private readonly List<Property> mobjPendingProps = new List<Property>();
        private Database mobjDb;
        private string mstrTable;
        internal Recordset Rs;
        internal int Index;

        public Field() { }

        internal static Field ForColumn(Database db, string table, ColInfo c, int ordinal)
        {
            var f = new Field
            {
                mstrName = c.Name,
                mintType = (short)c.Type,
                mintSize = JetSql.FixedSize(c.Type, c.Size),
                mintAttributes = c.AutoIncr ? (int)FieldAttributeEnum.dbAutoIncrField | (int)FieldAttributeEnum.dbFixedField
                                 : (c.Type == DataTypeEnum.dbText || c.Type == DataTypeEnum.dbMemo ? (int)FieldAttributeEnum.dbVariableField : (int)FieldAttributeEnum.dbFixedField),
                mblnRequired = c.NotNull && c.Type != DataTypeEnum.dbBoolean,
                mobjDefault = c.Default ?? "",
                mobjDb = db,
                mstrTable = table
            };
            foreach (var kv in db.MetaFor(f.MetaKey))
            {
                if (string.Equals(kv.Key, "AllowZeroLength", StringComparison.OrdinalIgnoreCase)) f.mblnAllowZeroLength = kv.Value == "True";
                else if (string.Equals(kv.Key, "Required", StringComparison.OrdinalIgnoreCase)) f.mblnRequired = kv.Value == "True";
            }
            return f;
        }

        internal static Field ForRecordset(Recordset rs, int index)
        {
            var c = rs.Data.Cols[index];
            return new Field
            {
                mstrName = c.Name,
                mintType = (short)c.Type,
                mintSize = JetSql.FixedSize(c.Type, c.Size),
                mintAttributes = c.AutoIncr ? (int)FieldAttributeEnum.dbAutoIncrField | (int)FieldAttributeEnum.dbFixedField
                                 : (c.SourceField != null ? (int)FieldAttributeEnum.dbUpdatableField : 0),
                Rs = rs,
                Index = index
            };
        }

        internal void Attach(Database db, string table)
        {
            mobjDb = db;
            mstrTable = table;
            if (mblnAllowZeroLength) db.SetMeta(MetaKey, "AllowZeroLength", "True");
            foreach (var p in mobjPendingProps) db.SetMeta(MetaKey, p.Name, Property.Encode(p.Value));
            mobjPendingProps.Clear();
        }

        private string MetaKey => "t:" + mstrTable + "." + mstrName;

        public string Name
        {
            get => mstrName;
            set
            {
                if (Rs != null) throw DaoErr.Make(3219, "Invalid operation.");
                if (mobjDb != null && !string.Equals(value, mstrName, StringComparison.Ordinal))
                {
                    try { mobjDb.Exec("ALTER TABLE " + JetSql.Quote(mstrTable) + " RENAME COLUMN " + JetSql.Quote(mstrName) + " TO " + JetSql.Quote(value)); }
                    catch (Exception ex) when (!(ex is System.Runtime.InteropServices.COMException)) { throw DaoErr.FromSqlite(ex, null); }
                    mobjDb.RenameMeta(MetaKey, "t:" + mstrTable + "." + value);
                }
                mstrName = value;
            }
        }

        public short Type
        {
            get => mintType;
            set { CheckDetached(); mintType = value; }
        }

        public int Size
        {
            get => mintSize != 0 || mobjDb != null || Rs != null ? mintSize : JetSql.FixedSize((DataTypeEnum)mintType, 0);
            set { CheckDetached(); mintSize = value; }
        }

        public int Attributes
        {
            get => mintAttributes;
            set { CheckDetached(); mintAttributes = value; }
        }

        public bool AllowZeroLength
        {
            get => mblnAllowZeroLength;
            set
            {
                mblnAllowZeroLength = value;
                if (mobjDb != null) mobjDb.SetMeta(MetaKey, "AllowZeroLength", value ? "True" : "False");
            }
        }

        public bool Required
        {
            get => mblnRequired;
            set
            {
                mblnRequired = value;
                if (mobjDb != null) mobjDb.SetMeta(MetaKey, "Required", value ? "True" : "False");
            }
        }

        public object DefaultValue
        {
            get => mobjDefault;
            // The default is kept only on this object. It is not written into CREATE TABLE or ADD
            // COLUMN and not saved, unlike DAO, where an appended field's DefaultValue becomes
            // part of the table design.
            set => mobjDefault = value;
        }

        public string SourceTable => Rs != null ? Rs.Data.Cols[Index].SourceTable ?? "" : mstrTable ?? "";

        /// <summary>True when a value may be written through this field now.</summary>
        public bool DataUpdatable
        {
            get
            {
                if (Rs == null) return mobjDb == null || !mobjDb.IsReadOnly;
                var c = Rs.Data.Cols[Index];
                return Rs.Updatable && c.SourceField != null && !c.AutoIncr;
            }
        }

        public override object Value
        {
            get
            {
                if (Rs == null) throw DaoErr.Make(3219, "Invalid operation.");
                return Rs.GetValue(Index);
            }
            set
            {
                if (Rs == null) throw DaoErr.Make(3219, "Invalid operation.");
                Rs.SetValue(Index, value);
            }
        }

        public Properties Properties => mobjDb != null ? new Properties(mobjDb, MetaKey) : new Properties(mobjPendingProps);

        /// <summary>
        /// As on TableDef, the DDL argument is ignored here, though DAO uses it to protect the
        /// property from change by users without design permission.
        /// </summary>
        public Property CreateProperty(object Name = null, object Type = null, object Value = null, object DDL = null)
            => new Property(JetSql.IsMissing(Name) ? "" : Name.ToString(), (short)JetSql.Opt(Type, (int)DataTypeEnum.dbText), Value);

        /// <summary>Length of a Memo/Long Binary value of the current record (bytes, or characters for text).</summary>
        public int FieldSize()
        {
            object v = Value;
            if (v is byte[] b) return b.Length;
            if (v is string s) return s.Length;
            return 0;
        }

        public object GetChunk(int Offset, int Bytes)
        {
            object v = Value;
            if (v is DBNull) return DBNull.Value;
            if (v is string s)
            {
                if (Offset >= s.Length) return "";
                return s.Substring(Offset, Math.Min(Bytes, s.Length - Offset));
            }
            var b = (byte[])v;
            int n = Math.Max(0, Math.Min(Bytes, b.Length - Offset));
            var r = new byte[n];
            if (n > 0) Array.Copy(b, Offset, r, 0, n);
            return r;
        }

        public void AppendChunk(object Val)
        {
            if (Rs == null) throw DaoErr.Make(3219, "Invalid operation.");
            Rs.AppendChunk(Index, Val);
        }

        private void CheckDetached()
        {
            if (mobjDb != null || Rs != null) throw DaoErr.Make(3219, "Invalid operation.");
        }

        public override string ToString() => Rs != null ? Convert.ToString(Value, CultureInfo.CurrentCulture) : mstrName;
    }

    public class Property
    {
        private object mobjValue;
        internal Database Db;
        internal string Owner;

        internal Property(string name, short type, object value)
        {
            Name = name;
            Type = type;
            mobjValue = value;
        }

        public string Name { get; set; }
        public short Type { get; set; }
        /// <summary>
        /// Inherited is fixed at false in this stub, unlike DAO, which returns true for a property
        /// that comes from an underlying object.
        /// </summary>
        public bool Inherited => false;

        public object Value
        {
            get => mobjValue;
            set
            {
                mobjValue = value;
                if (Db != null) Db.SetMeta(Owner, Name, Encode(value));
            }
        }

        internal static string Encode(object v) => JetSql.IsMissing(v) ? null : Convert.ToString(v, CultureInfo.InvariantCulture);
    }

    /// <summary>User-defined properties (e.g. a field's Description), kept in __dao_meta.</summary>
    public class Properties : IEnumerable
    {
        private readonly Database mobjDb;
        private readonly string mstrOwner;
        private readonly List<Property> mobjPending;

        internal Properties(Database db, string owner) { mobjDb = db; mstrOwner = owner; }
        internal Properties(List<Property> pending) { mobjPending = pending; }

        /// <summary>
        /// Only user-defined properties are listed here, and PWD, AllowZeroLength and Required are
        /// left out. DAO's Properties collection also holds each object's built-in properties, such
        /// as Name and Type.
        /// </summary>
        private List<Property> Items()
        {
            if (mobjPending != null) return mobjPending;
            return mobjDb.MetaFor(mstrOwner)
                .Where(kv => kv.Key != "PWD" && kv.Key != "AllowZeroLength" && kv.Key != "Required")
                .Select(kv => new Property(kv.Key, (short)DataTypeEnum.dbText, kv.Value) { Db = mobjDb, Owner = mstrOwner }).ToList();
        }

        public int Count => Items().Count;
        public Property this[object Item] => Find(Item);

        private Property Find(object item)
        {
            try { return Collections.Find(Items(), item, p => p.Name); }
            catch (System.Runtime.InteropServices.COMException) { throw DaoErr.Make(3270, "Property not found."); }
        }

        public void Append(object Object)
        {
            var p = (Property)Object;
            if (Items().Any(x => string.Equals(x.Name, p.Name, StringComparison.OrdinalIgnoreCase)))
                throw DaoErr.Make(3367, "Cannot append. An object with that name already exists in the collection.");
            if (mobjPending != null) { mobjPending.Add(p); return; }
            p.Db = mobjDb;
            p.Owner = mstrOwner;
            mobjDb.SetMeta(mstrOwner, p.Name, Property.Encode(p.Value));
        }

        public void Delete(string Name)
        {
            Find(Name);
            if (mobjPending != null) mobjPending.RemoveAll(p => string.Equals(p.Name, Name, StringComparison.OrdinalIgnoreCase));
            else mobjDb.DeleteMeta(mstrOwner, Name);
        }

        /// <summary>
        /// Refresh does nothing in this stub, unlike DAO, where it re-reads the collection; here
        /// Items() reads the stored properties again on each call.
        /// </summary>
        public void Refresh() { }
        public IEnumerator GetEnumerator() => Items().GetEnumerator();
    }
}
