/*
 * Declares a callback taking a source object and two integers, plus two integer codes, 1 and 2,
 * kept in a companion static class.
 */
namespace com.quavanex.pprgenericws.pprreplica {
    [com.ms.vjsharp.cor.JavaInterface]
    public interface IReplicaListener {
        void fireEvent(object source, int what, int more);
    }
    public static class IReplicaListener_Fields {
        public const int ADDATTRIBUTE = 1;
        public const int REMOVEATTRIBUTE = 2;
    }
}
