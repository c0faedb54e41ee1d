// Stands in for the J# runtime (vjslib): java.lang over .NET (exceptions, boxes, Class, System, Thread, Runtime).
using System;
using System.Collections.Concurrent;
using System.Reflection;
using System.Runtime.CompilerServices;

namespace java.lang
{
	/// <summary>
	/// Imitates java.lang of the J# runtime on top of .NET. Exceptions derive from
	/// System.Exception, and Class wraps System.Type with one cached instance per type. Thread and
	/// Process wrap their .NET counterparts. Number parsing and formatting go through .NET calls
	/// but keep Java's method names and exception types.
	/// </summary>
	public interface Runnable { void run(); }
	public interface Comparable { int compareTo(object o); }

	/// <summary>Java's Throwable. It and the exceptions below are serializable, as in J#, so that they pass a remoting proxy such as the framework's dynamic proxy (Mono lets only exceptions of serializable classes through).</summary>
	[Serializable] public class Throwable : global::System.Exception
	{
		private readonly string msg;
		/// <summary>The .NET exception this one was made from by ThrowableWrapper.wrapThrowable, if any.</summary>
		internal global::System.Exception wrapped;
		public Throwable() { }
		public Throwable(string message) : base(message) { msg = message; }
		public Throwable(string message, global::System.Exception cause) : base(message, cause) { msg = message; }
		public override string Message => msg ?? base.Message;
		public virtual string getMessage() => msg;
		public virtual string getLocalizedMessage() => getMessage();
		public virtual Throwable getCause() { var c = wrapped != null ? wrapped.InnerException : InnerException; return c == null ? null : com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(c); }
		/// <summary>
		/// Returns the exception as it is without recording a new stack, unlike Java, where
		/// fillInStackTrace replaces the trace with the current one.
		/// </summary>
		public virtual Throwable fillInStackTrace() => this;
		public virtual object MemberwiseClone() => base.MemberwiseClone();
		public virtual string toString() => ToString();
		public override string ToString() { string m = getLocalizedMessage(); return Class.nameOf(GetType()) + (m != null ? ": " + m : ""); }
		internal string trace() { Throwable c = getCause(); return ToString() + Environment.NewLine + (wrapped ?? this).StackTrace + (c != null ? Environment.NewLine + "Caused by: " + c.trace() : ""); }
		public virtual void printStackTrace() => printStackTrace(System.err);
		public virtual void printStackTrace(java.io.PrintStream s) => s.println(trace());
		public virtual void printStackTrace(java.io.PrintWriter s) => s.println(trace());
	}
	[Serializable] public class Exception : Throwable
	{
		public Exception() { }
		public Exception(string message) : base(message) { }
		public Exception(string message, global::System.Exception cause) : base(message, cause) { }
	}
	[Serializable] public class Error : Throwable
	{
		public Error() { }
		public Error(string message) : base(message) { }
		public Error(string message, global::System.Exception cause) : base(message, cause) { }
	}
	[Serializable] public class RuntimeException : Exception
	{
		public RuntimeException() { }
		public RuntimeException(string message) : base(message) { }
		public RuntimeException(string message, global::System.Exception cause) : base(message, cause) { }
	}
	[Serializable] public class NullPointerException : RuntimeException
	{
		public NullPointerException(string message, global::System.Exception cause) : base(message, cause) { }
		public NullPointerException() { }
		public NullPointerException(string message) : base(message) { }
	}
	[Serializable] public class IllegalArgumentException : RuntimeException
	{
		public IllegalArgumentException(string message, global::System.Exception cause) : base(message, cause) { }
		public IllegalArgumentException() { }
		public IllegalArgumentException(string message) : base(message) { }
	}
	[Serializable] public class NumberFormatException : IllegalArgumentException
	{
		public NumberFormatException(string message) : base(message) { }
	}
	[Serializable] public class IllegalStateException : RuntimeException
	{
		public IllegalStateException(string message, global::System.Exception cause) : base(message, cause) { }
		public IllegalStateException() { }
		public IllegalStateException(string message) : base(message) { }
	}
	[Serializable] public class IndexOutOfBoundsException : RuntimeException
	{
		public IndexOutOfBoundsException(string message, global::System.Exception cause) : base(message, cause) { }
		public IndexOutOfBoundsException() { }
		public IndexOutOfBoundsException(string message) : base(message) { }
	}
	[Serializable] public class ArrayIndexOutOfBoundsException : IndexOutOfBoundsException
	{
		public ArrayIndexOutOfBoundsException(string message, global::System.Exception cause) : base(message, cause) { }
		public ArrayIndexOutOfBoundsException() { }
		public ArrayIndexOutOfBoundsException(string message) : base(message) { }
	}
	[Serializable] public class StringIndexOutOfBoundsException : IndexOutOfBoundsException
	{
		public StringIndexOutOfBoundsException(int index) : base("String index out of range: " + index) { }
	}
	[Serializable] public class NegativeArraySizeException : RuntimeException
	{
		public NegativeArraySizeException() { }
		public NegativeArraySizeException(string message) : base(message) { }
	}
	[Serializable] public class ClassCastException : RuntimeException
	{
		public ClassCastException(string message, global::System.Exception cause) : base(message, cause) { }
		public ClassCastException(string message) : base(message) { }
	}
	[Serializable] public class ClassNotFoundException : Exception
	{
		public ClassNotFoundException() { }
		public ClassNotFoundException(string message) : base(message) { }
	}
	[Serializable] public class InterruptedException : Exception
	{
		public InterruptedException(string message, global::System.Exception cause) : base(message, cause) { }
		public InterruptedException() { }
		public InterruptedException(string message) : base(message) { }
	}
	[Serializable] public class CloneNotSupportedException : Exception
	{
		public CloneNotSupportedException() { }
		public CloneNotSupportedException(string message) : base(message) { }
	}
	[Serializable] public class InstantiationException : Exception
	{
		public InstantiationException(string message) : base(message) { }
	}
	[Serializable] public class IllegalAccessException : Exception
	{
		public IllegalAccessException() { }
		public IllegalAccessException(string message) : base(message) { }
	}
	[Serializable] public class NoSuchMethodException : Exception
	{
		public NoSuchMethodException() { }
		public NoSuchMethodException(string message) : base(message) { }
	}
	[Serializable] public class NoSuchFieldException : Exception
	{
		public NoSuchFieldException() { }
		public NoSuchFieldException(string message) : base(message) { }
	}

