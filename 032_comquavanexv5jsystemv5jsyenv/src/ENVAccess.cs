/*
 * Reads one process environment variable by name through the .NET Environment API.
 */
using System;
using global::com.ms.vjsharp.cor;

namespace com.quavanex.v5jsystem.v5jsyenv
{


public class ENVAccess
{
    /// <summary>
    /// Returns null when the variable is not defined, while a null name makes
    /// GetEnvironmentVariable throw ArgumentNullException.
    /// </summary>
    public static string getEnv(string iName) { return global::System.Environment.GetEnvironmentVariable(iName); }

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
