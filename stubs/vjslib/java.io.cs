// Stands in for the J# runtime (vjslib): java.io streams, readers, writers and File over System.IO.
// Java's byte is signed, so byte arrays are sbyte[] as J# has them.
using System;
using System.Text;
using java.lang;
using StringImpl = com.ms.vjsharp.lang.StringImpl;

namespace java.io
{
	[Serializable] public class IOException : java.lang.Exception
	{
		public IOException() { }
		public IOException(string message) : base(message) { }
		public IOException(string message, System.Exception cause) : base(message, cause) { }
	}
	[Serializable] public class FileNotFoundException : IOException
	{
		public FileNotFoundException() { }
		public FileNotFoundException(string message) : base(message) { }
		public FileNotFoundException(string message, System.Exception cause) : base(message, cause) { }
	}
	[Serializable] public class EOFException : IOException
	{
		public EOFException() { }
	}
	[Serializable] public class UnsupportedEncodingException : IOException
	{
		public UnsupportedEncodingException(string message) : base(message) { }
	}

	public abstract class InputStream
	{
		public abstract int read();
		public virtual int read(sbyte[] b) => read(b, 0, b.Length);
		/// <summary>
		/// Any IOException from a read after the first byte propagates here, while Java's
		/// InputStream.read catches it and returns the count already read; Java also checks off and
		/// len against the array first.
		/// </summary>
		public virtual int read(sbyte[] b, int off, int len)
		{
			int i = 0;
			for (; i < len; i++)
			{
				int c = read();
				if (c < 0) return i == 0 ? -1 : i;
				b[off + i] = (sbyte)c;
			}
			return i;
		}
		public virtual void close() { }
	}

	public abstract class OutputStream
	{
		public abstract void write(int b);
		public virtual void write(sbyte[] b) => write(b, 0, b.Length);
		public virtual void write(sbyte[] b, int off, int len) { for (int i = 0; i < len; i++) write(b[off + i]); }
		public virtual void flush() { }
		public virtual void close() { }
	}

	/// <summary>An InputStream reading a .NET stream.</summary>
	public class StreamInputStream : InputStream
	{
		internal readonly System.IO.Stream stream;
		internal StreamInputStream(System.IO.Stream s) { stream = s; }
		public override int read() { try { return stream.ReadByte(); } catch (System.IO.IOException e) { throw new IOException(e.Message, e); } }
		public override int read(sbyte[] b, int off, int len)
		{
			if (len == 0) return 0;
			try { int n = stream.Read(StringImpl.unsigned(b), off, len); return n == 0 ? -1 : n; }
			catch (System.IO.IOException e) { throw new IOException(e.Message, e); }
			catch (ObjectDisposedException e) { throw new IOException(e.Message, e); }
		}
		public override void close() => stream.Close();
	}

	/// <summary>An OutputStream writing a .NET stream.</summary>
	public class StreamOutputStream : OutputStream
	{
		internal readonly System.IO.Stream stream;
		internal StreamOutputStream(System.IO.Stream s) { stream = s; }
		public override void write(int b) { try { stream.WriteByte((byte)b); } catch (System.IO.IOException e) { throw new IOException(e.Message, e); } }
		public override void write(sbyte[] b, int off, int len)
		{
			try { stream.Write(StringImpl.unsigned(b), off, len); }
			catch (System.IO.IOException e) { throw new IOException(e.Message, e); }
			catch (ObjectDisposedException e) { throw new IOException(e.Message, e); }
		}
		public override void flush() { try { stream.Flush(); } catch (System.IO.IOException e) { throw new IOException(e.Message, e); } }
		public override void close() => stream.Close();
	}

	/// <summary>A .NET stream over a Java stream, so .NET readers and writers can sit on it.</summary>
	internal sealed class JavaStream : System.IO.Stream
	{
		private readonly InputStream input;
		private readonly OutputStream output;
		internal JavaStream(InputStream i) { input = i; }
		internal JavaStream(OutputStream o) { output = o; }
		internal static System.IO.Stream of(InputStream i) => i is StreamInputStream s ? s.stream : new JavaStream(i);
		internal static System.IO.Stream of(OutputStream o) => o is StreamOutputStream s ? s.stream : new JavaStream(o);
		public override bool CanRead => input != null;
		public override bool CanWrite => output != null;
		public override bool CanSeek => false;
		public override long Length => throw new NotSupportedException();
		public override long Position { get => throw new NotSupportedException(); set => throw new NotSupportedException(); }
		public override int Read(byte[] buffer, int offset, int count) { int n = input.read(StringImpl.signed(buffer), offset, count); return n < 0 ? 0 : n; }
		public override void Write(byte[] buffer, int offset, int count) => output.write(StringImpl.signed(buffer), offset, count);
		public override void Flush() => output?.flush();
		public override long Seek(long offset, System.IO.SeekOrigin origin) => throw new NotSupportedException();
		public override void SetLength(long value) => throw new NotSupportedException();
		protected override void Dispose(bool disposing) { if (disposing) { input?.close(); output?.close(); } base.Dispose(disposing); }
	}

