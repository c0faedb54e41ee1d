/*
 * Coclass wrapper for a selected-node collection. Add and Remove take a node interface directly,
 * and Item takes an int position, which mirrors afSelLinksClass rather than the variant-indexed
 * afNodesClass.
 */
namespace AddFlow3Lib
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, DefaultMember("Item"), Guid("8BB18202-FC38-11D2-BEDB-F87C32475FF1"), ClassInterface((short) 0), TypeLibType((short) 2)]
    public class afSelNodesClass : ISelNodes, afSelNodes, IEnumerable
    {
        /// <summary>
        /// The ids follow the selected-link collection, with Add as 2, Clear as 3 and Remove as 4,
        /// not the order used by afNodesClass, where Clear is 2 and Add is 3.
        /// </summary>
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        public virtual extern void Add([In, MarshalAs(UnmanagedType.Interface)] afNode node);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(3)]
        public virtual extern void Clear();
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
        public virtual extern void Remove([In, MarshalAs(UnmanagedType.Interface)] afNode node);
        /// <summary>
        /// Item has DispId 0 and an int index, so default-member access here is by numeric position
        /// only.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern afNode Item([In] int Index);
        /// <summary>
        /// DispId -4 and the enumerator marshaler let foreach iterate the selected nodes through a
        /// managed IEnumerator.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-4), PreserveSig]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern IEnumerator GetEnumerator();
    }
}
