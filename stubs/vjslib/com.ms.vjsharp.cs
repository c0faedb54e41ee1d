// Stands in for the J# runtime (vjslib): com.ms.vjsharp.lang helpers (String/Object methods as statics,
// exception wrapping) and com.ms.vjsharp.util.Utilities, over .NET.
using System;
using System.Text;
using java.lang;

namespace com.ms.vjsharp.lang
{
	/// <summary>java.lang.String's methods, called as statics on System.String.</summary>
	public static class StringImpl
	{
		/// <summary>The .NET encoding for a Java charset name (Java's historical names such as UTF8, ISO8859_1, Cp1252 included).</summary>
		internal static Encoding encoding(string enc)
		{
			string n = enc.ToUpperInvariant();
			n = n == "UTF8" ? "utf-8" : n == "ISO8859_1" ? "iso-8859-1" : n == "ASCII" ? "us-ascii" : n == "UNICODEBIG" ? "utf-16BE" : n == "UNICODELITTLE" ? "utf-16LE" : n.StartsWith("CP") && n.Length > 2 && char.IsDigit(n[2]) ? (n == "CP1252" || n.StartsWith("CP125") ? "windows-" : "ibm") + n.Substring(2) : enc;
			try { return Encoding.GetEncoding(n); }
			catch (ArgumentException) { throw new java.io.UnsupportedEncodingException(enc); }
			catch (NotSupportedException) { throw new java.io.UnsupportedEncodingException(enc); }
		}
		internal static byte[] unsigned(sbyte[] b) => (byte[])(Array)b;
		internal static sbyte[] signed(byte[] b) => (sbyte[])(Array)b;

		public static string valueOf(object o) => o == null ? "null" : o is bool b ? (b ? "true" : "false") : o is double d ? Number.format(d) : o is float f ? Number.format(f) : o.ToString();
		public static string valueOf(int i) => i.ToString(System.Globalization.CultureInfo.InvariantCulture);
		public static string valueOf(char c) => c.ToString();
		public static string createString() => "";
		public static string createString(sbyte[] bytes) => Encoding.Default.GetString(unsigned(bytes));
		public static string createString(sbyte[] bytes, string enc) => encoding(enc).GetString(unsigned(bytes));
		public static string createString(char[] chars) => new string(chars);
		// A Java byte array, of runtime type sbyte[] (signed() only retypes a byte[]).
		public static sbyte[] getBytes(string s) => Array.ConvertAll(Encoding.Default.GetBytes(s), b => (sbyte)b);
		public static sbyte[] getBytes(string s, string enc) => Array.ConvertAll(encoding(enc).GetBytes(s), b => (sbyte)b);
		public static int length(string s) => s.Length;
		public static char charAt(string s, int i)
		{
			if (i < 0 || i >= s.Length) throw new StringIndexOutOfBoundsException(i);
			return s[i];
		}
		public static bool equals(string s, object o) => o is string t && string.Equals(s, t);
		public static bool equalsIgnoreCase(string s, string t) => t != null && string.Equals(s, t, StringComparison.OrdinalIgnoreCase);
		public static int compareTo(string s, string t) => string.CompareOrdinal(s, t);
		public static int compareTo(string s, object t) => string.CompareOrdinal(s, (string)t);
		public static int hashCode(string s) { int h = 0; foreach (char c in s) h = 31 * h + c; return h; }
		/// <summary>
		/// A code point above 0xFFFF is cut to its low 16 bits here, so it is searched for as one
		/// unrelated char, while Java's indexOf(int) looks for the surrogate pair.
		/// </summary>
		public static int indexOf(string s, int ch) => s.IndexOf((char)ch);
		public static int indexOf(string s, int ch, int from) => from >= s.Length ? -1 : s.IndexOf((char)ch, System.Math.Max(from, 0));
		public static int indexOf(string s, string t) => s.IndexOf(t, StringComparison.Ordinal);
		public static int indexOf(string s, string t, int from) => from > s.Length ? (t.Length == 0 ? s.Length : -1) : s.IndexOf(t, System.Math.Max(from, 0), StringComparison.Ordinal);
		public static int lastIndexOf(string s, int ch) => s.LastIndexOf((char)ch);
		public static int lastIndexOf(string s, string t) => s.LastIndexOf(t, StringComparison.Ordinal);
		public static string substring(string s, int begin)
		{
			if (begin < 0 || begin > s.Length) throw new StringIndexOutOfBoundsException(begin);
			return s.Substring(begin);
		}
		public static string substring(string s, int begin, int end)
		{
			if (begin < 0 || end > s.Length || begin > end) throw new StringIndexOutOfBoundsException(end - begin);
			return s.Substring(begin, end - begin);
		}
		public static bool startsWith(string s, string prefix) => s.StartsWith(prefix, StringComparison.Ordinal);
		public static bool startsWith(string s, string prefix, int offset) => offset >= 0 && offset <= s.Length && string.CompareOrdinal(s, offset, prefix, 0, prefix.Length) == 0 && s.Length - offset >= prefix.Length;
		public static bool endsWith(string s, string suffix) => s.EndsWith(suffix, StringComparison.Ordinal);
		public static string trim(string s)
		{
			int b = 0, e = s.Length;
			while (b < e && s[b] <= ' ') b++;
			while (e > b && s[e - 1] <= ' ') e--;
			return s.Substring(b, e - b);
		}
		/// <summary>
		/// Lower- and upper-casing use the invariant culture here, while Java's no-argument
		/// toLowerCase and toUpperCase follow the default locale.
		/// </summary>
		public static string toLowerCase(string s) => s.ToLowerInvariant();
		public static string toUpperCase(string s) => s.ToUpperInvariant();
		public static string replace(string s, char oldChar, char newChar) => s.Replace(oldChar, newChar);
	}

