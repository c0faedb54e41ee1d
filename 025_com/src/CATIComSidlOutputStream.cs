/*
 * Contract for writing an outgoing stream: bracketing calls (BeginStream and EndStream), plus
 * typed writes of ints, doubles, UTF-8 strings and raw bytes. CATComSidlOutputStream builds the
 * double and string writes from the int and byte writes. Every operation may throw
 * CATComSidlTubeException.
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
                public interface CATIComSidlOutputStream
                {
                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    void BeginStream();

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    void WriteDouble(double iNum);

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    void WriteInt(int iNum);

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    void WriteString(string iStr);

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    void WriteBinary(sbyte[] iBin);

                    /// <summary>
                    /// Writes iLen bytes starting at iStart; WriteString uses it with start 0 and
                    /// the full encoded length.
                    /// </summary>
                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    void WriteBinary(sbyte[] iBin, int iStart, int iLen);

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    void EndStream();
                }
            }
        }
    }
}
