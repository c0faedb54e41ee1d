/*
 * Coclass wrapper for a link object whose two extern methods, Reverse and EnsureVisible, the
 * runtime forwards to the COM object by DispId. ClassInterface 0 means no class interface is
 * generated, so callers reach the members through the implemented interfaces.
 */
namespace AddFlow3Lib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("A30CEB7C-D0FA-11D2-BEDB-873D52052A5F"), ClassInterface((short) 0), ComImport, TypeLibType((short) 2)]
    public class afLinkClass : ILink, afLink
    {
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(30)]
        public virtual extern void Reverse();
        [DispId(0x1f), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool EnsureVisible();
    }
}
