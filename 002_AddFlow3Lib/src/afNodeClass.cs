/*
 * Coclass wrapper for a node object. GetLinkedNode takes a link interface and returns a node
 * interface, and EnsureVisible returns a bool; both are forwarded by DispId to the COM object with
 * no managed logic.
 */
namespace AddFlow3Lib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("A30CEB79-D0FA-11D2-BEDB-873D52052A5F"), ClassInterface((short) 0), ComImport, TypeLibType((short) 2)]
    public class afNodeClass : INode, afNode
    {
        [DispId(0x25), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern afNode GetLinkedNode([In, MarshalAs(UnmanagedType.Interface)] afLink link);
        [DispId(0x26), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        public virtual extern bool EnsureVisible();
    }
}
