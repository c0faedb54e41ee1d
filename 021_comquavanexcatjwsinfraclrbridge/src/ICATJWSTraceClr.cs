/*
 * IUnknown COM interface for tracing: it binds to a named trace, prints lines, and reads or sets
 * the trace's active flag.
 */
using System;
using System.Runtime.InteropServices;

namespace com.quavanex.catjwsinfra.clrbridge
{
    [GuidAttribute("06b88b7a-a840-4d66-9bad-24cb5ad06809")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface ICATJWSTraceClr
    {
        void bindTo( String traceName);
	void println(String value);
	Boolean isActive();
        void setActive( Boolean value);
    }
}
