/*
 * Declares a request/reply tube that sends one byte array and returns the reply bytes.
 * CATComSidlTube implements it by delegating to a reflected transport.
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
                /// Tube interface.
                /// </summary>
                [JavaInterface]
                public interface CATIComSidlTube
                {
                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    sbyte[] Transmit(sbyte[] question);
                }
            }
        }
    }
}
