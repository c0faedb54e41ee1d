/*
 * Contract for reading a received stream: bracketing calls (BeginStream and EndStream), a count of
 * available bytes, and typed reads of ints, doubles, UTF-8 strings and raw bytes.
 * CATComSidlInputStream implements the double and string reads on top of the int and byte reads.
 * Every operation may throw CATComSidlTubeException.
 */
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
                [JavaInterface]
                public interface CATIComSidlInputStream
                {
                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    void BeginStream();

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    int GetAvailableBytes();

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    double ReadDouble();

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    int ReadInt();

                    /// <summary>
                    /// In CATComSidlInputStream this returns null for a -1 length prefix and "" for
                    /// 0.
                    /// </summary>
                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    string ReadString();

                    /// <summary>
                    /// Fills buffer with size bytes; ReadString passes a buffer of exactly that
                    /// length.
                    /// </summary>
                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    void ReadBinary(sbyte[] buffer, int size);

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    void EndStream();
                }
            }
        }
    }
}
