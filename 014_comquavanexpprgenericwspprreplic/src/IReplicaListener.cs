namespace com.quavanex.pprgenericws.pprreplica {
    [com.ms.vjsharp.cor.JavaInterface]
    public interface IReplicaListener {
        public const int ADDATTRIBUTE = 1;
        public const int REMOVEATTRIBUTE = 2;
        /// <summary>
        /// The constants name the kind of change in what; more carries an extra integer.
        /// </summary>
        void fireEvent(object source, int what, int more);
    }
}