	public class FileInputStream : StreamInputStream
	{
		public FileInputStream(string name) : base(open(name)) { }
		public FileInputStream(File file) : this(file.getPath()) { }
		private static System.IO.Stream open(string name)
		{
			try { return new System.IO.FileStream(name, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite); }
			catch (System.Exception e) when (e is System.IO.IOException || e is UnauthorizedAccessException || e is ArgumentException) { throw new FileNotFoundException(name, e); }
		}
	}

	public class FileOutputStream : StreamOutputStream
	{
		public FileOutputStream(string name) : this(name, false) { }
		public FileOutputStream(string name, bool append) : base(open(name, append)) { }
		public FileOutputStream(File file) : this(file.getPath(), false) { }
		private static System.IO.Stream open(string name, bool append)
		{
			try { return new System.IO.FileStream(name, append ? System.IO.FileMode.Append : System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.Read); }
			catch (System.Exception e) when (e is System.IO.IOException || e is UnauthorizedAccessException || e is ArgumentException) { throw new FileNotFoundException(name, e); }
		}
	}

	public class ByteArrayInputStream : StreamInputStream
	{
		public ByteArrayInputStream(sbyte[] buf) : base(new System.IO.MemoryStream(StringImpl.unsigned(buf), false)) { }
		public ByteArrayInputStream(sbyte[] buf, int offset, int length) : base(new System.IO.MemoryStream(StringImpl.unsigned(buf), offset, length, false)) { }
	}

	public class ByteArrayOutputStream : StreamOutputStream
	{
		public ByteArrayOutputStream() : base(new System.IO.MemoryStream()) { }
		public ByteArrayOutputStream(int size) : base(new System.IO.MemoryStream(size)) { }
		private System.IO.MemoryStream memory => (System.IO.MemoryStream)stream;
		public virtual sbyte[] toByteArray() => StringImpl.signed(memory.ToArray());
		public virtual int size() => (int)memory.Length;
		public virtual void reset() => memory.SetLength(0);
		public override void close() { }
		public override string ToString() => StringImpl.createString(toByteArray());
		public virtual string toString(string enc) => StringImpl.createString(toByteArray(), enc);
	}

	public class FilterInputStream : InputStream
	{
		protected InputStream @in;
		protected FilterInputStream(InputStream i) { @in = i; }
		public override int read() => @in.read();
		public override int read(sbyte[] b, int off, int len) => @in.read(b, off, len);
		public override void close() => @in.close();
	}

	public class FilterOutputStream : OutputStream
	{
		protected OutputStream @out;
		public FilterOutputStream(OutputStream o) { @out = o; }
		public override void write(int b) => @out.write(b);
		public override void write(sbyte[] b, int off, int len) => @out.write(b, off, len);
		public override void flush() => @out.flush();
		public override void close() { flush(); @out.close(); }
	}

	public class BufferedInputStream : StreamInputStream
	{
		public BufferedInputStream(InputStream i) : base(new System.IO.BufferedStream(JavaStream.of(i))) { }
		public BufferedInputStream(InputStream i, int size) : base(new System.IO.BufferedStream(JavaStream.of(i), size)) { }
	}

	public class BufferedOutputStream : StreamOutputStream
	{
		public BufferedOutputStream(OutputStream o) : base(new System.IO.BufferedStream(JavaStream.of(o))) { }
		public BufferedOutputStream(OutputStream o, int size) : base(new System.IO.BufferedStream(JavaStream.of(o), size)) { }
	}

