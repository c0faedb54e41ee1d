/*
 * Copies a 16-byte identifier from a native generator into a caller's sbyte array. The native call
 * fills one static buffer shared by all callers. For that reason the call and the copy happen
 * under a lock on the class object, which keeps concurrent callers from mixing their bytes.
 */
using System;
using global::com.ms.vjsharp.cor;

namespace com.quavanex.v5jsystem.v5jsyenv
{


public abstract class OID
{
    [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
    [JavaFlags(32778)]
    private static java.lang.Class classObject = java.lang.Class.FromType(typeof(OID));
    /// <summary>
    /// Shared scratch space that is only written and read while classObject is locked.
    /// </summary>
    private static byte[] _buffer = new byte[16];
    
	[System.Runtime.InteropServices.DllImport("V5JsyEnvDotNet.dll", CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
	[JavaFlags(266)]
	private static extern int getuuid(byte [] u_bits);

    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
    public static void getOID(sbyte[] tab)
    {
        lock (classObject)
        {
            getuuid(_buffer);
            // tab needs at least 16 elements or an IndexOutOfRangeException is thrown. Each byte
            // is reinterpreted as signed, so 200 becomes -56.
            for (int i = 0; i < 16; i++) tab[i] = (sbyte)_buffer[i];
        }
    }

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
