/*
 * Unix-style file helpers. Permission changes, free disk space and checksums go through native
 * functions, while access and modification times are read and written with System.IO.FileInfo as
 * whole seconds from the Unix epoch. The native-backed wrappers are serialized on one shared lock
 * object. utime reports failure through a return code, while the time getters have no error
 * handling of their own.
 */
using System;
using global::com.ms.vjsharp.cor;

namespace com.quavanex.v5jsystem.v5jsyenv
{


public abstract class FILEServices
{
    [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
    [JavaFlags(32778)]
    private static java.lang.Class classObject = java.lang.Class.FromType(typeof(FILEServices));
    /// <summary>
    /// Reference point for every time conversion here, so 86400 seconds maps to exactly one day
    /// after it, at midnight UTC.
    /// </summary>
    private static global::System.DateTime _UnixEpoch = new global::System.DateTime(1970, 1, 1, 0, 0, 0, global::System.DateTimeKind.Utc);
    /// <summary>
    /// Native entry points take strings as UTF-16, and all but getCKSum's wrapper return the native
    /// result unchanged.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("V5JsyEnvDotNet.dll", CharSet=System.Runtime.InteropServices.CharSet.Unicode, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    [JavaFlags(265)]
    public static extern int nativeChmod(string iFileFullPathName, int iFilesAccessRights);

    [System.Runtime.InteropServices.DllImport("V5JsyEnvDotNet.dll", CharSet=System.Runtime.InteropServices.CharSet.Unicode, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    [JavaFlags(265)]
    public static extern long nativeGetFreeDiskSpace(string iTargetDirectory);

    [System.Runtime.InteropServices.DllImport("V5JsyEnvDotNet.dll", CharSet=System.Runtime.InteropServices.CharSet.Unicode, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    [JavaFlags(265)]
    public static extern int nativeUtime(string isvFileFullPathName, long invLastAccessTime, long invLastModifTime);

    [System.Runtime.InteropServices.DllImport("V5JsyEnvDotNet.dll", CharSet=System.Runtime.InteropServices.CharSet.Unicode, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    [JavaFlags(265)]
    public static extern int nativeGetCKSum(string isvFileFullPathName);

    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
    public static int chmod(string iFileFullPathName, int iFilesAccessRights)
    {
        lock (classObject)
        {
            return nativeChmod(iFileFullPathName, iFilesAccessRights);
        }
    }

    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
    public static long getFreeDiskSpace(string iDirectory)
    {
        lock (classObject)
        {
            return nativeGetFreeDiskSpace(iDirectory);
        }
    }

    /// <summary>
    /// Returns 0 on success or 99 if any step throws, such as a missing file, denied access, or
    /// seconds outside the DateTime range. The access time is set first, so if that fails the
    /// modification time is left untouched.
    /// </summary>
    public static int utime(string iPathName, long iLastAccessTime, long iLastModifTime)
    {
        int vError = 0;

        try
        {
            global::System.IO.FileInfo vFile = new global::System.IO.FileInfo(iPathName);
            global::System.DateTime vAccessDate = _UnixEpoch.AddSeconds(iLastAccessTime);
            vFile.LastAccessTimeUtc = vAccessDate;

            global::System.DateTime vWriteDate = _UnixEpoch.AddSeconds(iLastModifTime);
            vFile.LastWriteTimeUtc = vWriteDate;
        }
        catch(global::System.Exception vExc)
        {
            // The stack trace goes to both the Java error and output streams before the error code
            // is returned.
            java.lang.System.err.println(vExc.StackTrace);
            java.lang.System.@out.println(vExc.StackTrace);
            
            vError = 99;
        }

        return vError;
    }

    public static long getLastModifTime(string iPathName)
    {
        global::System.IO.FileInfo vFile = new global::System.IO.FileInfo(iPathName);
        global::System.DateTime vDate = vFile.LastWriteTimeUtc;
        // Fractional seconds since the epoch, where a time before the epoch gives a negative
        // value.
        global::System.TimeSpan vSpan = vDate.Subtract(_UnixEpoch);
	    double vResult = vSpan.TotalSeconds;

	    return global::com.ms.vjsharp.util.Utilities.doubleToLong(vResult); 
    }

    public static long getLastAccessTime(string iPathName)
    {
        global::System.IO.FileInfo vFile = new global::System.IO.FileInfo(iPathName);
        global::System.DateTime vDate = vFile.LastAccessTimeUtc;
        // Same conversion as getLastModifTime, applied to the last access time.
        global::System.TimeSpan vSpan = vDate.Subtract(_UnixEpoch);
	    double vResult = vSpan.TotalSeconds;

	    return global::com.ms.vjsharp.util.Utilities.doubleToLong(vResult); 
    }

    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
    public static long getCKSum(string iPathName)
    {
        lock (classObject)
        {
            long vResult = nativeGetCKSum(iPathName);
            // The native checksum is a signed 32-bit value, and adding 2^32 to a negative one
            // reads it as unsigned. For example, -1 becomes 4294967295, so the result always lies
            // between 0 and 4294967295.
            if (vResult < 0) vResult = 0x100000000L + vResult;
            
            return vResult; 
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
