/*
 * Sorts an object array in place using a caller-supplied IComparable. It wraps that comparer in a
 * private IComparer adapter and hands the adapter to Array.Sort. The adapter forwards every
 * comparison unchanged, so the resulting order, and any exception, comes from the caller's compare
 * method.
 */
using System;
using global::com.ms.vjsharp.cor;

namespace com.quavanex.v5jsystem.v5jsyenv
{


public class ArrayUtils
{
    /// <summary>
    /// Adapter that lets Array.Sort call IComparable.compare, where a negative, zero or positive
    /// result means less, equal or greater.
    /// </summary>
    [JavaInterfaces("1;System/Collections/IComparer;")]
    [JavaFlags(58)]
    private sealed class Comparer : global::System.Collections.IComparer
    {
        private readonly IComparable _cmp;

        [JavaFlags(0)]
        public Comparer(IComparable iCmp)
        {
            _cmp = iCmp;
        }

        [JavaFlags(17)]
        public int Compare(object iObj1, object iObj2)
        {
            return _cmp.compare(iObj1, iObj2);
        }

        [JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        [JavaFlags(4227077)]
        public Object MemberwiseClone()
        {
            global::com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }

        [JavaFlags(4227073)]
        public override String ToString()
        {
            return global::com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
        }
    }

    /// <summary>
    /// A new adapter is built for each call, and iCmp is not checked here, so a null comparer only
    /// fails when Array.Sort first compares two elements.
    /// </summary>
    public static void sort(object[] ioArray, IComparable iCmp) { global::System.Array.Sort(ioArray, new ArrayUtils.Comparer(iCmp)); }

    [JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
    [JavaFlags(4227077)]
    public virtual Object MemberwiseClone()
    {
        global::com.ms.vjsharp.lang.ObjectImpl.clone(this);
        return base.MemberwiseClone();
    }

    [JavaFlags(4227073)]
    public override String ToString()
    {
        return global::com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
    }
}
}
