// Part of the maker's framework (com.quavanex.catjsystem.binarystream), used by 038 and 014.
namespace com.quavanex.catjsystem.binarystream
{
	/// <summary>
	/// Writes values in the binary format read by <see cref="ObjectInputStream"/>: a tag byte then the
	/// value, big-endian. writeObject handles null, strings, boxed primitives, DateTime, arrays, calendars,
	/// <see cref="Streamable"/> objects, throwables (class and message) and other objects through
	/// their instance fields (Java's boxes such as java.lang.Integer too, so they come back as such); an object of the last four kinds met before is written as a reference to it. finish() flushes the underlying stream.
	/// </summary>
	public class ObjectOutputStream
	{
		internal const int NULL = 0, STRING = 1, INT = 2, LONG = 3, SHORT = 4, BYTE = 5, BOOLEAN = 6, FLOAT = 7,
			DOUBLE = 8, CHAR = 9, ARRAY = 10, STREAMABLE = 11, CALENDAR = 12, THROWABLE = 13, FIELDS = 14, REFERENCE = 15,
			UBYTE = 16, USHORT = 17, UINT = 18, ULONG = 19, DATETIME = 20;

		private readonly Data _out;
		// Arrays, streamables, throwables and field-written objects already written, with their numbers in order of writing.
		private readonly System.Collections.Generic.Dictionary<object, int> _written = new System.Collections.Generic.Dictionary<object, int>(new Identity());

		public ObjectOutputStream(java.io.OutputStream @out) : this(@out, false)
		{
		}

		/// <summary>pack is accepted for callers that ask for a compact stream; the format is the same.</summary>
		public ObjectOutputStream(java.io.OutputStream @out, bool pack)
		{
			_out = new Data(@out);
		}

		public virtual void writeInt(int v) => _out.writeInt(v);
		public virtual void writeByte(int v) => _out.writeByte(v);
		public virtual void writeBoolean(bool v) => _out.writeBoolean(v);
		public virtual void writeLong(long v) => _out.writeLong(v);
		public virtual void writeDouble(double v) => _out.writeDouble(v);
		public virtual void writeString(string v) => _out.writeUTF(v);

		public virtual void finish() => _out.flush();
		public virtual void flush() => _out.flush();

		public virtual void writeObject(object o)
		{
			switch (o)
			{
				case null: _out.writeByte(NULL); return;
				case string s: _out.writeByte(STRING); _out.writeUTF(s); return;
				case int i: _out.writeByte(INT); _out.writeInt(i); return;
				case long l: _out.writeByte(LONG); _out.writeLong(l); return;
				case short sh: _out.writeByte(SHORT); _out.writeShort(sh); return;
				case sbyte b: _out.writeByte(BYTE); _out.writeByte(b); return;
				case bool z: _out.writeByte(BOOLEAN); _out.writeBoolean(z); return;
				case float f: _out.writeByte(FLOAT); _out.writeFloat(f); return;
				case double d: _out.writeByte(DOUBLE); _out.writeDouble(d); return;
				case char c: _out.writeByte(CHAR); _out.writeChar(c); return;
				case byte ub: _out.writeByte(UBYTE); _out.writeByte(ub); return;
				case ushort us: _out.writeByte(USHORT); _out.writeShort((short)us); return;
				case uint ui: _out.writeByte(UINT); _out.writeInt((int)ui); return;
				case ulong ul: _out.writeByte(ULONG); _out.writeLong((long)ul); return;
				case System.DateTime dt: _out.writeByte(DATETIME); _out.writeLong(dt.ToBinary()); return;
			}
			int number;
			if (!(o is java.util.Calendar) && _written.TryGetValue(o, out number))
			{
				_out.writeByte(REFERENCE);
				_out.writeInt(number);
				return;
			}
			if (!(o is java.util.Calendar))
				_written.Add(o, _written.Count);
			switch (o)
			{
				case java.util.Calendar cal:
					_out.writeByte(CALENDAR);
					_out.writeLong(cal.getTime().getTime());
					return;
				case System.Array a:
					_out.writeByte(ARRAY);
					_out.writeUTF(a.GetType().GetElementType().AssemblyQualifiedName);
					_out.writeInt(a.Length);
					foreach (object e in a) writeObject(e);
					return;
				case Streamable st:
					_out.writeByte(STREAMABLE);
					_out.writeUTF(st.GetType().AssemblyQualifiedName);
					st.writeObject(this);
					return;
				case System.Exception t:
					_out.writeByte(THROWABLE);
					_out.writeUTF(t.GetType().AssemblyQualifiedName);
					writeObject(t is java.lang.Throwable jt ? jt.getMessage() : t.Message);
					return;
			}
			_out.writeByte(FIELDS);
			_out.writeUTF(o.GetType().AssemblyQualifiedName);
			foreach (System.Reflection.FieldInfo f in fields(o.GetType()))
				writeObject(f.GetValue(o));
		}

		private class Identity : System.Collections.Generic.IEqualityComparer<object>
		{
			bool System.Collections.Generic.IEqualityComparer<object>.Equals(object x, object y) => ReferenceEquals(x, y);
			int System.Collections.Generic.IEqualityComparer<object>.GetHashCode(object o) => System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(o);
		}

		/// <summary>Big-endian primitives over the output stream (UTF strings as length-prefixed UTF-8).</summary>
		private class Data
		{
			private readonly java.io.OutputStream _o;
			public Data(java.io.OutputStream o) { _o = o; }
			private void put(byte[] b) { if (System.BitConverter.IsLittleEndian) System.Array.Reverse(b); _o.write((sbyte[])(System.Array)b, 0, b.Length); }
			public void writeByte(int v) => _o.write(v);
			public void writeBoolean(bool v) => _o.write(v ? 1 : 0);
			public void writeShort(short v) => put(System.BitConverter.GetBytes(v));
			public void writeChar(char v) => put(System.BitConverter.GetBytes(v));
			public void writeInt(int v) => put(System.BitConverter.GetBytes(v));
			public void writeLong(long v) => put(System.BitConverter.GetBytes(v));
			public void writeFloat(float v) => put(System.BitConverter.GetBytes(v));
			public void writeDouble(double v) => put(System.BitConverter.GetBytes(v));
			public void writeUTF(string s) { byte[] b = System.Text.Encoding.UTF8.GetBytes(s); writeInt(b.Length); _o.write((sbyte[])(System.Array)b, 0, b.Length); }
			public void flush() => _o.flush();
		}

		internal static System.Reflection.FieldInfo[] fields(System.Type t)
		{
			System.Reflection.FieldInfo[] all = t.GetFields(System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
			System.Array.Sort(all, (x, y) => string.CompareOrdinal(x.Name, y.Name));
			return all;
		}
	}
}