	/// <summary>java.lang.Class over System.Type; one instance per type so == holds.</summary>
	public sealed class Class
	{
		private static readonly ConcurrentDictionary<Type, Class> cache = new ConcurrentDictionary<Type, Class>();
		private readonly Type type;
		private Class(Type t) { type = t; }
		public static Class FromType(Type t) => t == null ? null : cache.GetOrAdd(t, x => new Class(x));
		public Type ToType() => type;
		public static Type ToType(Class c) => c?.type;
		internal static Type[] types(Class[] c) => c == null ? Type.EmptyTypes : Array.ConvertAll(c, x => x.type);
		internal static Class[] classes(Type[] t) => Array.ConvertAll(t, FromType);
		/// <summary>Java names as J# gives them: System.String and System.Object are java.lang.String and
		/// java.lang.Object, primitives have their Java names, arrays are named by descriptor ("[I", "[Ljava.lang.String;").</summary>
		private static readonly global::System.Collections.Generic.Dictionary<Type, string> javaNames = new global::System.Collections.Generic.Dictionary<Type, string>
		{
			{ typeof(string), "java.lang.String" }, { typeof(object), "java.lang.Object" }, { typeof(bool), "boolean" }, { typeof(sbyte), "byte" },
			{ typeof(char), "char" }, { typeof(short), "short" }, { typeof(int), "int" }, { typeof(long), "long" }, { typeof(float), "float" },
			{ typeof(double), "double" }, { typeof(void), "void" },
		};
		private const string codes = "ZBCSIJFD";
		private static readonly Type[] coded = { typeof(bool), typeof(sbyte), typeof(char), typeof(short), typeof(int), typeof(long), typeof(float), typeof(double) };
		internal static string nameOf(Type t)
		{
			string n;
			if (t.IsArray) { Type e = t.GetElementType(); int i = global::System.Array.IndexOf(coded, e); return "[" + (e.IsArray ? nameOf(e) : i >= 0 ? codes[i].ToString() : "L" + nameOf(e) + ";"); }
			return javaNames.TryGetValue(t, out n) ? n : (t.FullName ?? t.Name).Replace('+', '$');
		}
		private static Type typeOf(string name)
		{
			if (name.StartsWith("["))
			{
				string d = name.Substring(1);
				int i = d.Length == 1 ? codes.IndexOf(d[0]) : -1;
				Type e = i >= 0 ? coded[i] : d.StartsWith("[") ? typeOf(d) : d.StartsWith("L") && d.EndsWith(";") ? typeOf(d.Substring(1, d.Length - 2)) : null;
				return e?.MakeArrayType();
			}
			if (name == "java.lang.String") return typeof(string);
			if (name == "java.lang.Object") return typeof(object);
			string n = name.Replace('$', '+');
			Type t = Type.GetType(n, false) ?? find(n, AppDomain.CurrentDomain.GetAssemblies());
			if (t == null)
			{
				var refs = new global::System.Collections.Generic.List<Assembly>();
				foreach (Assembly a in AppDomain.CurrentDomain.GetAssemblies())
					foreach (AssemblyName r in a.GetReferencedAssemblies())
						try { refs.Add(Assembly.Load(r)); } catch (global::System.Exception) { }
				t = find(n, refs);
			}
			if (t == null)
				foreach (string f in global::System.IO.Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll"))
					try { if ((t = Assembly.LoadFrom(f).GetType(n, false)) != null) break; } catch (global::System.Exception) { }
			return t;
		}

		/// <summary>Looks in the loaded assemblies, then in the assemblies they reference, then in the
		/// assemblies of the application directory.</summary>
		public static Class forName(string name)
		{
			Type t = typeOf(name);
			if (t == null) throw new ClassNotFoundException(name);
			return FromType(t);
		}
		private static Type find(string n, global::System.Collections.Generic.IEnumerable<Assembly> assemblies)
		{
			foreach (Assembly a in assemblies)
			{
				Type t = a.GetType(n, false);
				if (t != null) return t;
			}
			return null;
		}
		public string getName() => nameOf(type);
		public override string ToString() => (type.IsInterface ? "interface " : "class ") + getName();
		public bool isInterface() => type.IsInterface;
		public bool isArray() => type.IsArray;
		public bool isPrimitive() => type.IsPrimitive || type == typeof(void);
		public bool isInstance(object o) => type.IsInstanceOfType(o);
		public bool isAssignableFrom(Class c) => type.IsAssignableFrom(c.type);
		public Class getComponentType() => FromType(type.GetElementType());
		public int getModifiers() => reflect.Modifier.of(type.IsPublic || type.IsNestedPublic, type.IsAbstract && type.IsSealed, type.IsAbstract, type.IsSealed, type.IsInterface);
		public ClassLoader getClassLoader() => new ClassLoader(type.Assembly);
		public object newInstance()
		{
			try { return Activator.CreateInstance(type); }
			catch (TargetInvocationException e) { throw com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e.InnerException); }
			catch (MemberAccessException e) { throw new InstantiationException(e.Message); }
		}
		public reflect.Method[] getMethods() => Array.ConvertAll(type.GetMethods(), m => new reflect.Method(m));
		public reflect.Method getMethod(string name, Class[] parameterTypes)
		{
			MethodInfo m = type.GetMethod(name, types(parameterTypes));
			if (m == null) throw new NoSuchMethodException(getName() + "." + name);
			return new reflect.Method(m);
		}
		public reflect.Constructor getConstructor(Class[] parameterTypes)
		{
			ConstructorInfo c = type.GetConstructor(types(parameterTypes));
			if (c == null) throw new NoSuchMethodException(getName() + ".<init>");
			return new reflect.Constructor(c);
		}
		public reflect.Constructor getDeclaredConstructor(Class[] parameterTypes)
		{
			ConstructorInfo c = type.GetConstructor(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, types(parameterTypes), null);
			if (c == null) throw new NoSuchMethodException(getName() + ".<init>");
			return new reflect.Constructor(c);
		}
		public reflect.Field getField(string name)
		{
			FieldInfo f = type.GetField(name);
			if (f == null) throw new NoSuchFieldException(name);
			return new reflect.Field(f);
		}
		public java.io.InputStream getResourceAsStream(string name)
		{
			string res = name.TrimStart('/').Replace('/', '.');
			foreach (string r in type.Assembly.GetManifestResourceNames())
				if (r == res || r.EndsWith("." + res))
					return new java.io.StreamInputStream(type.Assembly.GetManifestResourceStream(r));
			string dir = global::System.IO.Path.GetDirectoryName(type.Assembly.Location);
			string path = global::System.IO.Path.Combine(dir, name.StartsWith("/") ? name.Substring(1) : (type.Namespace ?? "").Replace('.', '/') + "/" + name);
			if (!global::System.IO.File.Exists(path)) path = global::System.IO.Path.Combine(dir, name.TrimStart('/'));
			return global::System.IO.File.Exists(path) ? new java.io.StreamInputStream(global::System.IO.File.OpenRead(path)) : null;
		}
	}

