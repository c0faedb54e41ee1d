/*
 * Wraps one value (a primitive, string, calendar, array or Replica) in a mutable object, so a
 * callee can set a result that the caller reads back afterwards. Every class has the same shape: a
 * public field named value, a no-argument constructor that leaves the field at its type's default,
 * a constructor that sets it, and getValue/setValue. The accessors read and write the field
 * directly, with no checks, so using them or the field gives the same result.
 */
namespace com.quavanex.catjwsinfra.catjwsitype
{
	/// <summary>Out-parameter holder for a bool.</summary>
	public class BooleanHolder : Holder
	{
		/// <summary>
		/// Starts false when the no-argument constructor is used.
		/// </summary>
		public bool value;

		public BooleanHolder()
		{
		}

		public BooleanHolder(bool iValue)
		{
			// Stores the argument as given; the no-argument constructor gives the same state as
			// passing false.
			value = iValue;
		}

		public virtual bool getValue()
		{
			return value;
		}

		public virtual void setValue(bool iValue)
		{
			value = iValue;
		}
	}

	/// <summary>Out-parameter holder for a sbyte.</summary>
	public class ByteHolder : Holder
	{
		/// <summary>
		/// As an sbyte it holds -128 to 127, so an unsigned byte such as 200 must be cast in first
		/// and reads back as -56.
		/// </summary>
		public sbyte value;

		public ByteHolder()
		{
		}

		public ByteHolder(sbyte iValue)
		{
			value = iValue;
		}

		public virtual sbyte getValue()
		{
			return value;
		}

		public virtual void setValue(sbyte iValue)
		{
			value = iValue;
		}
	}

	/// <summary>Out-parameter holder for a short.</summary>
	public class ShortHolder : Holder
	{
		/// <summary>
		/// Holds -32768 to 32767 and defaults to 0.
		/// </summary>
		public short value;

		public ShortHolder()
		{
		}

		public ShortHolder(short iValue)
		{
			value = iValue;
		}

		public virtual short getValue()
		{
			return value;
		}

		public virtual void setValue(short iValue)
		{
			value = iValue;
		}
	}

	/// <summary>Out-parameter holder for a int.</summary>
	public class IntHolder : Holder
	{
		/// <summary>
		/// Defaults to 0, so a holder the callee never sets cannot be told apart from one set to 0.
		/// </summary>
		public int value;

		public IntHolder()
		{
		}

		public IntHolder(int iValue)
		{
			value = iValue;
		}

		public virtual int getValue()
		{
			return value;
		}

		public virtual void setValue(int iValue)
		{
			value = iValue;
		}
	}

	/// <summary>Out-parameter holder for a long.</summary>
	public class LongHolder : Holder
	{
		/// <summary>
		/// Defaults to 0L.
		/// </summary>
		public long value;

		public LongHolder()
		{
		}

		public LongHolder(long iValue)
		{
			value = iValue;
		}

		public virtual long getValue()
		{
			return value;
		}

		public virtual void setValue(long iValue)
		{
			value = iValue;
		}
	}

	/// <summary>Out-parameter holder for a float.</summary>
	public class FloatHolder : Holder
	{
		/// <summary>
		/// Defaults to 0.0f; setValue stores NaN and infinities unchanged.
		/// </summary>
		public float value;

		public FloatHolder()
		{
		}

		public FloatHolder(float iValue)
		{
			value = iValue;
		}

		public virtual float getValue()
		{
			return value;
		}

		public virtual void setValue(float iValue)
		{
			value = iValue;
		}
	}

	/// <summary>Out-parameter holder for a double.</summary>
	public class DoubleHolder : Holder
	{
		/// <summary>
		/// Defaults to 0.0.
		/// </summary>
		public double value;

		public DoubleHolder()
		{
		}

		public DoubleHolder(double iValue)
		{
			value = iValue;
		}

		public virtual double getValue()
		{
			return value;
		}

		public virtual void setValue(double iValue)
		{
			value = iValue;
		}
	}

	/// <summary>Out-parameter holder for a string.</summary>
	public class StringHolder : Holder
	{
		/// <summary>
		/// Null until set, so getValue on a holder made with the no-argument constructor returns
		/// null.
		/// </summary>
		public string value;

		public StringHolder()
		{
		}

		public StringHolder(string iValue)
		{
			value = iValue;
		}

		public virtual string getValue()
		{
			return value;
		}

		public virtual void setValue(string iValue)
		{
			value = iValue;
		}
	}

	/// <summary>Out-parameter holder for a java.util.GregorianCalendar.</summary>
	public class GregorianCalendarHolder : Holder
	{
		/// <summary>
		/// Keeps the calendar reference, not a copy: later changes made through another reference
		/// to the same calendar show through getValue.
		/// </summary>
		public java.util.GregorianCalendar value;

		public GregorianCalendarHolder()
		{
		}

		public GregorianCalendarHolder(java.util.GregorianCalendar iValue)
		{
			value = iValue;
		}

		public virtual java.util.GregorianCalendar getValue()
		{
			return value;
		}

		public virtual void setValue(java.util.GregorianCalendar iValue)
		{
			value = iValue;
		}
	}

	/// <summary>Out-parameter holder for a bool[].</summary>
	public class BooleanArrayHolder : Holder
	{
		/// <summary>
		/// The array reference is shared, not copied: after setValue(a), writing value[0] also
		/// changes a[0] for whoever holds a.
		/// </summary>
		public bool[] value;

