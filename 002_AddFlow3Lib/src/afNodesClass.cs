/*
 * Coclass wrapper for a node collection that creates nodes from a rectangle, looks up and removes
 * them by a variant index, clears, and enumerates. As with the link collection, Item has DispId 0
 * and is the default member, so late-bound default access reaches it.
 */
namespace AddFlow3Lib
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ClassInterface((short) 0), Guid("A30CEB82-D0FA-11D2-BEDB-873D52052A5F"), TypeLibType((short) 2), DefaultMember("Item")]
    public class afNodesClass : INodes, afNodes, IEnumerable
    {
        [DispId(2), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Clear();
        /// <summary>
        /// Index travels as a VARIANT, so the accepted kinds of value and the result for an index
        /// that matches nothing are decided by the COM object.
        /// </summary>
        [DispId(0), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern afNode Item([In, MarshalAs(UnmanagedType.Struct)] object Index);
        /// <summary>
        /// The four floats are passed by value in the order Left, Top, Width, Height. Because all
        /// four share one type, swapping them at a call site still compiles, so argument order
        /// needs care.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(3)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern afNode Add([In] float Left, [In] float Top, [In] float Width, [In] float Height);
        [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        public virtual extern void Remove([In, MarshalAs(UnmanagedType.Struct)] object Index);
        /// <summary>
        /// DispId -4 together with the enumerator marshaler exposes the COM IEnumVARIANT as an
        /// IEnumerator for foreach.
        /// </summary>
        [DispId(-4), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern IEnumerator GetEnumerator();
    }
}