	public class ClassLoader
	{
		private readonly Assembly assembly;
		internal ClassLoader(Assembly a) { assembly = a; }
		protected ClassLoader() { }
		public virtual Class loadClass(string name)
		{
			Type t = assembly?.GetType(name.Replace('$', '+'), false);
			return t != null ? Class.FromType(t) : Class.forName(name);
		}
	}

	public sealed class Boolean
	{
		public static readonly Boolean TRUE = new Boolean(true), FALSE = new Boolean(false);
		public static readonly Class TYPE = Class.FromType(typeof(bool));
		private readonly bool value;
		public Boolean(bool v) { value = v; }
		public bool booleanValue() => value;
		public static Boolean valueOf(string s) => s != null && s.ToLowerInvariant() == "true" ? TRUE : FALSE;
		public override bool Equals(object o) => o is Boolean b && b.value == value;
		public override int GetHashCode() => value ? 1231 : 1237;
		public override string ToString() => value ? "true" : "false";
	}

	public sealed class Character
	{
		public static readonly Class TYPE = Class.FromType(typeof(char));
		private readonly char value;
		public Character(char c) { value = c; }
		public char charValue() => value;
		public static bool isDigit(char c) => char.IsDigit(c);
		public static bool isWhitespace(char c) => char.IsWhiteSpace(c);
		public static bool isJavaIdentifierStart(char c) => char.IsLetter(c) || c == '_' || c == '$' || char.GetUnicodeCategory(c) == global::System.Globalization.UnicodeCategory.CurrencySymbol || char.GetUnicodeCategory(c) == global::System.Globalization.UnicodeCategory.ConnectorPunctuation || char.GetUnicodeCategory(c) == global::System.Globalization.UnicodeCategory.LetterNumber;
		public static bool isJavaIdentifierPart(char c) => isJavaIdentifierStart(c) || char.IsDigit(c) || char.GetUnicodeCategory(c) == global::System.Globalization.UnicodeCategory.NonSpacingMark || char.GetUnicodeCategory(c) == global::System.Globalization.UnicodeCategory.SpacingCombiningMark;
		public override bool Equals(object o) => o is Character c && c.value == value;
		public override int GetHashCode() => value;
		public override string ToString() => value.ToString();
	}