	/// <summary>Big-endian primitives and Java's modified UTF-8 strings.</summary>
	public class DataOutputStream : FilterOutputStream
	{
		public DataOutputStream(OutputStream o) : base(o) { }
		public void writeUTF(string s)
		{
			var b = new System.Collections.Generic.List<sbyte>();
			foreach (char c in s)
			{
				if (c >= 1 && c <= 0x7f) b.Add((sbyte)c);
				else if (c <= 0x7ff) { b.Add((sbyte)(0xc0 | c >> 6)); b.Add((sbyte)(0x80 | c & 0x3f)); }
				else { b.Add((sbyte)(0xe0 | c >> 12)); b.Add((sbyte)(0x80 | c >> 6 & 0x3f)); b.Add((sbyte)(0x80 | c & 0x3f)); }
			}
			// A string that is too long throws a plain IOException here, while Java throws
			// UTFDataFormatException, a subclass of IOException.
			if (b.Count > 65535) throw new IOException("encoded string too long: " + b.Count + " bytes");
			write(b.Count >> 8); write(b.Count);
			write(b.ToArray());
		}
	}

	public class DataInputStream : FilterInputStream
	{
		public DataInputStream(InputStream i) : base(i) { }
		private void readFully(sbyte[] b) { for (int n = 0; n < b.Length;) { int r = read(b, n, b.Length - n); if (r < 0) throw new EOFException(); n += r; } }
		/// <summary>Reads what DataOutputStream.writeUTF writes: a 2-byte length, then modified UTF-8.</summary>
		public string readUTF()
		{
			var h = new sbyte[2]; readFully(h);
			var b = new sbyte[(byte)h[0] << 8 | (byte)h[1]]; readFully(b);
			var sb = new StringBuilder();
			// Malformed input is not rejected. A stray continuation byte decodes as a two-byte
			// lead, and 0xF0 and above decode as a three-byte lead. A sequence cut off at the end
			// throws IndexOutOfRangeException, where Java throws UTFDataFormatException.
			for (int i = 0; i < b.Length;)
			{
				int c = (byte)b[i++];
				if (c < 0x80) sb.Append((char)c);
				else if (c < 0xe0) sb.Append((char)((c & 0x1f) << 6 | (byte)b[i++] & 0x3f));
				else { sb.Append((char)((c & 0x0f) << 12 | ((byte)b[i] & 0x3f) << 6 | (byte)b[i + 1] & 0x3f)); i += 2; }
			}
			return sb.ToString();
		}
	}

	public abstract class Reader
	{
		public virtual int read() { var c = new char[1]; return read(c, 0, 1) < 1 ? -1 : c[0]; }
		public virtual int read(char[] cbuf) => read(cbuf, 0, cbuf.Length);
		public abstract int read(char[] cbuf, int off, int len);
		public abstract void close();
	}

	/// <summary>A Reader over a .NET TextReader.</summary>
	public class TextReaderReader : Reader
	{
		internal readonly System.IO.TextReader reader;
		internal TextReaderReader(System.IO.TextReader r) { reader = r; }
		public override int read() { try { return reader.Read(); } catch (System.IO.IOException e) { throw new IOException(e.Message, e); } }
		public override int read(char[] cbuf, int off, int len)
		{
			if (len == 0) return 0;
			try { int n = reader.Read(cbuf, off, len); return n == 0 ? -1 : n; }
			catch (System.IO.IOException e) { throw new IOException(e.Message, e); }
		}
		public override void close() => reader.Close();
	}

	public class StringReader : TextReaderReader
	{
		public StringReader(string s) : base(new System.IO.StringReader(s)) { }
	}

	public class InputStreamReader : TextReaderReader
	{
		public InputStreamReader(InputStream i) : base(new System.IO.StreamReader(JavaStream.of(i), Encoding.Default, false)) { }
		public InputStreamReader(InputStream i, string enc) : base(new System.IO.StreamReader(JavaStream.of(i), StringImpl.encoding(enc), false)) { }
	}

	public class FileReader : InputStreamReader
	{
		public FileReader(string name) : base(new FileInputStream(name)) { }
		public FileReader(File file) : base(new FileInputStream(file)) { }
	}

	/// <summary>Java's BufferedReader: readLine ends a line at \n, \r or \r\n.</summary>
	public class BufferedReader : Reader
	{
		private readonly Reader input;
		private int peeked = -2;
		public BufferedReader(Reader r) { input = r; }
		/// <summary>
		/// The size is ignored and nothing is buffered, so each char comes from the underlying
		/// Reader one read() at a time. A size of zero or less is accepted, where Java throws
		/// IllegalArgumentException.
		/// </summary>
		public BufferedReader(Reader r, int size) { input = r; }
		private int next() { if (peeked != -2) { int c = peeked; peeked = -2; return c; } return input.read(); }
		public override int read() => next();
		public override int read(char[] cbuf, int off, int len)
		{
			if (peeked == -2 || len == 0) return input.read(cbuf, off, len);
			int c = next();
			if (c < 0) return -1;
			cbuf[off] = (char)c;
			return 1;
		}
		public virtual string readLine()
		{
			var sb = new StringBuilder();
			int c = next();
			if (c < 0) return null;
			for (; c >= 0 && c != '\n' && c != '\r'; c = next()) sb.Append((char)c);
			// After a \r the next char is read at once to drop a following \n, so on interactive
			// input readLine waits for one more char, while Java only marks the \n to be skipped
			// on the next read.
			if (c == '\r') { int d = next(); if (d != '\n') peeked = d; }
			return sb.ToString();
		}
		public override void close() => input.close();
	}

