/*
 * Holds a 128-bit identifier in four parts: a long for the first eight hex digits, two ints for
 * the next two four-digit groups, and eight ints that are each printed as one byte. ToString
 * renders the dashed form and toCString renders a C-style brace initializer. Both pad each part to
 * a fixed width through prependZero. Equals and GetHashCode use all eleven parts, and compareTo
 * orders GUIDs by their dashed strings.
 */
using System;

using javax.xml.@namespace;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.catjwsinfra.catjwsitools.model.traversal;

namespace com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl
{
	public class GUID : global::java.lang.Comparable
	{
		/**
		*
		* FIELDS
		*/
		public long _data1;
		public int _data2;
		public int _data3;
		/// <summary>
		/// Exactly eight entries: the first two form the fourth dashed group and the other six form
		/// the fifth, two hex digits each.
		/// </summary>
		public int[] _data4;

		/**
		* CONSTRUCTORS
		* Build a UUID.
		*/	
		public GUID(long value1, int value2, int value3, int[] value4)
		{
			// Every formatter and the copy below index _data4[0] to _data4[7].
			MainUtils.assert_(value4.Length == 8);

			_data1 = value1;
			_data2 = value2;
			_data3 = value3;
			// Copying into a fresh array stops later changes to the caller's array from altering
			// this GUID's text, equality or hash.
			_data4 = new int[8];
			global::java.lang.System.arraycopy(value4, 0, _data4, 0, 8);
		}

		/**
		* OPERATIONS CREATE_UUID
		* Perform a conversion from a UUID structure to a GUID string representation.
		*/
		public override String ToString()
		{
			GUID stringUUID = this;
			// The widths 8-4-4-4-12 plus four dashes give 36 characters, the initial capacity. For
			// example, _data1 = 0x1a yields a first group of "0000001a".
			global::java.lang.StringBuffer uidBuf = new global::java.lang.StringBuffer(36);
			uidBuf.append(stringUUID.prependZero(global::java.lang.Long.toHexString(this._data1), 8));
			uidBuf.append("-");
			uidBuf.append(stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data2), 4));
			uidBuf.append("-");
			uidBuf.append(stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data3), 4));
			uidBuf.append("-");
			uidBuf.append(stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data4[0]), 2));
			uidBuf.append(stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data4[1]), 2));
			uidBuf.append("-");
			uidBuf.append(stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data4[2]), 2));
			uidBuf.append(stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data4[3]), 2));
			uidBuf.append(stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data4[4]), 2));
			uidBuf.append(stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data4[5]), 2));
			uidBuf.append(stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data4[6]), 2));
			uidBuf.append(stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data4[7]), 2));
			
			return uidBuf.ToString();
		}

		public virtual String toCString()
		{
			GUID stringUUID = this;
			// Produces text such as {0x0000001a, 0x0001, 0x0002, {0x03, 0x04, ...}}, with the
			// eight bytes nested in their own braces.
			global::java.lang.StringBuffer uidBuf = new global::java.lang.StringBuffer(81);
			uidBuf.append("{" + "0x" + stringUUID.prependZero(global::java.lang.Long.toHexString(this._data1), 8));
			uidBuf.append(", ");
			uidBuf.append("0x" + stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data2), 4));
			uidBuf.append(", ");
			uidBuf.append("0x" + stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data3), 4));
			uidBuf.append(", {");
			uidBuf.append("0x" + stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data4[0]), 2));
			uidBuf.append(", ");
			uidBuf.append("0x" + stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data4[1]), 2));
			uidBuf.append(", ");
			uidBuf.append("0x" + stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data4[2]), 2));
			uidBuf.append(", ");
			uidBuf.append("0x" + stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data4[3]), 2));
			uidBuf.append(", ");
			uidBuf.append("0x" + stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data4[4]), 2));
			uidBuf.append(", ");
			uidBuf.append("0x" + stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data4[5]), 2));
			uidBuf.append(", ");
			uidBuf.append("0x" + stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data4[6]), 2));
			uidBuf.append(", ");
			uidBuf.append("0x" + stringUUID.prependZero(global::java.lang.Integer.toHexString(this._data4[7]), 2));
			uidBuf.append("}}");
			
			return uidBuf.ToString();
		}

		public override bool Equals(Object obj)
		{
			if (obj is GUID)
			{
				GUID guid = (GUID)obj;
				// Compares _data4 element by element, so GUIDs built from different arrays holding
				// the same values are equal.
				if (guid._data1 == this._data1 && guid._data2 == this._data2 && guid._data3 == this._data3 && guid._data4[0] == this._data4[0] && guid._data4[1] == this._data4[1] && guid._data4[2] == this._data4[2] && guid._data4[3] == this._data4[3] && guid._data4[4] == this._data4[4] && guid._data4[5] == this._data4[5] && guid._data4[6] == this._data4[6] && guid._data4[7] == this._data4[7])
				{
					return true;
				}
			}
			
			return false;
		}

		public override int GetHashCode()
		{
			// XOR of all parts, keeping only the low 32 bits of _data1. Equal GUIDs share every
			// input and therefore the hash.
			return (int)this._data1 ^ this._data2 ^ this._data3 ^ this._data4[0] ^ this._data4[1] ^ this._data4[2] ^ this._data4[3] ^ this._data4[4] ^ this._data4[5] ^ this._data4[6] ^ this._data4[7];
		}

		/**
		* OPERATIONS AUXILIARY
		* Auxiliary operation used to prepend zeroes to substrings when building UUID strings.
		*/	
		private String prependZero(String string_, int size)
		{
			int length = string_.Length;

			// size cannot exceed 8 because the padding is cut from an eight-zero string.
			MainUtils.assert_((length <= size && size <= 8));
			if (length == size)
				return string_;
			else
				return new global::java.lang.StringBuffer().append("00000000".Substring(0, size - length)).append(string_).ToString();
		}

        public virtual int compareTo(Object o)
		{
			// Each part is lowercase hex at a fixed width, so when every part fits its width,
			// ordinal string order follows the parts numerically. A non-GUID argument is compared
			// through its own ToString.
			return String.CompareOrdinal(ToString(), o.ToString());
		}

		public new virtual Object MemberwiseClone()
		{
	     	com.ms.vjsharp.lang.ObjectImpl.clone(this);
	 		// base.MemberwiseClone makes a shallow copy, so the clone shares this GUID's _data4
	 		// array.
	 		return base.MemberwiseClone();
		}
    }
}