	public abstract class Number
	{
		public abstract int intValue();
		public abstract long longValue();
		public abstract double doubleValue();
		public virtual float floatValue() => (float)doubleValue();
		public virtual short shortValue() => (short)intValue();
		public virtual sbyte byteValue() => (sbyte)intValue();
		internal static Exception bad(string s) => new NumberFormatException("For input string: \"" + s + "\"");
		internal static long parse(string s, int radix, long min, long max)
		{
			if (s == null) throw new NumberFormatException("null");
			try
			{
				// Convert.ToInt64 rejects any radix other than 2, 8, 10 and 16. For those bases it
				// also rejects a minus sign and reads the digits as two's complement. So
				// parseInt("-ff", 16) throws NumberFormatException here, while Java gives -255 and
				// accepts any radix from 2 to 36.
				long v = s.Length > 0 && s[0] == '+' ? throw bad(s) : radix == 10 ? long.Parse(s, global::System.Globalization.NumberStyles.AllowLeadingSign, global::System.Globalization.CultureInfo.InvariantCulture) : Convert.ToInt64(s, radix);
				if (v < min || v > max) throw bad(s);
				return v;
			}
			catch (FormatException) { throw bad(s); }
			catch (OverflowException) { throw bad(s); }
			catch (ArgumentException) { throw bad(s); }
		}
		internal static double parseDouble(string s)
		{
			if (s == null) throw new NullPointerException();
			double d;
			if (double.TryParse(s.Trim().TrimEnd('d', 'D', 'f', 'F'), global::System.Globalization.NumberStyles.Float, global::System.Globalization.CultureInfo.InvariantCulture, out d)) return d;
			switch (s.Trim()) { case "NaN": return double.NaN; case "Infinity": case "+Infinity": return double.PositiveInfinity; case "-Infinity": return double.NegativeInfinity; }
			throw bad(s);
		}
		internal static string format(double d)
		{
			if (double.IsNaN(d)) return "NaN";
			if (double.IsInfinity(d)) return d > 0 ? "Infinity" : "-Infinity";
			double a = global::System.Math.Abs(d);
			if (a != 0 && (a < 1e-3 || a >= 1e7))
			{
				string e = d.ToString("R", global::System.Globalization.CultureInfo.InvariantCulture).ToUpperInvariant();
				if (!e.Contains("E")) e = d.ToString("0.0###############E0", global::System.Globalization.CultureInfo.InvariantCulture);
				int i = e.IndexOf('E');
				string mant = e.Substring(0, i), exp = e.Substring(i + 1).TrimStart('+');
				if (!mant.Contains(".")) mant += ".0";
				return mant + "E" + exp;
			}
			string r = d.ToString("R", global::System.Globalization.CultureInfo.InvariantCulture);
			return r.Contains(".") ? r : r + ".0";
		}
	}

