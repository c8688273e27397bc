// Stand-in for the ADODB COM library: Recordset, Fields, Field. A recordset here is client-side
// and in memory (fields appended, then Open without a source, or the result of
// Connection.OpenSchema); its rows live in a System.Data.DataTable. Values written to a field go
// to the current row at once, as ADO does for a client cursor. Only the members the parts call.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic.CompilerServices;

namespace ADODB
{
    internal static class AdoErr
    {
        public static COMException Make(int number, string message)
        {
            var ex = new COMException(message, unchecked((int)0x800A0000) | number);
            ex.Source = "ADODB.Recordset";
            return ex;
        }

        public static COMException NoCurrent() => Make(3021, "Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.");
        public static COMException Closed() => Make(3704, "Operation is not allowed when the object is closed.");
        public static COMException NotFound() => Make(3265, "Item cannot be found in the collection corresponding to the requested name or ordinal.");
        public static bool IsMissing(object v) => v == null || v is System.Reflection.Missing;
    }

    [ProgId("ADODB.Recordset")]
    public class Recordset
    {
        private readonly DataTable mobjTable = new DataTable();
        private readonly List<DataRow> mobjRows = new List<DataRow>();
        internal readonly List<Field> FieldList = new List<Field>();
        private readonly Fields mobjFields;
        private int mintPos = -1;
        private bool mblnOpen;

        public Recordset() { mobjFields = new Fields(this); }

        #region Properties
        public CursorLocationEnum CursorLocation { get; set; } = CursorLocationEnum.adUseServer;
        public LockTypeEnum LockType { get; set; } = LockTypeEnum.adLockReadOnly;
        public int State => (int)(mblnOpen ? ObjectStateEnum.adStateOpen : ObjectStateEnum.adStateClosed);
        public Fields Fields => mobjFields;

        public bool BOF { get { CheckOpen(); return mobjRows.Count == 0 || mintPos < 0; } }
        public bool EOF { get { CheckOpen(); return mobjRows.Count == 0 || mintPos >= mobjRows.Count; } }
        public int RecordCount { get { CheckOpen(); return mobjRows.Count; } }

        private bool HasCurrent => mintPos >= 0 && mintPos < mobjRows.Count;
        #endregion

        #region Open / Close
        /// <summary>Opens the recordset on the fields appended so far (a recordset with no source).</summary>
        public void Open(object Source = null, object ActiveConnection = null, CursorTypeEnum CursorType = CursorTypeEnum.adOpenUnspecified,
                         LockTypeEnum LockType = LockTypeEnum.adLockUnspecified, int Options = -1)
        {
            if (mblnOpen) throw AdoErr.Make(3705, "Operation is not allowed when the object is open.");
            if (!AdoErr.IsMissing(Source) && !(Source is string s && s == ""))
                throw AdoErr.Make(3709, "The stand-in opens only recordsets without a source (fields appended, then Open).");
            if (FieldList.Count == 0) throw AdoErr.Make(3001, "Arguments are of the wrong type, are out of acceptable range, or are in conflict with one another.");
            if (LockType != LockTypeEnum.adLockUnspecified) this.LockType = LockType;
            mblnOpen = true;
            mintPos = -1;
        }

        internal void OpenWith(IEnumerable<object[]> rows)
        {
            Open();
            foreach (var vals in rows)
            {
                var row = mobjTable.NewRow();
                for (int i = 0; i < vals.Length && i < FieldList.Count; i++) row[i] = FieldList[i].Convert(vals[i]);
                mobjTable.Rows.Add(row);
                mobjRows.Add(row);
            }
            mintPos = mobjRows.Count == 0 ? -1 : 0;
        }

        public void Close()
        {
            CheckOpen();
            mblnOpen = false;
            mobjTable.Rows.Clear();
            mobjRows.Clear();
            mintPos = -1;
        }

        internal void AppendField(Field f)
        {
            if (mblnOpen) throw AdoErr.Make(3219, "Operation is not allowed in this context.");
            if (FieldList.Any(x => string.Equals(x.Name, f.Name, StringComparison.OrdinalIgnoreCase)))
                throw AdoErr.Make(3367, "Object is already in collection. Cannot append.");
            f.Index = FieldList.Count;
            mobjTable.Columns.Add(f.Name, f.ClrType);
            FieldList.Add(f);
        }
        #endregion

        #region Navigation
        public void MoveFirst()
        {
            CheckOpen();
            if (mobjRows.Count == 0) throw AdoErr.NoCurrent();
            mintPos = 0;
        }

        public void MoveLast()
        {
            CheckOpen();
            if (mobjRows.Count == 0) throw AdoErr.NoCurrent();
            mintPos = mobjRows.Count - 1;
        }

        public void MoveNext()
        {
            CheckOpen();
            if (EOF) throw AdoErr.NoCurrent();
            mintPos++;
        }

        public void Move(int NumRecords)
        {
            CheckOpen();
            if ((EOF && NumRecords > 0) || (BOF && NumRecords < 0) || mobjRows.Count == 0) throw AdoErr.NoCurrent();
            int np = mintPos + NumRecords;
            mintPos = np < 0 ? -1 : (np > mobjRows.Count ? mobjRows.Count : np);
        }
        #endregion

