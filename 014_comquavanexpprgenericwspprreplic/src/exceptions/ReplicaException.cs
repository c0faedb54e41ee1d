// Used by 014 (Instance.cs names it beside the other replica exceptions).
namespace com.quavanex.pprgenericws.pprreplica.exceptions {
    /// <summary>
    /// Unchecked error of the replica model.
    /// </summary>
    public class ReplicaException : java.lang.RuntimeException {
        public ReplicaException() {
        }
        public ReplicaException(string arg0) : base(arg0) {
        }
    }
}