	public sealed class Integer : Number, Comparable
	{
		public static readonly Class TYPE = Class.FromType(typeof(int));
		private readonly int value;
		public Integer(int v) { value = v; }
		public Integer(string s) { value = parseInt(s); }
		public static int parseInt(string s) => (int)parse(s, 10, int.MinValue, int.MaxValue);
		public static int parseInt(string s, int radix) => (int)parse(s, radix, int.MinValue, int.MaxValue);
		public static Integer valueOf(string s) => new Integer(parseInt(s));
		public static string toString(int i) => i.ToString(global::System.Globalization.CultureInfo.InvariantCulture);
		public static string toHexString(int i) => i.ToString("x");
		/// <summary>
		/// Convert.ToString accepts only radix 2, 8, 10 and 16, so any other radix throws a .NET
		/// ArgumentException. Java supports 2 to 36 and falls back to radix 10 for an out-of-range
		/// radix.
		/// </summary>
		public static string toString(int i, int radix) => radix == 10 ? toString(i) : (i < 0 ? "-" : "") + Convert.ToString(global::System.Math.Abs((long)i), radix);
		public override int intValue() => value;
		public override long longValue() => value;
		public override double doubleValue() => value;
		public int compareTo(object o) => value.CompareTo(((Integer)o).value);
		public override bool Equals(object o) => o is Integer i && i.value == value;
		public override int GetHashCode() => value;
		public override string ToString() => toString(value);
	}

	public sealed class Long : Number, Comparable
	{
		public static readonly Class TYPE = Class.FromType(typeof(long));
		private readonly long value;
		public Long(long v) { value = v; }
		public Long(string s) { value = parseLong(s); }
		public static long parseLong(string s) => parse(s, 10, long.MinValue, long.MaxValue);
		public static Long valueOf(string s) => new Long(parseLong(s));
		public static string toString(long l) => l.ToString(global::System.Globalization.CultureInfo.InvariantCulture);
		public static string toHexString(long l) => l.ToString("x");
		public override int intValue() => (int)value;
		public override long longValue() => value;
		public override double doubleValue() => value;
		public int compareTo(object o) => value.CompareTo(((Long)o).value);
		public override bool Equals(object o) => o is Long l && l.value == value;
		public override int GetHashCode() => (int)(value ^ (long)((ulong)value >> 32));
		public override string ToString() => toString(value);
	}

