/*
 * Defines an unchecked exception derived from java.lang.RuntimeException, distinct from
 * System.ArgumentNullException, with only a parameterless constructor and so no message of its
 * own.
 */
namespace com.quavanex.pprgenericws.pprreplica.exceptions {
    public class ArgumentNullException : java.lang.RuntimeException {
        public ArgumentNullException() {
        }
        [com.ms.vjsharp.cor.JavaFlags(4227077)]
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        public override object MemberwiseClone() {
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
    }
}
