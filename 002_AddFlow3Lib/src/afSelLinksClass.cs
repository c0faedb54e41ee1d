/*
 * Coclass wrapper for a selected-link collection. Unlike afLinksClass, Add and Remove take the
 * link interface itself rather than a variant index, and Item takes an int, so lookup here is by
 * position only.
 */
namespace AddFlow3Lib
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("DCEA6182-FC8A-11D2-BEDB-D45037F0584F"), DefaultMember("Item"), TypeLibType((short) 2), ComImport, ClassInterface((short) 0)]
    public class afSelLinksClass : ISelLinks, afSelLinks, IEnumerable
    {
        /// <summary>
        /// The DispIds differ from those in afLinksClass: here Add is 2 and Clear is 3, while there
        /// Clear is 2 and Add is 3. Member declarations therefore cannot be copied between the two
        /// classes without changing their ids.
        /// </summary>
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        public virtual extern void Add([In, MarshalAs(UnmanagedType.Interface)] afLink link);
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
        public virtual extern void Clear();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4), PreserveSig]
        public virtual extern void Remove([In, MarshalAs(UnmanagedType.Interface)] afLink link);
        /// <summary>
        /// Item uses DispId 0 and an int parameter, so default-member access on this collection
        /// takes a numeric position.
        /// </summary>
        [DispId(0), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern afLink Item([In] int Index);
        /// <summary>
        /// Enumeration uses DispId -4 and the same marshaler as the other collections, giving a
        /// managed IEnumerator.
        /// </summary>
        [DispId(-4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern IEnumerator GetEnumerator();
    }
}
