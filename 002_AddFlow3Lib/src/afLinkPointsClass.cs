/*
 * Coclass wrapper for a link's point collection, offering Clear, Remove by int index, Add from an
 * x and y pair, and enumeration. Every member is extern and forwarded to the COM object, which
 * decides the index base, the bounds and what happens on a bad index.
 */
namespace AddFlow3Lib
{
    using System;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("A30CEB88-D0FA-11D2-BEDB-873D52052A5F"), ClassInterface((short) 0), ComImport, TypeLibType((short) 2)]
    public class afLinkPointsClass : ILinkPoints, afLinkPoints, IEnumerable
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2), PreserveSig]
        public virtual extern void Clear();
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
        public virtual extern void Remove([In] int Index);
        /// <summary>
        /// Add returns the point as a COM interface pointer rather than a managed value, so changes
        /// made through it act on the COM object.
        /// </summary>
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern afLinkPoint Add([In] float x, [In] float y);
        /// <summary>
        /// DispId -4 is the standard COM id for a collection's enumerator. The custom marshaler
        /// wraps the returned IEnumVARIANT as a managed IEnumerator, which is what lets foreach
        /// walk the collection.
        /// </summary>
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern IEnumerator GetEnumerator();
    }
}
