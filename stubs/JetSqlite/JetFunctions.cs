// Stand-in for the Access/Jet 4.0 database engine: the Jet (VBA) functions its SQL calls, as SQLite functions.
using System;
using System.Globalization;
using Microsoft.VisualBasic;
using Mono.Data.Sqlite;

namespace JetSqlite
{
    internal static class JetFunctions
    {
        internal static void Register()
        {
            foreach (Type t in new[] { typeof(Format), typeof(JetLeft), typeof(Len), typeof(Val), typeof(CStr), typeof(UCase), typeof(Year) })
                SqliteFunction.RegisterFunction(t);
        }
        // SQLite hands dates over as the text Mono.Data.Sqlite stored; numbers as Int64 or Double.
        internal static object Value(object v) =>
            v is string s && DateTime.TryParseExact(s, new[] { "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd" }, CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime d) ? d : v;
        internal static string Text(object v) => Convert.ToString(v, CultureInfo.InvariantCulture);
    }

    public abstract class JetFunction : SqliteFunction
    {
        public override object Invoke(object[] args) => args[0] is DBNull ? DBNull.Value : Call(args);
        protected abstract object Call(object[] args);
    }

    [SqliteFunction(Name = "format", Arguments = 2, FuncType = FunctionType.Scalar)]
    public sealed class Format : JetFunction { protected override object Call(object[] a) => Strings.Format(JetFunctions.Value(a[0]), (string)a[1]); }

    /// <summary>Left of a number gives a number, so Left(701, 1) >= 7 compares as Jet does.</summary>
    [SqliteFunction(Name = "jetleft", Arguments = 2, FuncType = FunctionType.Scalar)]
    public sealed class JetLeft : JetFunction
    {
        protected override object Call(object[] a)
        {
            string s = Strings.Left(JetFunctions.Text(a[0]), Convert.ToInt32(a[1]));
            return a[0] is string ? s : (object)Conversion.Val(s);
        }
    }

    [SqliteFunction(Name = "len", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class Len : JetFunction { protected override object Call(object[] a) => JetFunctions.Text(a[0]).Length; }

    [SqliteFunction(Name = "val", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class Val : JetFunction { protected override object Call(object[] a) => Conversion.Val(JetFunctions.Text(a[0])); }

    [SqliteFunction(Name = "cstr", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class CStr : JetFunction { protected override object Call(object[] a) => JetFunctions.Text(a[0]); }

    [SqliteFunction(Name = "ucase", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class UCase : JetFunction { protected override object Call(object[] a) => JetFunctions.Text(a[0]).ToUpper(); }

    /// <summary>
    /// Only text in one of the two formats that Value parses becomes a date; any other value fails
    /// the cast here, while Jet's Year also takes a numeric date.
    /// </summary>
    [SqliteFunction(Name = "year", Arguments = 1, FuncType = FunctionType.Scalar)]
    public sealed class Year : JetFunction { protected override object Call(object[] a) => ((DateTime)JetFunctions.Value(a[0])).Year; }
}
