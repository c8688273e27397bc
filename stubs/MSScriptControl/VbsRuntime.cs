// Stand-in for the MSScriptControl COM library: the VBScript operators and built-in functions
// that translated expressions call, handed on to the VB runtime (Microsoft.VisualBasic), whose
// conversions and operators follow VBScript's.
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace MSScriptControl
{
    /// <summary>
    /// Maps VBScript operators and built-in functions onto the Microsoft.VisualBasic runtime for
    /// translated expressions, passing every value as object. VBScript Empty is carried as null and
    /// Null as DBNull.Value, as Op_Empty and Op_Null return. Most members convert their arguments
    /// with Conversions and hand them straight on; the few with their own logic check for Empty or
    /// Null before calling into the runtime.
    /// </summary>
    public static class VbsRuntime
    {
        #region Operators
        public static object Op_Empty() => null;
        public static object Op_Null() => DBNull.Value;
        public static object Op_Add(object a, object b) => Operators.AddObject(a, b);
        public static object Op_Sub(object a, object b) => Operators.SubtractObject(a, b);
        public static object Op_Mul(object a, object b) => Operators.MultiplyObject(a, b);
        public static object Op_Div(object a, object b)
        {
            if (b == null || (!(b is DBNull) && Conversions.ToDouble(b) == 0)) throw new DivideByZeroException();
            return Operators.DivideObject(a, b);
        }
        public static object Op_IntDiv(object a, object b) => Operators.IntDivideObject(a, b);
        public static object Op_Mod(object a, object b) => Operators.ModObject(a, b);
        public static object Op_Pow(object a, object b) => Operators.ExponentObject(a, b);
        public static object Op_Neg(object a) => Operators.NegateObject(a);
        public static object Op_Cat(object a, object b) => (a is DBNull && b is DBNull) ? DBNull.Value : (object)(Str(a) + Str(b));
        public static object Op_Eq(object a, object b) => Operators.CompareObjectEqual(a, b, false);
        public static object Op_Ne(object a, object b) => Operators.CompareObjectNotEqual(a, b, false);
        public static object Op_Lt(object a, object b) => Operators.CompareObjectLess(a, b, false);
        public static object Op_Gt(object a, object b) => Operators.CompareObjectGreater(a, b, false);
        public static object Op_Le(object a, object b) => Operators.CompareObjectLessEqual(a, b, false);
        public static object Op_Ge(object a, object b) => Operators.CompareObjectGreaterEqual(a, b, false);
        public static object Op_Is(object a, object b) => ReferenceEquals(a, b);
        public static object Op_Not(object a) => Operators.NotObject(a);
        public static object Op_And(object a, object b) => Operators.AndObject(a, b);
        public static object Op_Or(object a, object b) => Operators.OrObject(a, b);
        public static object Op_Xor(object a, object b) => Operators.XorObject(a, b);
        public static object Op_Eqv(object a, object b) => Operators.NotObject(Operators.XorObject(a, b));
        public static object Op_Imp(object a, object b) => Operators.OrObject(Operators.NotObject(a), b);

        public static object Op_Get(object o, string member) => NewLateBinding.LateGet(o, null, member, new object[0], null, null, null);
        public static object Op_Call(object o, string member) => NewLateBinding.LateGet(o, null, member, new object[0], null, null, null);
        public static object Op_Call(object o, string member, object a) => NewLateBinding.LateGet(o, null, member, new[] { a }, null, null, null);
        public static object Op_Call(object o, string member, object a, object b) => NewLateBinding.LateGet(o, null, member, new[] { a, b }, null, null, null);
        public static object Op_Call(object o, string member, object a, object b, object c) => NewLateBinding.LateGet(o, null, member, new[] { a, b, c }, null, null, null);
        public static object Op_Call(object o, string member, object a, object b, object c, object d) => NewLateBinding.LateGet(o, null, member, new[] { a, b, c, d }, null, null, null);
        public static object Op_Call(object o, string member, object a, object b, object c, object d, object e) => NewLateBinding.LateGet(o, null, member, new[] { a, b, c, d, e }, null, null, null);
        public static object Op_Call(object o, string member, object a, object b, object c, object d, object e, object f) => NewLateBinding.LateGet(o, null, member, new[] { a, b, c, d, e, f }, null, null, null);

        private static string Str(object v) => v == null || v is DBNull ? "" : Conversions.ToString(v);
        #endregion

        #region Conversion functions
        public static object CBool(object v) => Conversions.ToBoolean(v);
        public static object CByte(object v) => Conversions.ToByte(v);
        public static object CCur(object v) => Conversions.ToDecimal(v);
        public static object CDate(object v) => Conversions.ToDate(v);
        public static object CDbl(object v) => Conversions.ToDouble(v);
        public static object CInt(object v) => Conversions.ToShort(v);
        public static object CLng(object v) => Conversions.ToInteger(v);
        public static object CSng(object v) => Conversions.ToSingle(v);
        public static object CStr(object v) => Conversions.ToString(v);
        public static object Hex(object v) => Conversion.Hex(v);
        public static object Oct(object v) => Conversion.Oct(v);
        public static object Int(object v) => Conversion.Int(v);
        public static object Fix(object v) => Conversion.Fix(v);
        #endregion

        #region Math
        /// <summary>
        /// Abs converts its argument to Double first, so it returns a Double and throws on Null. In
        /// VBScript, Abs keeps the argument's numeric subtype and returns Null for Null.
        /// </summary>
        public static object Abs(object v) => Math.Abs(Conversions.ToDouble(v));
        public static object Atn(object v) => Math.Atan(Conversions.ToDouble(v));
        public static object Cos(object v) => Math.Cos(Conversions.ToDouble(v));
        public static object Sin(object v) => Math.Sin(Conversions.ToDouble(v));
        public static object Tan(object v) => Math.Tan(Conversions.ToDouble(v));
        public static object Exp(object v) => Math.Exp(Conversions.ToDouble(v));
        public static object Log(object v) => Math.Log(Conversions.ToDouble(v));
        public static object Sqr(object v) => Math.Sqrt(Conversions.ToDouble(v));
        public static object Sgn(object v) => Math.Sign(Conversions.ToDouble(v));
        public static object Rnd() => VBMath.Rnd();
        public static object Round(params object[] args) => Math.Round(Conversions.ToDouble(args[0]), args.Length > 1 ? Conversions.ToInteger(args[1]) : 0);
        #endregion

        #region Strings
        public static object Asc(object v) => Strings.Asc(Conversions.ToString(v));
        public static object Chr(object v) => Strings.Chr(Conversions.ToInteger(v));
        public static object Len(object v) => v == null ? 0 : (v is DBNull ? DBNull.Value : (object)Strings.Len(Conversions.ToString(v)));
        public static object Left(object s, object n) => Strings.Left(Conversions.ToString(s), Conversions.ToInteger(n));
        public static object Right(object s, object n) => Strings.Right(Conversions.ToString(s), Conversions.ToInteger(n));
        public static object Mid(object s, object start) => Strings.Mid(Conversions.ToString(s), Conversions.ToInteger(start));
        public static object Mid(object s, object start, object length) => Strings.Mid(Conversions.ToString(s), Conversions.ToInteger(start), Conversions.ToInteger(length));
        public static object UCase(object s) => Strings.UCase(Conversions.ToString(s));
        public static object LCase(object s) => Strings.LCase(Conversions.ToString(s));
        public static object Trim(object s) => Strings.Trim(Conversions.ToString(s));
        public static object LTrim(object s) => Strings.LTrim(Conversions.ToString(s));
        public static object RTrim(object s) => Strings.RTrim(Conversions.ToString(s));
        public static object Space(object n) => Strings.Space(Conversions.ToInteger(n));
        public static object StrReverse(object s) => Strings.StrReverse(Conversions.ToString(s));
        public static object InStr(object s1, object s2) => Strings.InStr(Conversions.ToString(s1), Conversions.ToString(s2));
        public static object InStr(object start, object s1, object s2) => Strings.InStr(Conversions.ToInteger(start), Conversions.ToString(s1), Conversions.ToString(s2));
        public static object InStr(object start, object s1, object s2, object compare) => Strings.InStr(Conversions.ToInteger(start), Conversions.ToString(s1), Conversions.ToString(s2), (CompareMethod)Conversions.ToInteger(compare));
        public static object InStrRev(object s1, object s2) => Strings.InStrRev(Conversions.ToString(s1), Conversions.ToString(s2));
        public static object InStrRev(object s1, object s2, object start) => Strings.InStrRev(Conversions.ToString(s1), Conversions.ToString(s2), Conversions.ToInteger(start));
        public static object Replace(object s, object find, object repl) => Strings.Replace(Conversions.ToString(s), Conversions.ToString(find), Conversions.ToString(repl)) ?? "";
        public static object Replace(object s, object find, object repl, object start) => Strings.Replace(Conversions.ToString(s), Conversions.ToString(find), Conversions.ToString(repl), Conversions.ToInteger(start)) ?? "";
        public static object Replace(object s, object find, object repl, object start, object count) => Strings.Replace(Conversions.ToString(s), Conversions.ToString(find), Conversions.ToString(repl), Conversions.ToInteger(start), Conversions.ToInteger(count)) ?? "";
        public static object Replace(object s, object find, object repl, object start, object count, object compare) => Strings.Replace(Conversions.ToString(s), Conversions.ToString(find), Conversions.ToString(repl), Conversions.ToInteger(start), Conversions.ToInteger(count), (CompareMethod)Conversions.ToInteger(compare)) ?? "";
        public static object StrComp(object a, object b) => Strings.StrComp(Conversions.ToString(a), Conversions.ToString(b));
        public static object StrComp(object a, object b, object compare) => Strings.StrComp(Conversions.ToString(a), Conversions.ToString(b), (CompareMethod)Conversions.ToInteger(compare));
        public static object FormatNumber(object v) => Strings.FormatNumber(v);
        public static object FormatNumber(object v, object digits) => Strings.FormatNumber(v, Conversions.ToInteger(digits));
        public static object FormatDateTime(object v) => Strings.FormatDateTime(Conversions.ToDate(v));
        public static object FormatDateTime(object v, object format) => Strings.FormatDateTime(Conversions.ToDate(v), (DateFormat)Conversions.ToInteger(format));
        #endregion

        #region Dates
        public static object Now() => DateAndTime.Now;
        public static object Date() => DateAndTime.Today;
        public static object Time() => new DateTime(1899, 12, 30).Add(DateAndTime.Now.TimeOfDay);
        public static object Timer() => DateAndTime.Timer;
        public static object Year(object d) => DateAndTime.Year(Conversions.ToDate(d));
        public static object Month(object d) => DateAndTime.Month(Conversions.ToDate(d));
        public static object Day(object d) => DateAndTime.Day(Conversions.ToDate(d));
        public static object Hour(object d) => DateAndTime.Hour(Conversions.ToDate(d));
        public static object Minute(object d) => DateAndTime.Minute(Conversions.ToDate(d));
        public static object Second(object d) => DateAndTime.Second(Conversions.ToDate(d));
        public static object Weekday(object d) => DateAndTime.Weekday(Conversions.ToDate(d));
        public static object MonthName(object m) => DateAndTime.MonthName(Conversions.ToInteger(m));
        public static object MonthName(object m, object abbreviate) => DateAndTime.MonthName(Conversions.ToInteger(m), Conversions.ToBoolean(abbreviate));
        public static object WeekdayName(object w) => DateAndTime.WeekdayName(Conversions.ToInteger(w));
        public static object WeekdayName(object w, object abbreviate) => DateAndTime.WeekdayName(Conversions.ToInteger(w), Conversions.ToBoolean(abbreviate));
        public static object DateAdd(object interval, object number, object d) => DateAndTime.DateAdd(Conversions.ToString(interval), Conversions.ToDouble(number), Conversions.ToDate(d));
        public static object DateDiff(object interval, object d1, object d2) => DateAndTime.DateDiff(Conversions.ToString(interval), Conversions.ToDate(d1), Conversions.ToDate(d2));
        public static object DatePart(object interval, object d) => DateAndTime.DatePart(Conversions.ToString(interval), Conversions.ToDate(d));
        public static object DateSerial(object y, object m, object d) => DateAndTime.DateSerial(Conversions.ToInteger(y), Conversions.ToInteger(m), Conversions.ToInteger(d));
        public static object TimeSerial(object h, object m, object s) => DateAndTime.TimeSerial(Conversions.ToInteger(h), Conversions.ToInteger(m), Conversions.ToInteger(s));
        public static object DateValue(object s) => DateAndTime.DateValue(Conversions.ToString(s));
        public static object TimeValue(object s) => DateAndTime.TimeValue(Conversions.ToString(s));
        #endregion

        #region Information
        public static object IsNumeric(object v) => Information.IsNumeric(v);
        public static object IsDate(object v) => Information.IsDate(v);
        public static object IsEmpty(object v) => v == null;
        public static object IsNull(object v) => v is DBNull;
        public static object TypeName(object v) => v == null ? "Empty" : (v is DBNull ? "Null" : Information.TypeName(v));
        #endregion
    }
}
