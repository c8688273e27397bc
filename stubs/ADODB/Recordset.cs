// Stand-in for the ADODB COM library: Recordset, Fields, Field. A recordset here is client-side
// and in memory (fields appended, then Open without a source, or the result of
// Connection.OpenSchema); its rows live in a System.Data.DataTable, so Sort, Filter and Find run
// as System.Data expressions. Values written to a field go to the current row at once, as ADO
// does for a client cursor; Update ends the edit, CancelUpdate takes it back.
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
        public static COMException NotAllowed() => Make(3219, "Operation is not allowed in this context.");
        public static COMException NotFound() => Make(3265, "Item cannot be found in the collection corresponding to the requested name or ordinal.");
        public static bool IsMissing(object v) => v == null || v is System.Reflection.Missing;
    }

    [ProgId("ADODB.Recordset")]
    public class Recordset
    {
        private readonly DataTable mobjTable = new DataTable();
        private readonly List<DataRow> mobjAll = new List<DataRow>();
        private List<DataRow> mobjView = new List<DataRow>();
        internal readonly List<Field> FieldList = new List<Field>();
        private readonly Fields mobjFields;
        private int mintPos = -1;
        private bool mblnCurDeleted;
        private ObjectStateEnum menmState = ObjectStateEnum.adStateClosed;
        private EditModeEnum menmEdit = EditModeEnum.adEditNone;
        private object[] mobjOriginal;
        private string mstrSort = "";
        private object mobjFilter = 0;

        public Recordset() { mobjFields = new Fields(this); }

        #region Properties
        public CursorLocationEnum CursorLocation { get; set; } = CursorLocationEnum.adUseServer;
        public CursorTypeEnum CursorType { get; set; } = CursorTypeEnum.adOpenForwardOnly;
        public LockTypeEnum LockType { get; set; } = LockTypeEnum.adLockReadOnly;
        public int State => (int)menmState;
        public EditModeEnum EditMode => menmEdit;
        public object Source { get; private set; } = "";
        public Fields Fields => mobjFields;

        /// <summary>Default member: rs("Field") is rs.Fields("Field").</summary>
        public Field this[object Index] => mobjFields[Index];

        public bool BOF { get { CheckOpen(); return mobjView.Count == 0 || mintPos < 0; } }
        public bool EOF { get { CheckOpen(); return mobjView.Count == 0 || mintPos >= mobjView.Count; } }
        public int RecordCount { get { CheckOpen(); return mobjView.Count; } }

        public int AbsolutePosition
        {
            get
            {
                CheckOpen();
                if (mobjView.Count == 0) return (int)PositionEnum.adPosUnknown;
                if (mintPos < 0) return (int)PositionEnum.adPosBOF;
                if (mintPos >= mobjView.Count) return (int)PositionEnum.adPosEOF;
                return mintPos + 1;
            }
            set
            {
                CheckOpen();
                if (value < 1 || value > mobjView.Count) throw AdoErr.Make(3001, "Arguments are of the wrong type, are out of acceptable range, or are in conflict with one another.");
                Leave();
                mintPos = value - 1;
            }
        }

        public object Bookmark
        {
            get { CheckOpen(); if (!HasCurrent) throw AdoErr.NoCurrent(); return mobjView[mintPos]; }
            set
            {
                CheckOpen();
                int i = value is DataRow r ? mobjView.IndexOf(r) : -1;
                if (i < 0) throw AdoErr.Make(3001, "Arguments are of the wrong type, are out of acceptable range, or are in conflict with one another.");
                Leave();
                mintPos = i;
            }
        }

        /// <summary>"Field [ASC|DESC], ..." orders the rows; "" restores the original order.</summary>
        public string Sort
        {
            get => mstrSort;
            set
            {
                CheckOpen();
                mstrSort = value ?? "";
                Rebuild();
            }
        }

        /// <summary>A criteria string ("Field = 'x' AND ...") or adFilterNone.</summary>
        public object Filter
        {
            get => mobjFilter;
            set
            {
                CheckOpen();
                mobjFilter = AdoErr.IsMissing(value) ? 0 : value;
                Rebuild();
            }
        }

        private bool HasCurrent => !mblnCurDeleted && mintPos >= 0 && mintPos < mobjView.Count;
        #endregion

        #region Open / Close
        /// <summary>Opens the recordset on the fields appended so far (a recordset with no source).</summary>
        public void Open(object Source = null, object ActiveConnection = null, CursorTypeEnum CursorType = CursorTypeEnum.adOpenUnspecified,
                         LockTypeEnum LockType = LockTypeEnum.adLockUnspecified, int Options = -1)
        {
            if (menmState == ObjectStateEnum.adStateOpen) throw AdoErr.Make(3705, "Operation is not allowed when the object is open.");
            if (!AdoErr.IsMissing(Source) && !(Source is string s && s == ""))
                throw AdoErr.Make(3709, "The stand-in opens only recordsets without a source (fields appended, then Open).");
            if (FieldList.Count == 0) throw AdoErr.Make(3001, "Arguments are of the wrong type, are out of acceptable range, or are in conflict with one another.");
            if (CursorType != CursorTypeEnum.adOpenUnspecified) this.CursorType = CursorType;
            if (LockType != LockTypeEnum.adLockUnspecified) this.LockType = LockType;
            menmState = ObjectStateEnum.adStateOpen;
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
                mobjAll.Add(row);
            }
            Rebuild();
        }

        public void Close()
        {
            CheckOpen();
            menmState = ObjectStateEnum.adStateClosed;
            mobjTable.Rows.Clear();
            mobjAll.Clear();
            mobjView.Clear();
            mintPos = -1;
            menmEdit = EditModeEnum.adEditNone;
        }

        internal void AppendField(Field f)
        {
            if (menmState == ObjectStateEnum.adStateOpen) throw AdoErr.NotAllowed();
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
            CheckOpen(); Leave();
            if (mobjView.Count == 0) throw AdoErr.NoCurrent();
            mblnCurDeleted = false;
            mintPos = 0;
        }

        public void MoveLast()
        {
            CheckOpen(); Leave();
            if (mobjView.Count == 0) throw AdoErr.NoCurrent();
            mblnCurDeleted = false;
            mintPos = mobjView.Count - 1;
        }

        public void MoveNext()
        {
            CheckOpen(); Leave();
            if (mblnCurDeleted) { mblnCurDeleted = false; return; }
            if (EOF) throw AdoErr.NoCurrent();
            mintPos++;
        }

        public void MovePrevious()
        {
            CheckOpen(); Leave();
            if (mblnCurDeleted) { mblnCurDeleted = false; mintPos--; return; }
            if (BOF) throw AdoErr.NoCurrent();
            mintPos--;
        }

        public void Move(int NumRecords, object Start = null)
        {
            CheckOpen(); Leave();
            int from = mintPos;
            if (!AdoErr.IsMissing(Start))
            {
                if (Start is DataRow r) from = mobjView.IndexOf(r);
                else if (Convert.ToInt32(Start) == (int)BookmarkEnum.adBookmarkFirst) from = 0;
                else if (Convert.ToInt32(Start) == (int)BookmarkEnum.adBookmarkLast) from = mobjView.Count - 1;
            }
            else if (mblnCurDeleted) from = mintPos - 1;
            else if ((EOF && NumRecords > 0) || (BOF && NumRecords < 0) || mobjView.Count == 0) throw AdoErr.NoCurrent();
            mblnCurDeleted = false;
            int np = from + NumRecords;
            mintPos = np < 0 ? -1 : (np > mobjView.Count ? mobjView.Count : np);
        }

        private void Leave()
        {
            menmEdit = EditModeEnum.adEditNone;
            mobjOriginal = null;
        }
        #endregion

        #region Editing
        public void AddNew(object FieldList = null, object Values = null)
        {
            CheckOpen();
            if (LockType == LockTypeEnum.adLockReadOnly) throw AdoErr.Make(3251, "Current Recordset does not support updating. This may be a limitation of the provider, or of the selected locktype.");
            Leave();
            var row = mobjTable.NewRow();
            mobjTable.Rows.Add(row);
            mobjAll.Add(row);
            mobjView.Add(row);
            mintPos = mobjView.Count - 1;
            mblnCurDeleted = false;
            menmEdit = EditModeEnum.adEditAdd;
            if (!AdoErr.IsMissing(FieldList)) Update(FieldList, Values);
        }

        public void Update(object Fields = null, object Values = null)
        {
            CheckOpen();
            if (!AdoErr.IsMissing(Fields))
            {
                if (Fields is Array names && Values is Array vals)
                    for (int i = 0; i < names.Length; i++) this.Fields[names.GetValue(i)].Value = vals.GetValue(i);
                else this.Fields[Fields].Value = Values;
            }
            Leave();
        }

        public void UpdateBatch(AffectEnum AffectRecords = AffectEnum.adAffectAll) => Leave();

        public void CancelUpdate()
        {
            CheckOpen();
            if (menmEdit == EditModeEnum.adEditAdd)
            {
                var row = mobjView[mintPos];
                mobjView.RemoveAt(mintPos);
                mobjAll.Remove(row);
                mobjTable.Rows.Remove(row);
                mintPos = mobjView.Count - 1;
            }
            else if (menmEdit == EditModeEnum.adEditInProgress && mobjOriginal != null)
            {
                var row = mobjView[mintPos];
                for (int i = 0; i < mobjOriginal.Length; i++) row[i] = mobjOriginal[i];
            }
            Leave();
        }

        public void Delete(AffectEnum AffectRecords = AffectEnum.adAffectCurrent)
        {
            CheckOpen();
            if (!HasCurrent) throw AdoErr.NoCurrent();
            Leave();
            var row = mobjView[mintPos];
            mobjView.RemoveAt(mintPos);
            mobjAll.Remove(row);
            mobjTable.Rows.Remove(row);
            mblnCurDeleted = true;
        }

        internal object GetValue(int i)
        {
            CheckOpen();
            if (!HasCurrent) throw AdoErr.NoCurrent();
            return mobjView[mintPos][i];
        }

        internal void SetValue(int i, object value)
        {
            CheckOpen();
            if (!HasCurrent) throw AdoErr.NoCurrent();
            var row = mobjView[mintPos];
            if (menmEdit == EditModeEnum.adEditNone)
            {
                mobjOriginal = row.ItemArray;
                menmEdit = EditModeEnum.adEditInProgress;
            }
            row[i] = FieldList[i].Convert(value);
        }
        #endregion

        #region Sort, Filter, Find
        private void Rebuild()
        {
            Leave();
            IEnumerable<DataRow> rows = mobjAll;
            string filter = mobjFilter is string s ? s : "";
            try
            {
                if (filter != "" || mstrSort != "")
                {
                    var chosen = mobjTable.Select(filter, mstrSort);
                    rows = mstrSort != "" ? chosen : mobjAll.Intersect(chosen);
                }
                mobjView = rows.ToList();
            }
            catch (Exception ex) when (ex is EvaluateException || ex is SyntaxErrorException || ex is IndexOutOfRangeException || ex is InvalidExpressionException)
            {
                throw AdoErr.Make(3001, "Arguments are of the wrong type, are out of acceptable range, or are in conflict with one another. (" + ex.Message + ")");
            }
            mblnCurDeleted = false;
            mintPos = mobjView.Count == 0 ? -1 : 0;
        }

        /// <summary>Moves to the next row meeting a one-field criterion; EOF (or BOF backwards) when none does.</summary>
        public void Find(string Criteria, int SkipRecords = 0, SearchDirectionEnum SearchDirection = SearchDirectionEnum.adSearchForward, object Start = null)
        {
            CheckOpen();
            HashSet<DataRow> match;
            try { match = new HashSet<DataRow>(mobjTable.Select(Criteria)); }
            catch (Exception ex) when (ex is EvaluateException || ex is SyntaxErrorException || ex is InvalidExpressionException)
            {
                throw AdoErr.Make(3001, "Arguments are of the wrong type, are out of acceptable range, or are in conflict with one another. (" + ex.Message + ")");
            }
            int step = SearchDirection == SearchDirectionEnum.adSearchBackward ? -1 : 1;
            int from = mintPos;
            if (!AdoErr.IsMissing(Start))
            {
                if (Start is DataRow r) from = mobjView.IndexOf(r);
                else if (Convert.ToInt32(Start) == (int)BookmarkEnum.adBookmarkFirst) from = 0;
                else if (Convert.ToInt32(Start) == (int)BookmarkEnum.adBookmarkLast) from = mobjView.Count - 1;
            }
            Leave();
            mblnCurDeleted = false;
            for (int i = from + SkipRecords * step; i >= 0 && i < mobjView.Count; i += step)
            {
                if (i < 0) continue;
                if (match.Contains(mobjView[i])) { mintPos = i; return; }
            }
            mintPos = step > 0 ? mobjView.Count : -1;
        }
        #endregion

        private void CheckOpen()
        {
            if (menmState != ObjectStateEnum.adStateOpen) throw AdoErr.Closed();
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
            => mobjRs.AppendField(new Field(mobjRs, Name, Type, DefinedSize, Attrib));

        public void Refresh() { }
        public IEnumerator GetEnumerator() => mobjRs.FieldList.ToArray().GetEnumerator();
    }

    /// <summary>A recordset field. VB reads its Value through IConvertible (CStr(fld), ...).</summary>
    public class Field : IConvertible
    {
        private readonly Recordset mobjRs;
        internal int Index;

        internal Field(Recordset rs, string name, DataTypeEnum type, int size, FieldAttributeEnum attrib)
        {
            mobjRs = rs;
            Name = name;
            Type = type;
            DefinedSize = size;
            Attributes = attrib == FieldAttributeEnum.adFldUnspecified ? (int)(FieldAttributeEnum.adFldUpdatable | FieldAttributeEnum.adFldIsNullable | FieldAttributeEnum.adFldMayBeNull) : (int)attrib;
        }

        public string Name { get; }
        public DataTypeEnum Type { get; }
        public int DefinedSize { get; }
        public int Attributes { get; }
        public byte Precision => 0;
        public byte NumericScale => 0;

        public object Value
        {
            get => mobjRs.GetValue(Index);
            set => mobjRs.SetValue(Index, value);
        }

        public object OriginalValue => Value;
        public object UnderlyingValue => Value;

        public int ActualSize
        {
            get
            {
                object v = Value;
                if (v is DBNull) return 0;
                if (v is string s) return s.Length;
                if (v is byte[] b) return b.Length;
                return DefinedSize;
            }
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

        #region IConvertible (VB reads the Value through it)
        private IConvertible V => Value as IConvertible;
        TypeCode IConvertible.GetTypeCode() => Value is DBNull ? TypeCode.DBNull : (V?.GetTypeCode() ?? TypeCode.Object);
        bool IConvertible.ToBoolean(IFormatProvider p) => V.ToBoolean(p);
        byte IConvertible.ToByte(IFormatProvider p) => V.ToByte(p);
        char IConvertible.ToChar(IFormatProvider p) => V.ToChar(p);
        DateTime IConvertible.ToDateTime(IFormatProvider p) => V.ToDateTime(p);
        decimal IConvertible.ToDecimal(IFormatProvider p) => V.ToDecimal(p);
        double IConvertible.ToDouble(IFormatProvider p) => V.ToDouble(p);
        short IConvertible.ToInt16(IFormatProvider p) => V.ToInt16(p);
        int IConvertible.ToInt32(IFormatProvider p) => V.ToInt32(p);
        long IConvertible.ToInt64(IFormatProvider p) => V.ToInt64(p);
        sbyte IConvertible.ToSByte(IFormatProvider p) => V.ToSByte(p);
        float IConvertible.ToSingle(IFormatProvider p) => V.ToSingle(p);
        string IConvertible.ToString(IFormatProvider p) => V?.ToString(p) ?? "";
        object IConvertible.ToType(Type t, IFormatProvider p) => V.ToType(t, p);
        ushort IConvertible.ToUInt16(IFormatProvider p) => V.ToUInt16(p);
        uint IConvertible.ToUInt32(IFormatProvider p) => V.ToUInt32(p);
        ulong IConvertible.ToUInt64(IFormatProvider p) => V.ToUInt64(p);
        #endregion
    }
}