	public sealed class Short : Number
	{
		public static readonly Class TYPE = Class.FromType(typeof(short));
		private readonly short value;
		public Short(short v) { value = v; }
		public Short(string s) { value = parseShort(s); }
		public static short parseShort(string s) => (short)parse(s, 10, short.MinValue, short.MaxValue);
		public static string toString(short s) => s.ToString(global::System.Globalization.CultureInfo.InvariantCulture);
		public override int intValue() => value;
		public override long longValue() => value;
		public override double doubleValue() => value;
		public override short shortValue() => value;
		public override bool Equals(object o) => o is Short s && s.value == value;
		public override int GetHashCode() => value;
		public override string ToString() => toString(value);
	}

	public sealed class Byte : Number
	{
		public static readonly Class TYPE = Class.FromType(typeof(sbyte));
		private readonly sbyte value;
		public Byte(sbyte v) { value = v; }
		public override int intValue() => value;
		public override long longValue() => value;
		public override double doubleValue() => value;
		public override sbyte byteValue() => value;
		public override bool Equals(object o) => o is Byte b && b.value == value;
		public override int GetHashCode() => value;
		public override string ToString() => value.ToString(global::System.Globalization.CultureInfo.InvariantCulture);
	}

	public sealed class Float : Number
	{
		public static readonly Class TYPE = Class.FromType(typeof(float));
		private readonly float value;
		public Float(float v) { value = v; }
		public Float(string s) { value = (float)parseDouble(s); }
		public static Float valueOf(string s) => new Float((float)parseDouble(s));
		/// <summary>
		/// The float is widened to double before format, so 0.1f prints as "0.10000000149011612"
		/// here, unlike Java's Float.toString, which gives "0.1".
		/// </summary>
		public static string toString(float f) => format(f);
		public static int floatToIntBits(float f) => float.IsNaN(f) ? 0x7fc00000 : BitConverter.ToInt32(BitConverter.GetBytes(f), 0);
		public override int intValue() => (int)value;
		public override long longValue() => (long)value;
		public override double doubleValue() => value;
		public override float floatValue() => value;
		public override bool Equals(object o) => o is Float f && floatToIntBits(f.value) == floatToIntBits(value);
		public override int GetHashCode() => floatToIntBits(value);
		public override string ToString() => format(value);
	}

	public sealed class Double : Number
	{
		public const double NaN = double.NaN, PositiveInfinity = double.PositiveInfinity, NegativeInfinity = double.NegativeInfinity;
		public static readonly Class TYPE = Class.FromType(typeof(double));
		private readonly double value;
		public Double(double v) { value = v; }
		public static Double valueOf(string s) => new Double(parseDouble(s));
		public static string toString(double d) => format(d);
		public static long doubleToLongBits(double d) => double.IsNaN(d) ? 0x7ff8000000000000L : BitConverter.DoubleToInt64Bits(d);
		public static double longBitsToDouble(long l) => BitConverter.Int64BitsToDouble(l);
		public override int intValue() => (int)value;
		public override long longValue() => (long)value;
		public override double doubleValue() => value;
		public override bool Equals(object o) => o is Double d && doubleToLongBits(d.value) == doubleToLongBits(value);
		public override int GetHashCode() { long b = doubleToLongBits(value); return (int)(b ^ (long)((ulong)b >> 32)); }
		public override string ToString() => format(value);
	}

	public sealed class Void
	{
		public static readonly Class TYPE = Class.FromType(typeof(void));
	}

	public static class Math
	{
		private static readonly Random rnd = new Random();
		public static int min(int a, int b) => global::System.Math.Min(a, b);
		public static long min(long a, long b) => global::System.Math.Min(a, b);
		public static int max(int a, int b) => global::System.Math.Max(a, b);
		public static long max(long a, long b) => global::System.Math.Max(a, b);
		public static double random() { lock (rnd) return rnd.NextDouble(); }
	}

