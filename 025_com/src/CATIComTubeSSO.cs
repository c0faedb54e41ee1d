/*
 * Declares a pair of byte-level hooks. BeforeSend produces a byte array, and ValidateReply
 * receives a reply buffer to check, which it may reject by throwing CATComSidlTubeException.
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
                /// <summary>
                /// Tube SSO interface.
                /// </summary>
                [JavaInterface]
                public interface CATIComTubeSSO
                {
                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    sbyte[] BeforeSend();

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    void ValidateReply(sbyte[] iBuff);
                }
            }
        }
    }
}