	public abstract class Writer
	{
		public virtual void write(int c) => write(new[] { (char)c }, 0, 1);
		public virtual void write(char[] cbuf) => write(cbuf, 0, cbuf.Length);
		public abstract void write(char[] cbuf, int off, int len);
		public virtual void write(string s) => write(s.ToCharArray(), 0, s.Length);
		public virtual void write(string s, int off, int len) => write(s.ToCharArray(off, len), 0, len);
		public abstract void flush();
		public abstract void close();
	}

	/// <summary>A Writer over a .NET TextWriter.</summary>
	public class TextWriterWriter : Writer
	{
		internal readonly System.IO.TextWriter writer;
		internal TextWriterWriter(System.IO.TextWriter w) { writer = w; }
		public override void write(int c) { try { writer.Write((char)c); } catch (System.IO.IOException e) { throw new IOException(e.Message, e); } }
		public override void write(char[] cbuf, int off, int len) { try { writer.Write(cbuf, off, len); } catch (System.IO.IOException e) { throw new IOException(e.Message, e); } }
		public override void write(string s) { try { writer.Write(s); } catch (System.IO.IOException e) { throw new IOException(e.Message, e); } }
		public override void flush() { try { writer.Flush(); } catch (System.IO.IOException e) { throw new IOException(e.Message, e); } }
		public override void close() { try { writer.Close(); } catch (System.IO.IOException e) { throw new IOException(e.Message, e); } }
	}

	public class OutputStreamWriter : TextWriterWriter
	{
		public OutputStreamWriter(OutputStream o) : base(new System.IO.StreamWriter(JavaStream.of(o), noBom(Encoding.Default))) { }
		public OutputStreamWriter(OutputStream o, string enc) : base(new System.IO.StreamWriter(JavaStream.of(o), noBom(StringImpl.encoding(enc)))) { }
		/// <summary>Java writers never write a byte order mark.</summary>
		private static Encoding noBom(Encoding e) => e is UTF8Encoding ? new UTF8Encoding(false) : e is UnicodeEncoding ? new UnicodeEncoding(e.WebName == "utf-16BE", false) : e;
	}

	public class FileWriter : OutputStreamWriter
	{
		public FileWriter(string name) : base(new FileOutputStream(name)) { }
		public FileWriter(string name, bool append) : base(new FileOutputStream(name, append)) { }
		public FileWriter(File file) : base(new FileOutputStream(file)) { }
	}

	public class StringWriter : Writer
	{
		private readonly StringBuffer buffer = new StringBuffer();
		public StringWriter() { }
		public override void write(char[] cbuf, int off, int len) => buffer.append(cbuf, off, len);
		public override void write(string s) => buffer.append(s);
		public StringBuffer getBuffer() => buffer;
		public override void flush() { }
		public override void close() { }
		public override string ToString() => buffer.ToString();
	}

	public class PrintWriter : Writer
	{
		protected Writer @out;
		private readonly bool autoFlush;
		public PrintWriter(Writer w) : this(w, false) { }
		public PrintWriter(Writer w, bool autoFlush) { @out = w; this.autoFlush = autoFlush; }
		public PrintWriter(OutputStream o) : this(new OutputStreamWriter(o), false) { }
		public PrintWriter(OutputStream o, bool autoFlush) : this(new OutputStreamWriter(o), autoFlush) { }
		/// <summary>
		/// Writes go straight to the wrapped Writer and its IOException propagates, while Java's
		/// PrintWriter catches I/O errors and records them for checkError instead.
		/// </summary>
		public override void write(char[] cbuf, int off, int len) => @out.write(cbuf, off, len);
		public override void write(string s) => @out.write(s);
		public virtual void print(string s) => write(s ?? "null");
		public virtual void print(object o) => write(StringImpl.valueOf(o));
		public virtual void print(char c) => write(c);
		public virtual void print(int i) => write(StringImpl.valueOf(i));
		public virtual void println() { write(java.lang.System.getProperty("line.separator")); if (autoFlush) flush(); }
		public virtual void println(string s) { print(s); println(); }
		public virtual void println(object o) { print(o); println(); }
		public virtual void println(int i) { print(i); println(); }
		public override void flush() => @out.flush();
		public override void close() => @out.close();
	}

