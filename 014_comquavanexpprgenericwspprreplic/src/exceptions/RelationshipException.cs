/*
 * Defines an unchecked exception derived from java.lang.RuntimeException, with an empty
 * constructor and one forwarding a message to the base.
 */
namespace com.quavanex.pprgenericws.pprreplica.exceptions {
    public class RelationshipException : java.lang.RuntimeException {
        public RelationshipException() {
        }
        public RelationshipException(string s) : base(s) {
        }
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        [com.ms.vjsharp.cor.JavaFlags(4227077)]
        public override object MemberwiseClone() {
            // ObjectImpl.clone runs first and its result is dropped; the base copy is the return
            // value.
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
    }
}
