/*
 * Defines an unchecked exception derived from java.lang.RuntimeException, created either without a
 * message or with one passed to the base constructor.
 */
namespace com.quavanex.pprgenericws.pprreplica.exceptions {
    public class LengthConstraintException : java.lang.RuntimeException {
        public LengthConstraintException() {
        }
        public LengthConstraintException(string arg0) : base(arg0) {
        }
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        [com.ms.vjsharp.cor.JavaFlags(4227077)]
        public override object MemberwiseClone() {
            // If ObjectImpl.clone throws, no copy is made; otherwise the base copy is returned.
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
    }
}
