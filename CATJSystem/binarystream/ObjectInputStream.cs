// Part of the maker's framework (com.quavanex.catjsystem.binarystream), used by 038 and 014.
namespace com.quavanex.catjsystem.binarystream
{
	/// <summary>Reads what <see cref="ObjectOutputStream"/> wrote, in the same order.</summary>
	public class ObjectInputStream
	{
		private readonly Data _in;
		// The objects read so far that a REFERENCE may name, in the order they were written.
		private readonly java.util.ArrayList _read = new java.util.ArrayList();

		public ObjectInputStream(java.io.InputStream @in)
		{
			_in = new Data(@in);
		}

		/// <summary>pack as in ObjectOutputStream(out, pack): the format is the same.</summary>
		public ObjectInputStream(java.io.InputStream @in, bool pack) : this(@in)
		{
		}

		public virtual int readInt() => _in.readInt();
		public virtual sbyte readByte() => _in.readByte();
		public virtual bool readBoolean() => _in.readBoolean();
		public virtual long readLong() => _in.readLong();
		public virtual double readDouble() => _in.readDouble();
		public virtual string readString() => _in.readUTF();

		public virtual void finish()
		{
		}

		/// <summary>Big-endian primitives from the input stream, as written by ObjectOutputStream.</summary>
		private class Data
		{
			private readonly java.io.InputStream _i;
			public Data(java.io.InputStream i) { _i = i; }
			/// <summary>
			/// Loops until n bytes are in, because read may return fewer than asked (for n=4 it
			/// might give 3, then 1); a negative result means the stream ended early.
			/// </summary>
			private byte[] take(int n)
			{
				sbyte[] b = new sbyte[n];
				for (int off = 0; off < n; )
				{
					int r = _i.read(b, off, n - off);
					if (r < 0) throw new java.io.IOException("End of binary stream");
					off += r;
				}
				// Casting through System.Array reuses the same bits as unsigned bytes without
				// copying them one by one.
				return (byte[])(System.Array)b;
			}
			/// <summary>
			/// The writer puts numbers big-endian, so on a little-endian host the bytes are
			/// reversed before BitConverter reads them: int 1 arrives as 00 00 00 01 and becomes 01
			/// 00 00 00.
			/// </summary>
			private byte[] num(int n) { byte[] b = take(n); if (System.BitConverter.IsLittleEndian) System.Array.Reverse(b); return b; }
			public sbyte readByte() => (sbyte)take(1)[0];
			public bool readBoolean() => take(1)[0] != 0;
			public short readShort() => System.BitConverter.ToInt16(num(2), 0);
			public char readChar() => System.BitConverter.ToChar(num(2), 0);
			public int readInt() => System.BitConverter.ToInt32(num(4), 0);
			public long readLong() => System.BitConverter.ToInt64(num(8), 0);
			public float readFloat() => System.BitConverter.ToSingle(num(4), 0);
			public double readDouble() => System.BitConverter.ToDouble(num(8), 0);
			/// <summary>
			/// The prefix is a four-byte count of UTF-8 bytes, not of characters.
			/// </summary>
			public string readUTF() => System.Text.Encoding.UTF8.GetString(take(readInt()));
		}

		public virtual object readObject()
		{
			// The tag is a signed byte widened to int; the writer's tags run from 0 to 20.
			int tag = _in.readByte();
			switch (tag)
			{
				case ObjectOutputStream.NULL: return null;
				case ObjectOutputStream.STRING: return _in.readUTF();
				case ObjectOutputStream.INT: return _in.readInt();
				case ObjectOutputStream.LONG: return _in.readLong();
				case ObjectOutputStream.SHORT: return _in.readShort();
				case ObjectOutputStream.BYTE: return _in.readByte();
				case ObjectOutputStream.BOOLEAN: return _in.readBoolean();
				case ObjectOutputStream.FLOAT: return _in.readFloat();
				case ObjectOutputStream.DOUBLE: return _in.readDouble();
				case ObjectOutputStream.CHAR: return _in.readChar();
				case ObjectOutputStream.UBYTE: return (byte)_in.readByte();
				// Unsigned values travel as their signed bits and are cast back: ushort 65535 was
				// written as short -1 and returns to 65535.
				case ObjectOutputStream.USHORT: return (ushort)_in.readShort();
				case ObjectOutputStream.UINT: return (uint)_in.readInt();
				case ObjectOutputStream.ULONG: return (ulong)_in.readLong();
				case ObjectOutputStream.DATETIME: return System.DateTime.FromBinary(_in.readLong());
				case ObjectOutputStream.CALENDAR:
					java.util.GregorianCalendar cal = new java.util.GregorianCalendar();
					cal.setTime(new java.util.Date(_in.readLong()));
					return cal;
				case ObjectOutputStream.ARRAY:
					System.Type et = System.Type.GetType(_in.readUTF(), true);
					System.Array a = System.Array.CreateInstance(et, _in.readInt());
					// The array is numbered before its elements are read, as the writer numbers it
					// before writing them, so an element that is a REFERENCE to the array finds
					// it.
					_read.add(a);
					for (int i = 0; i < a.Length; i++) a.SetValue(readObject(), i);
					return a;
				case ObjectOutputStream.STREAMABLE:
					// The true argument lets a non-public parameterless constructor be used.
					Streamable st = (Streamable)System.Activator.CreateInstance(System.Type.GetType(_in.readUTF(), true), true);
					_read.add(st);
					st.readObject(this);
					return st;
				case ObjectOutputStream.THROWABLE:
					System.Type tt = System.Type.GetType(_in.readUTF(), true);
					int number = _read.size();
					// A slot is reserved before the message is read, keeping the numbering aligned
					// with the writer, which numbers the exception before its message.
					_read.add(null);
					string message = (string)readObject();
					System.Reflection.ConstructorInfo withMessage = tt.GetConstructor(new[] { typeof(string) });
					// A constructor taking a string gets the message; without one, the
					// parameterless constructor is used and the message is dropped.
					_read.set(number, withMessage != null ? withMessage.Invoke(new object[] { message }) : System.Activator.CreateInstance(tt, true));
					return _read.get(number);
				case ObjectOutputStream.FIELDS:
					System.Type ft = System.Type.GetType(_in.readUTF(), true);
					// Every field is read back below, so the object is made without running a constructor.
					object o = System.Runtime.Serialization.FormatterServices.GetUninitializedObject(ft);
					_read.add(o);
					// Fields come in ordinal name order, the same order the writer used, so each
					// value lands in its own field.
					foreach (System.Reflection.FieldInfo f in ObjectOutputStream.fields(ft))
						f.SetValue(o, readObject());
					return o;
				case ObjectOutputStream.REFERENCE:
					// The index counts arrays, streamables, throwables and field-written objects
					// in first-read order; calendars are never numbered.
					return _read.get(_in.readInt());
			}
			throw new java.io.IOException("Unknown binary stream tag " + tag);
		}
	}
}