		public BooleanArrayHolder()
		{
		}

		public BooleanArrayHolder(bool[] iValue)
		{
			value = iValue;
		}

		public virtual bool[] getValue()
		{
			return value;
		}

		public virtual void setValue(bool[] iValue)
		{
			value = iValue;
		}
	}

	/// <summary>Out-parameter holder for a sbyte[].</summary>
	public class ByteArrayHolder : Holder
	{
		/// <summary>
		/// Signed bytes, as the base64 helpers use. A byte[] can be reinterpreted as this type
		/// through a System.Array cast without copying.
		/// </summary>
		public sbyte[] value;

		public ByteArrayHolder()
		{
		}

		public ByteArrayHolder(sbyte[] iValue)
		{
			value = iValue;
		}

		public virtual sbyte[] getValue()
		{
			return value;
		}

		public virtual void setValue(sbyte[] iValue)
		{
			value = iValue;
		}
	}

	/// <summary>Out-parameter holder for a short[].</summary>
	public class ShortArrayHolder : Holder
	{
		/// <summary>
		/// Shares its array with the caller in the same way as the other array holders.
		/// </summary>
		public short[] value;

		public ShortArrayHolder()
		{
		}

		public ShortArrayHolder(short[] iValue)
		{
			value = iValue;
		}

		public virtual short[] getValue()
		{
			return value;
		}

		public virtual void setValue(short[] iValue)
		{
			value = iValue;
		}
	}

	/// <summary>Out-parameter holder for a int[].</summary>
	public class IntArrayHolder : Holder
	{
		/// <summary>
		/// Null by default, which differs from an empty array of length 0.
		/// </summary>
		public int[] value;

		public IntArrayHolder()
		{
		}

		public IntArrayHolder(int[] iValue)
		{
			value = iValue;
		}

		public virtual int[] getValue()
		{
			return value;
		}

		public virtual void setValue(int[] iValue)
		{
			value = iValue;
		}
	}

	/// <summary>Out-parameter holder for a long[].</summary>
	public class LongArrayHolder : Holder
	{
		/// <summary>
		/// Stores the array reference as given. A null array is accepted.
		/// </summary>
		public long[] value;

		public LongArrayHolder()
		{
		}

		public LongArrayHolder(long[] iValue)
		{
			value = iValue;
		}

		public virtual long[] getValue()
		{
			return value;
		}

		public virtual void setValue(long[] iValue)
		{
			value = iValue;
		}
	}

	/// <summary>Out-parameter holder for a float[].</summary>
	public class FloatArrayHolder : Holder
	{
		/// <summary>
		/// Stores the array reference as given. Its elements may be NaN.
		/// </summary>
		public float[] value;

		public FloatArrayHolder()
		{
		}

		public FloatArrayHolder(float[] iValue)
		{
			value = iValue;
		}

		public virtual float[] getValue()
		{
			return value;
		}

		public virtual void setValue(float[] iValue)
		{
			value = iValue;
		}
	}

	/// <summary>Out-parameter holder for a double[].</summary>
	public class DoubleArrayHolder : Holder
	{
		/// <summary>
		/// Stores the array reference as given, without a copy.
		/// </summary>
		public double[] value;

		public DoubleArrayHolder()
		{
		}

		public DoubleArrayHolder(double[] iValue)
		{
			value = iValue;
		}

		public virtual double[] getValue()
		{
			return value;
		}

		public virtual void setValue(double[] iValue)
		{
			value = iValue;
		}
	}

	/// <summary>Out-parameter holder for a string[].</summary>
	public class StringArrayHolder : Holder
	{
		/// <summary>
		/// Both the array and its elements may be null.
		/// </summary>
		public string[] value;

		public StringArrayHolder()
		{
		}

		public StringArrayHolder(string[] iValue)
		{
			value = iValue;
		}

		public virtual string[] getValue()
		{
			return value;
		}

		public virtual void setValue(string[] iValue)
		{
			value = iValue;
		}
	}

	/// <summary>Out-parameter holder for a java.util.GregorianCalendar[].</summary>
	public class GregorianCalendarArrayHolder : Holder
	{
		/// <summary>
		/// Shares both levels: the array and each calendar in it stay the caller's objects.
		/// </summary>
		public java.util.GregorianCalendar[] value;

		public GregorianCalendarArrayHolder()
		{
		}

		public GregorianCalendarArrayHolder(java.util.GregorianCalendar[] iValue)
		{
			value = iValue;
		}

		public virtual java.util.GregorianCalendar[] getValue()
		{
			return value;
		}

		public virtual void setValue(java.util.GregorianCalendar[] iValue)
		{
			value = iValue;
		}
	}

	/// <summary>Out-parameter holder for a com.quavanex.catjsystem.catjsyreplica.Replica.</summary>
	public class ReplicaHolder : Holder
	{
		/// <summary>
		/// Holds a reference to the same Replica object. Null until set.
		/// </summary>
		public com.quavanex.catjsystem.catjsyreplica.Replica value;

		public ReplicaHolder()
		{
		}

		public ReplicaHolder(com.quavanex.catjsystem.catjsyreplica.Replica iValue)
		{
			value = iValue;
		}

		public virtual com.quavanex.catjsystem.catjsyreplica.Replica getValue()
		{
			return value;
		}

		public virtual void setValue(com.quavanex.catjsystem.catjsyreplica.Replica iValue)
		{
			// Replaces the reference only; the Replica previously held is not touched.
			value = iValue;
		}
	}

}