        #region Editing
        /// <summary>Adds an empty row and makes it the current one; values written to its fields go to it at once.</summary>
        public void AddNew(object FieldList = null, object Values = null)
        {
            CheckOpen();
            var row = mobjTable.NewRow();
            mobjTable.Rows.Add(row);
            mobjRows.Add(row);
            mintPos = mobjRows.Count - 1;
        }

        /// <summary>Values are written to the current row as they are set, so there is nothing left to save.</summary>
        public void Update(object Fields = null, object Values = null) => CheckOpen();

        internal object GetValue(int i)
        {
            CheckOpen();
            if (!HasCurrent) throw AdoErr.NoCurrent();
            return mobjRows[mintPos][i];
        }

        internal void SetValue(int i, object value)
        {
            CheckOpen();
            if (!HasCurrent) throw AdoErr.NoCurrent();
            mobjRows[mintPos][i] = FieldList[i].Convert(value);
        }
        #endregion

        private void CheckOpen()
        {
            if (!mblnOpen) throw AdoErr.Closed();
        }
    }

    public class Fields : IEnumerable
    {
        private readonly Recordset mobjRs;
        internal Fields(Recordset rs) { mobjRs = rs; }

        public int Count => mobjRs.FieldList.Count;

        public Field this[object Index]
        {
            get
            {
                var list = mobjRs.FieldList;
                if (Index is string s)
                {
                    var f = list.FirstOrDefault(x => string.Equals(x.Name, s, StringComparison.OrdinalIgnoreCase));
                    if (f == null) throw AdoErr.NotFound();
                    return f;
                }
                int i;
                try { i = Convert.ToInt32(Index); } catch (Exception) { throw AdoErr.NotFound(); }
                if (i < 0 || i >= list.Count) throw AdoErr.NotFound();
                return list[i];
            }
        }

        public void Append(string Name, DataTypeEnum Type, int DefinedSize = 0, FieldAttributeEnum Attrib = FieldAttributeEnum.adFldUnspecified, object FieldValue = null)
            => mobjRs.AppendField(new Field(mobjRs, Name, Type));

        public IEnumerator GetEnumerator() => mobjRs.FieldList.ToArray().GetEnumerator();
    }

    /// <summary>A recordset field. VB reads its Value through IConvertible (CStr(fld), ...).</summary>
    public class Field : StandIns.ConvertibleValue
    {
        private readonly Recordset mobjRs;
        internal int Index;

        internal Field(Recordset rs, string name, DataTypeEnum type)
        {
            mobjRs = rs;
            Name = name;
            Type = type;
        }

        public string Name { get; }
        public DataTypeEnum Type { get; }

        public override object Value
        {
            get => mobjRs.GetValue(Index);
            set => mobjRs.SetValue(Index, value);
        }

        internal Type ClrType
        {
            get
            {
                switch (Type)
                {
                    case DataTypeEnum.adBoolean: return typeof(bool);
                    case DataTypeEnum.adTinyInt: case DataTypeEnum.adUnsignedTinyInt: return typeof(byte);
                    case DataTypeEnum.adSmallInt: return typeof(short);
                    case DataTypeEnum.adInteger: case DataTypeEnum.adUnsignedSmallInt: return typeof(int);
                    case DataTypeEnum.adBigInt: case DataTypeEnum.adUnsignedInt: case DataTypeEnum.adUnsignedBigInt: return typeof(long);
                    case DataTypeEnum.adSingle: return typeof(float);
                    case DataTypeEnum.adDouble: return typeof(double);
                    case DataTypeEnum.adCurrency: case DataTypeEnum.adDecimal: case DataTypeEnum.adNumeric: return typeof(decimal);
                    case DataTypeEnum.adDate: case DataTypeEnum.adDBDate: case DataTypeEnum.adDBTime: case DataTypeEnum.adDBTimeStamp: return typeof(DateTime);
                    case DataTypeEnum.adBinary: case DataTypeEnum.adVarBinary: case DataTypeEnum.adLongVarBinary: return typeof(byte[]);
                    case DataTypeEnum.adVariant: return typeof(object);
                    default: return typeof(string);
                }
            }
        }

        /// <summary>A value as the field's type holds it, converted the VB way.</summary>
        internal object Convert(object v)
        {
            if (v == null || v is DBNull || v is System.Reflection.Missing) return DBNull.Value;
            try
            {
                switch (System.Type.GetTypeCode(ClrType))
                {
                    case TypeCode.Boolean: return Conversions.ToBoolean(v);
                    case TypeCode.Byte: return Conversions.ToByte(v);
                    case TypeCode.Int16: return Conversions.ToShort(v);
                    case TypeCode.Int32: return Conversions.ToInteger(v);
                    case TypeCode.Int64: return Conversions.ToLong(v);
                    case TypeCode.Single: return Conversions.ToSingle(v);
                    case TypeCode.Double: return Conversions.ToDouble(v);
                    case TypeCode.Decimal: return Conversions.ToDecimal(v);
                    case TypeCode.DateTime: return Conversions.ToDate(v);
                    case TypeCode.String: return Conversions.ToString(v);
                    default: return v;
                }
            }
            catch (Exception)
            {
                throw AdoErr.Make(3421, "Application uses a value of the wrong type for the current operation.");
            }
        }

        public override string ToString() => System.Convert.ToString(Value, CultureInfo.CurrentCulture);
    }
}
