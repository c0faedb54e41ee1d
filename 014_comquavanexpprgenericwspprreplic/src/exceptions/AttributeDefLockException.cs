/*
 * Defines an unchecked exception derived from java.lang.RuntimeException, created either empty or
 * with a message handed to the base constructor.
 */
namespace com.quavanex.pprgenericws.pprreplica.exceptions {
    public class AttributeDefLockException : java.lang.RuntimeException {
        public AttributeDefLockException() {
        }
        public AttributeDefLockException(string s) : base(s) {
        }
        [com.ms.vjsharp.cor.JavaFlags(4227077)]
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        public override object MemberwiseClone() {
            // The clone call must return normally before the base copy is made and returned.
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
    }
}
