/*
 * Declares a tube that exposes separate stream objects, one for writing the query and one for
 * reading the answer. CATComSidlStreamTube implements it by forwarding to a transport class loaded
 * by reflection.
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
                /// Stream tube interface.
                /// </summary>
                [JavaInterface]
                public interface CATIComSidlStreamTube
                {
                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    CATIComSidlOutputStream GetQueryStream();

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    CATIComSidlInputStream GetAnswerStream();
                }
            }
        }
    }
}