	/// <summary>java.lang.Object's methods, called as statics.</summary>
	public static class ObjectImpl
	{
		private static readonly Func<object, object> shallow = (Func<object, object>)Delegate.CreateDelegate(typeof(Func<object, object>), typeof(object).GetMethod("MemberwiseClone", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic));
		public static object clone(object o) => shallow(o);
		public static string jloToString(object o) => Class.nameOf(o.GetType()) + "@" + o.GetHashCode().ToString("x");
		public static Class getClass(object o) => Class.FromType(o.GetType());
		/// <summary>
		/// Pulsing without holding the lock throws .NET's SynchronizationLockException, not Java's
		/// IllegalMonitorStateException, and wait below does the same.
		/// </summary>
		public static void notify(object o) => System.Threading.Monitor.Pulse(o);
		public static void wait(object o) => wait(o, 0);
		public static void wait(object o, long millis)
		{
			try { if (millis == 0) System.Threading.Monitor.Wait(o); else System.Threading.Monitor.Wait(o, TimeSpan.FromMilliseconds(millis)); }
			catch (System.Threading.ThreadInterruptedException) { throw new InterruptedException(); }
		}
	}

	/// <summary>Turns any .NET exception into the Java exception J# code expects.</summary>
	public static class ThrowableWrapper
	{
		public static Throwable wrapThrowable(System.Exception e)
		{
			if (e == null || e is Throwable) return (Throwable)e;
			Throwable t = make(e);
			t.wrapped = e;
			return t;
		}
		private static Throwable make(System.Exception e)
		{
			switch (e)
			{
				case NullReferenceException _: return new NullPointerException(e.Message, e);
				case IndexOutOfRangeException _: return new ArrayIndexOutOfBoundsException(e.Message, e);
				case InvalidCastException _: return new ClassCastException(e.Message, e);
				case System.Threading.ThreadInterruptedException _: return new InterruptedException(e.Message, e);
				case System.IO.FileNotFoundException _: return new java.io.FileNotFoundException(e.Message, e);
				case System.IO.IOException _: return new java.io.IOException(e.Message, e);
				case System.Net.Sockets.SocketException _: return new java.net.SocketException(e.Message, e);
				case ArgumentException _: return new IllegalArgumentException(e.Message, e);
				case InvalidOperationException _: return new IllegalStateException(e.Message, e);
				default: return new RuntimeException(e.GetType().FullName + ": " + e.Message, e);
			}
		}
	}
}

namespace com.ms.vjsharp.util
{
	public static class Utilities
	{
		/// <summary>What the J# runtime does when a Java main returns: flush the standard streams.</summary>
		public static void cleanupAfterMainReturns() { java.lang.System.@out.flush(); java.lang.System.err.flush(); }
		/// <summary>Keeps the stack trace of an exception that is about to be thrown again.</summary>
		public static void cacheStackTrace(System.Exception e) => typeof(System.Exception).GetMethod("InternalPreserveStackTrace", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)?.Invoke(e, null);
		/// <summary>Java's (long) cast of a double: NaN gives 0, out of range saturates.</summary>
		public static long doubleToLong(double d) => double.IsNaN(d) ? 0 : d >= long.MaxValue ? long.MaxValue : d <= long.MinValue ? long.MinValue : (long)d;
	}
}