	public class PrintStream : FilterOutputStream
	{
		private readonly bool autoFlush;
		public PrintStream(OutputStream o) : this(o, false) { }
		public PrintStream(OutputStream o, bool autoFlush) : base(o) { this.autoFlush = autoFlush; }
		private void text(string s) { write(StringImpl.getBytes(s)); }
		public virtual void print(string s) => text(s ?? "null");
		public virtual void print(object o) => text(StringImpl.valueOf(o));
		public virtual void print(char c) => text(c.ToString());
		public virtual void print(int i) => text(StringImpl.valueOf(i));
		public virtual void print(long l) => text(l.ToString());
		public virtual void print(bool b) => text(b ? "true" : "false");
		public virtual void println() { text(java.lang.System.getProperty("line.separator")); if (autoFlush) flush(); }
		public virtual void println(string s) { print(s); println(); }
		public virtual void println(object o) { print(o); println(); }
		public virtual void println(char c) { print(c); println(); }
		public virtual void println(int i) { print(i); println(); }
		public virtual void println(long l) { print(l); println(); }
		public virtual void println(bool b) { print(b); println(); }
		public override void write(sbyte[] b, int off, int len) { try { @out.write(b, off, len); } catch (IOException) { } }
	}

	/// <summary>java.io.File over a path string.</summary>
	public class File
	{
		public static readonly char separatorChar = System.IO.Path.DirectorySeparatorChar;
		public static readonly string separator = separatorChar.ToString();
		public static readonly char pathSeparatorChar = System.IO.Path.PathSeparator;
		public static readonly string pathSeparator = pathSeparatorChar.ToString();
		private readonly string path;
		public File(string path) { if (path == null) throw new NullPointerException(); this.path = normalize(path); }
		/// <summary>
		/// A null child is not rejected when the parent is non-null: join gives "a" + separator +
		/// null, which normalize trims back to "a", where Java throws NullPointerException.
		/// </summary>
		public File(string parent, string child) : this(parent == null ? child : join(parent, child)) { }
		public File(File parent, string child) : this(parent?.path, child) { }
		/// <summary>
		/// Both slash kinds become the platform separator, so on Unix a backslash splits the name,
		/// where Java keeps it as an ordinary character. Repeated separators such as a//b are kept,
		/// where Java collapses them.
		/// </summary>
		private static string normalize(string p) { p = p.Replace('/', separatorChar).Replace('\\', separatorChar); while (p.Length > 1 && p.EndsWith(separator)) p = p.Substring(0, p.Length - 1); return p; }
		private static string join(string parent, string child) => parent.Length == 0 ? separator + child : parent.EndsWith(separator) ? parent + child : parent + separator + child;
		public string getPath() => path;
		public string getName() => path.Substring(path.LastIndexOf(separatorChar) + 1);
		public string getParent() { int i = path.LastIndexOf(separatorChar); return i < 0 ? null : i == 0 ? (path.Length > 1 ? separator : null) : path.Substring(0, i); }
		public File getParentFile() { string p = getParent(); return p == null ? null : new File(p); }
		public string getAbsolutePath() => System.IO.Path.IsPathRooted(path) ? path : join(Environment.CurrentDirectory, path);
		public bool exists() => System.IO.File.Exists(path) || System.IO.Directory.Exists(path);
		public bool isDirectory() => System.IO.Directory.Exists(path);
		public bool canRead()
		{
			if (System.IO.Directory.Exists(path)) return true;
			try { using (System.IO.File.Open(path, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)) return true; }
			catch (System.Exception) { return false; }
		}
		public string[] list()
		{
			if (!isDirectory()) return null;
			try { return Array.ConvertAll(System.IO.Directory.GetFileSystemEntries(path), System.IO.Path.GetFileName); }
			catch (System.Exception) { return null; }
		}
		public bool mkdirs() { if (exists()) return false; try { System.IO.Directory.CreateDirectory(path); return true; } catch (System.Exception) { return false; } }
		public override bool Equals(object o) => o is File f && f.path == path;
		/// <summary>
		/// The hash uses .NET's string hash, not Java's path.hashCode(), so its values differ from
		/// Java's. Equals also compares case-sensitively on every platform, where Java on Windows
		/// ignores case.
		/// </summary>
		public override int GetHashCode() => path.GetHashCode() ^ 1234321;
		public override string ToString() => path;
	}
}
