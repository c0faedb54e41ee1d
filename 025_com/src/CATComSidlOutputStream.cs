/*
 * Abstract base for writing typed values into an outgoing byte stream. Subclasses supply
 * BeginStream, EndStream, both WriteBinary overloads and the integer writes, and this class builds
 * WriteDouble and WriteString from them. WriteString emits an int length prefix and then the UTF-8
 * bytes, which CATComSidlInputStream.ReadString reads back, using -1 for null and 0 for an empty
 * string.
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
                /// Implement methods for sending data functions.
                /// </summary>
                [JavaInterfaces("1;com/quavanex/v5jsystem/sidltube/CATIComSidlOutputStream;")]
                public abstract partial class CATComSidlOutputStream : CATIComSidlOutputStream
                {
                    public CATComSidlOutputStream()
                    {
                    }

                    /// <summary>
                    /// Calls ObjectImpl.clone on this before returning the base shallow copy;
                    /// CloneNotSupportedException is declared.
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

                    [JavaFlags(17), JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public void WriteDouble(double iValue)
                    {
                        // Sends the raw IEEE 754 bit pattern as a long, so ReadDouble on the other
                        // side restores the exact value, including NaN payloads and -0.0.
                        long bits = java.lang.Double.doubleToLongBits(iValue);
                        this.WriteLong(bits);
                    }

                    [JavaFlags(17), JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public void WriteString(string iString)
                    {
                        // Null is encoded as the length -1 with no bytes following.
                        if (iString == null)
                        {
                            this.WriteInt(-1);
                            return;
                        }
                        // This character count is used only to detect the empty string. It is not
                        // the length that gets sent.
                        int length = com.ms.vjsharp.lang.StringImpl.length(iString);
                        if (length == 0)
                        {
                            this.WriteInt(0);
                        }
                        else
                        {
                            sbyte[] bytes = null;
                            try
                            {
                                bytes = com.ms.vjsharp.lang.StringImpl.getBytes(iString, "UTF8");
                                // The prefix is replaced by the encoded byte count: "é" is 1
                                // character but 2 UTF-8 bytes, so 2 is written.
                                length = bytes.Length;
                            }
                            catch (java.io.UnsupportedEncodingException)
                            {
                                // An encoding failure becomes a tube exception with "WriteString"
                                // as the message id.
                                throw new CATComSidlTubeException("CATComSidlTubeException", "WriteString");
                            }
                            // The prefix must come before the bytes, because the reader sizes its
                            // buffer from it.
                            this.WriteInt(length);
                            this.WriteBinary(bytes, 0, length);
                        }
                    }

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public abstract void WriteBinary(sbyte[] iBin);

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public abstract void WriteBinary(sbyte[] iBin, int iStart, int iLen);

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public abstract void EndStream();
                }
            }
        }
    }
}
