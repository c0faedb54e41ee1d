/*
 * Wraps a System.Array and offers rank, first-dimension length and two-index get and set access.
 * When no array was given, the methods return -1 or null instead of touching it.
 */
namespace com.quavanex.selveto.ipdutilities
{
	using System;

	using com.ms.vjsharp.cor;
	using com.ms.vjsharp.lang;

	public class IPDArray
	{
		private System.Array _array;

		private IPDArray() : base()
		{
		}

		public IPDArray(System.Array iArray) : base()
		{
			_array = iArray;
		}

		public virtual int getRank()
		{
			if (_array == null)
				return -1;
			return _array.Rank;
		}

		public virtual int getLength()
		{
			if (_array == null)
				return -1;
			return _array.GetLength(0);
		}

		/// <summary>
		/// Reads element [iIndex, iDimension], so the wrapped array must have rank 2; any other
		/// rank makes GetValue throw.
		/// </summary>
		public virtual object getValue(int iIndex, int iDimension)
		{
			if (_array == null)
				return null;
			return _array.GetValue(new int[]{iIndex, iDimension});
		}

		public virtual object setValue(object iValue, int iIndex, int iDimension)
		{
			if (_array == null)
				return null;
			_array.SetValue(iValue, new int[]{iIndex, iDimension});
			// Reads the element back after writing it, so the caller gets the value as the array
			// now holds it.
			return _array.GetValue(new int[]{iIndex, iDimension});
		}

		public virtual System.Array getSystemArray()
		{
			return _array;
		}

		[JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		[JavaFlags(4227077)]
		public virtual Object MemberwiseClone()
		{
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}

		[JavaFlags(4227073)]
		public override System.String ToString()
		{
			return ObjectImpl.jloToString(this);
		}
	}
}
