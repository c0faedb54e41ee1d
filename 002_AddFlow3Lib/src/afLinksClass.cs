/*
 * Coclass wrapper for a link collection that adds a link from a node, looks up and removes links
 * by a variant index, clears, and enumerates. DefaultMember marks Item as the default member, and
 * Item carries DispId 0, the standard value id, so late-bound callers that use the default member
 * reach Item.
 */
namespace AddFlow3Lib
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [DefaultMember("Item"), Guid("A30CEB85-D0FA-11D2-BEDB-873D52052A5F"), ComImport, ClassInterface((short) 0), TypeLibType((short) 2)]
    public class afLinksClass : ILinks, afLinks, IEnumerable
    {
        [DispId(2), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Clear();
        /// <summary>
        /// Index is marshaled as a VARIANT, so any value convertible to one can be passed. The COM
        /// object decides which kinds of value it accepts and what happens on an index that matches
        /// nothing.
        /// </summary>
        [DispId(0), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern afLink Item([In, MarshalAs(UnmanagedType.Struct)] object Index);
        /// <summary>
        /// Add takes a single node, passed as its COM interface pointer, and returns a link
        /// interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3), PreserveSig]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern afLink Add([In, MarshalAs(UnmanagedType.Interface)] afNode nodx);
        /// <summary>
        /// Remove takes the same VARIANT index form as Item, so the same index value can be used
        /// for lookup and removal.
        /// </summary>
        [DispId(4), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Remove([In, MarshalAs(UnmanagedType.Struct)] object Index);
        /// <summary>
        /// Enumeration uses the same DispId -4 and custom marshaler as the other collections, so
        /// foreach works on this class too.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-4), PreserveSig]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern IEnumerator GetEnumerator();
    }
}
