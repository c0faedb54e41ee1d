/*
 * Reports the native library's version, release, service pack and hot-fix numbers, and its build
 * date. The four numbers are passed straight through. The build date string is cut at fixed
 * character positions and assembled into a java.util.Date with a default Calendar, so the result
 * uses that calendar's time zone.
 */
using System;
using global::com.ms.vjsharp.cor;

namespace com.quavanex.v5jsystem.v5jsyenv
{


public class Version
{
    [System.Runtime.InteropServices.DllImport("V5JsyEnvDotNet.dll", CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    [JavaFlags(266)]
    private static extern int getNativeVersion();
    
    [System.Runtime.InteropServices.DllImport("V5JsyEnvDotNet.dll", CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    [JavaFlags(266)]
    private static extern int getNativeRelease();
       
	[System.Runtime.InteropServices.DllImport("V5JsyEnvDotNet.dll", CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
	[JavaFlags(266)]
	private static extern int getNativeServicePack();

	[System.Runtime.InteropServices.DllImport("V5JsyEnvDotNet.dll", CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
	[JavaFlags(266)]
	private static extern int getNativeHotFix();
       
	[System.Runtime.InteropServices.DllImport("V5JsyEnvDotNet.dll", CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
	[JavaFlags(266)]
	private static extern string getNativeBuildDate();
       
    /// <summary>
    /// These four getters return the native integers unchanged.
    /// </summary>
    public static int getVersion() { return getNativeVersion(); }
    
    public static int getRelease() { return getNativeRelease(); }
    
    public static int getServicePack() { return getNativeServicePack(); }
    
    public static int getHotFix() { return getNativeHotFix(); }
    
    public static global::java.util.Date getBuildDate()
    {
        string vResult = getNativeBuildDate();

        // An empty string is replaced by a fixed default with the same layout. A non-empty string
        // shorter than 16 characters makes Substring throw.
        if (vResult.Length == 0) vResult = "01-01-2000.00.00";

        java.util.Calendar vCalendar = java.util.Calendar.getInstance();
        
        // month value starts at 0 in Java
        int vYear  = java.lang.Integer.parseInt(vResult.Substring(6, 4));
        // For the default text, offset 0 yields "01", which becomes month 0 after the subtraction.
        int vMonth = java.lang.Integer.parseInt(vResult.Substring(0, 2)) - 1;
        int vDay   = java.lang.Integer.parseInt(vResult.Substring(3, 2));        
        // Offsets 11 and 14 skip the separators after the year and after the hour.
        int vHour  = java.lang.Integer.parseInt(vResult.Substring(11, 2));
        int vMin   = java.lang.Integer.parseInt(vResult.Substring(14, 2));
        
        // Seconds are forced to 0, so the returned time has minute precision from the string.
        vCalendar.@set(vYear, vMonth, vDay, vHour, vMin, 0);    
        
        return vCalendar.getTime();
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