	public sealed class StringBuffer
	{
		private readonly global::System.Text.StringBuilder sb;
		public StringBuffer() { sb = new global::System.Text.StringBuilder(16); }
		public StringBuffer(int capacity) { sb = new global::System.Text.StringBuilder(capacity); }
		public StringBuffer(string s) { sb = new global::System.Text.StringBuilder(s); }
		public StringBuffer append(string s) { sb.Append(s ?? "null"); return this; }
		public StringBuffer append(object o) { sb.Append(com.ms.vjsharp.lang.StringImpl.valueOf(o)); return this; }
		public StringBuffer append(char c) { sb.Append(c); return this; }
		/// <summary>
		/// A null array appends nothing, since StringBuilder.Append(char[]) ignores null, while
		/// Java's append(char[]) throws NullPointerException.
		/// </summary>
		public StringBuffer append(char[] c) { sb.Append(c); return this; }
		public StringBuffer append(char[] c, int offset, int len) { sb.Append(c, offset, len); return this; }
		public StringBuffer append(int i) { sb.Append(i); return this; }
		public StringBuffer append(long l) { sb.Append(l); return this; }
		public StringBuffer append(bool b) { sb.Append(b ? "true" : "false"); return this; }
		public StringBuffer append(double d) { sb.Append(Number.format(d)); return this; }
		/// <summary>
		/// As in Float.toString, the float is widened first, so append(0.1f) adds
		/// "0.10000000149011612" where Java adds "0.1".
		/// </summary>
		public StringBuffer append(float f) { sb.Append(Number.format(f)); return this; }
		public int length() => sb.Length;
		public void setLength(int len) { sb.Length = len; }
		public char charAt(int i) => sb[i];
		public override string ToString() => sb.ToString();
	}

	public sealed class System
	{
		public static readonly java.io.PrintStream @out = new java.io.PrintStream(new java.io.StreamOutputStream(Console.OpenStandardOutput()), true);
		public static readonly java.io.PrintStream err = new java.io.PrintStream(new java.io.StreamOutputStream(Console.OpenStandardError()), true);
		private static java.util.Properties props;
		public static java.util.Properties getProperties()
		{
			if (props == null)
			{
				var p = new java.util.Properties();
				p.put("user.dir", Environment.CurrentDirectory);
				p.put("user.home", Environment.GetFolderPath(Environment.SpecialFolder.UserProfile));
				p.put("user.name", Environment.UserName);
				p.put("os.name", Environment.OSVersion.Platform == PlatformID.Unix ? "Linux" : "Windows NT");
				p.put("os.version", Environment.OSVersion.Version.ToString());
				p.put("os.arch", Environment.Is64BitOperatingSystem ? "amd64" : "x86");
				p.put("file.separator", global::System.IO.Path.DirectorySeparatorChar.ToString());
				p.put("path.separator", global::System.IO.Path.PathSeparator.ToString());
				p.put("line.separator", Environment.NewLine);
				p.put("java.io.tmpdir", global::System.IO.Path.GetTempPath());
				p.put("java.version", "1.1.4");
				p.put("java.vendor", "Microsoft Corp.");
				p.put("java.home", AppDomain.CurrentDomain.BaseDirectory);
				p.put("java.class.path", AppDomain.CurrentDomain.BaseDirectory);
				props = p;
			}
			return props;
		}
		public static void setProperties(java.util.Properties p) { props = p; }
		public static string getProperty(string key) => getProperties().getProperty(key);
		public static string getProperty(string key, string def) => getProperties().getProperty(key, def);
		public static long currentTimeMillis() => (DateTime.UtcNow.Ticks - 621355968000000000L) / 10000;
		public static void arraycopy(object src, int srcPos, object dest, int destPos, int length)
		{
			if (src == null || dest == null) throw new NullPointerException();
			// A source or destination that is not an array makes this cast throw a .NET
			// InvalidCastException, where Java throws ArrayStoreException. Arrays with
			// incompatible element types likewise fail with a .NET exception from Array.Copy
			// rather than ArrayStoreException.
			Array s = (Array)src, d = (Array)dest;
			if (srcPos < 0 || destPos < 0 || length < 0 || srcPos + length > s.Length || destPos + length > d.Length) throw new ArrayIndexOutOfBoundsException();
			Array.Copy(s, srcPos, d, destPos, length);
		}
		public static void exit(int status) { @out.flush(); err.flush(); Environment.Exit(status); }
		public static int identityHashCode(object o) => o == null ? 0 : RuntimeHelpers.GetHashCode(o);
	}

	public class Thread : Runnable
	{
		public const int MIN_PRIORITY = 1;
		[ThreadStatic] private static Thread current;
		private static int count = -1;
		private readonly Runnable target;
		private readonly global::System.Threading.Thread thread;
		private string name;
		private bool daemon;

