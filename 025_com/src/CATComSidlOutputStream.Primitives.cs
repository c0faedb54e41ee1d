using com.ms.vjsharp.cor;
namespace com
{
    namespace quavanex
    {
        namespace v5jsystem
        {
            namespace sidltube
            {
                /// <summary>
                /// The integer primitives the string and double helpers are built on; each tube
                /// transport supplies them.
                /// </summary>
                public abstract partial class CATComSidlOutputStream
                {
                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public abstract void WriteInt(int iValue);

                    [JavaThrownExceptions("1;com/quavanex/v5jsystem/sidltube/CATComSidlTubeException;")]
                    public abstract void WriteLong(long iValue);
                }
            }
        }
    }
}
