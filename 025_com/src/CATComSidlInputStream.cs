/*
 * Abstract base for reading typed values from a received byte stream. Subclasses supply the raw
 * primitives (BeginStream, EndStream, GetAvailableBytes, ReadBinary and the integer reads), and
 * this class builds ReadDouble and ReadString on top of them. ReadString expects the layout that
 * CATComSidlOutputStream.WriteString produces: an int length prefix followed by that many UTF-8
 * bytes.
 */
using System;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
namespace com
{
    namespace quavanex
    {
        namespace v5jsystem
        {
            namespace sidltube
            {
                /// <summary>
                /// Implement methods for reception data functions.
                /// </summary>
                [JavaInterfaces("1;com/quavanex/v5jsystem/sidltube/CATIComSidlInputStream;")]
                public abstract partial class CATComSidlInputStream : CATIComSidlInputStream
                {
                    public CATComSidlInputStream()
                    {
                    }

                    /// <summary>
                    /// Calls ObjectImpl.clone on this before returning the shallow copy from the
                    /// base class; the attribute declares that CloneNotSupportedException may be
                    /// thrown.
                    /// </summary>
                    [JavaFlags(4227077), JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
                    public virtual object MemberwiseClone()
                    {
                        ObjectImpl.clone(this);
                        return base.MemberwiseClone();
                    }

                    [JavaFlags(4227073)]
                    public override string ToString() => ObjectImpl.jloToString(this);

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public abstract void BeginStream();

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public abstract void EndStream();

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public abstract int GetAvailableBytes();

                    [JavaFlags(17), JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public double ReadDouble()
                    {
                        // Reinterprets the 64 bits from ReadLong as an IEEE 754 double, the
                        // inverse of doubleToLongBits in WriteDouble, so both ends must use the
                        // same long byte order.
                        return java.lang.Double.longBitsToDouble(this.ReadLong());
                    }

                    [JavaFlags(17), JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public string ReadString()
                    {
                        // The prefix counts UTF-8 bytes, not characters: a prefix of 2 may decode
                        // to the single character "é".
                        int length = this.ReadInt();
                        // A prefix of -1 is the marker WriteString sends for a null string.
                        if (length == -1)
                        {
                            return null;
                        }
                        // A zero prefix yields an empty string without calling ReadBinary.
                        if (length == 0)
                        {
                            return "";
                        }
                        int size = length;
                        // Any other negative prefix, for example -5, cannot size a buffer and is
                        // rejected.
                        if (size < 0)
                        {
                            throw new java.lang.NegativeArraySizeException();
                        }
                        sbyte[] buffer = new sbyte[size];
                        // ReadBinary must fill all length bytes, or the decoded text is cut short
                        // or padded with zeros.
                        this.ReadBinary(buffer, length);
                        string text = null;
                        try
                        {
                            text = com.ms.vjsharp.lang.StringImpl.createString(buffer, "UTF8");
                        }
                        catch (java.io.UnsupportedEncodingException)
                        {
                            // An encoding failure is turned into the tube's own exception, with
                            // "ReadString" as the message id.
                            throw new CATComSidlTubeException("CATComSidlTubeException", "ReadString");
                        }
                        return text;
                    }

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public abstract void ReadBinary(sbyte[] buffer, int size);
                }
            }
        }
    }
}