		public Thread() : this(null, null) { }
		public Thread(Runnable target) : this(target, null) { }
		public Thread(string name) : this(null, name) { }
		public Thread(Runnable target, string name)
		{
			this.target = target;
			this.name = name ?? "Thread-" + global::System.Threading.Interlocked.Increment(ref count);
			thread = new global::System.Threading.Thread(body);
		}
		private Thread(global::System.Threading.Thread t) { thread = t; name = t.Name ?? "main"; }
		private void body()
		{
			current = this;
			try { run(); }
			catch (global::System.Threading.ThreadInterruptedException) { }
			catch (global::System.Threading.ThreadAbortException) { } // the runtime ends a daemon thread at exit
			catch (global::System.Exception e) { System.err.print("Exception in thread \"" + name + "\" "); com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e).printStackTrace(); }
		}
		public virtual void run() { target?.run(); }
		public virtual object MemberwiseClone() => base.MemberwiseClone();
		/// <summary>
		/// Starting the same thread twice throws .NET ThreadStateException from Thread.Start, where
		/// Java throws IllegalThreadStateException.
		/// </summary>
		public void start() { thread.IsBackground = daemon; thread.Start(); }
		public void interrupt() => thread.Interrupt();
		public bool isAlive() => thread.IsAlive;
		public void join() { try { thread.Join(); } catch (global::System.Threading.ThreadInterruptedException) { throw new InterruptedException(); } }
		public void join(long millis) { try { if (millis == 0) thread.Join(); else thread.Join(TimeSpan.FromMilliseconds(millis)); } catch (global::System.Threading.ThreadInterruptedException) { throw new InterruptedException(); } }
		/// <summary>
		/// The flag is read only by start, so calling this on a running thread has no effect,
		/// whereas Java throws IllegalThreadStateException.
		/// </summary>
		public void setDaemon(bool on) { daemon = on; }
		public void setName(string n) { name = n; }
		public string getName() => name;
		/// <summary>
		/// Every int maps to some .NET priority, for example 0 to Lowest and 99 to Highest, while
		/// Java throws IllegalArgumentException outside 1 to 10.
		/// </summary>
		public void setPriority(int p) => thread.Priority = p <= 2 ? global::System.Threading.ThreadPriority.Lowest : p <= 4 ? global::System.Threading.ThreadPriority.BelowNormal : p == 5 ? global::System.Threading.ThreadPriority.Normal : p <= 8 ? global::System.Threading.ThreadPriority.AboveNormal : global::System.Threading.ThreadPriority.Highest;
		public static Thread currentThread() => current ?? (current = new Thread(global::System.Threading.Thread.CurrentThread));
		/// <summary>
		/// A negative argument does not throw IllegalArgumentException as in Java. Here -1 becomes
		/// the infinite .NET timeout, so sleep(-1) blocks until interrupted, and lower values throw
		/// ArgumentOutOfRangeException.
		/// </summary>
		public static void sleep(long millis) { try { global::System.Threading.Thread.Sleep(TimeSpan.FromMilliseconds(millis)); } catch (global::System.Threading.ThreadInterruptedException) { throw new InterruptedException(); } }
		public static void yield() => global::System.Threading.Thread.Yield();
		public override string ToString() => "Thread[" + name + "]";
	}

	public class Runtime
	{
		private static readonly Runtime runtime = new Runtime();
		private Runtime() { }
		public static Runtime getRuntime() => runtime;
		public Process exec(string command)
		{
			var tok = new java.util.StringTokenizer(command);
			string file = tok.nextToken(), args = "";
			while (tok.hasMoreTokens()) args += (args.Length > 0 ? " " : "") + tok.nextToken();
			var psi = new global::System.Diagnostics.ProcessStartInfo(file, args) { UseShellExecute = false, RedirectStandardOutput = true };
			try { return new Process(global::System.Diagnostics.Process.Start(psi)); }
			catch (global::System.ComponentModel.Win32Exception e) { throw new java.io.IOException(e.Message); }
		}
	}

	public class Process
	{
		private readonly global::System.Diagnostics.Process p;
		internal Process(global::System.Diagnostics.Process p) { this.p = p; }
		public java.io.InputStream getInputStream() => new java.io.StreamInputStream(p.StandardOutput.BaseStream);
		public void destroy() { try { if (!p.HasExited) p.Kill(); } catch (InvalidOperationException) { } }
	}
}
