// Shared by the stand-ins for the DAO and ADODB COM libraries (compiled into each): a field object
// as VB reads it through its default member. Every IConvertible conversion hands on to the field's
// Value, so CStr(fld), CInt(fld) and fld & "" read the value the way they do with the COM field.
using System;

namespace StandIns
{
    public abstract class ConvertibleValue : IConvertible
    {
        public abstract object Value { get; set; }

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
    }
}
