/*
 * Gives subclasses three shared static trace channels and the Constants interface, and routes
 * cloning and string conversion through ObjectImpl.
 */
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using com.quavanex.selveto.ipdutilities;
using com.quavanex.catjsystem;

namespace com.quavanex.selveto.ipdwsimpl
{
    [JavaInterfaces("1;com/quavanex/selveto/ipdutilities/Constants;")]
    public class IPDWebServicesBase : Constants
    {
        [JavaFlags(28)]
        public static readonly CATTrace _trace = CATTrace.getTrace(typeof(IPDWebServicesBase));

        [JavaFlags(28)]
        public static readonly CATTrace _datatrace = CATTrace.getTrace("IPDDataTrace");

        /// <summary>
        /// Like _datatrace, this channel is looked up by a fixed name, so any code requesting the
        /// same name can share it.
        /// </summary>
        [JavaFlags(28)]
        public static readonly CATTrace _replicatrace = CATTrace.getTrace("IPDReplicaTrace");

        [JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        [JavaFlags(4227077)]
        public virtual object MemberwiseClone()
        {
            // The returned copy is the shallow base MemberwiseClone, not the value of this call.
            ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }

        [JavaFlags(4227073)]
        public override string ToString()
        {
            return ObjectImpl.jloToString(this);
        }
    }
}
