/*
 * Defines an unchecked exception derived from java.lang.RuntimeException, not
 * System.ArgumentException, so catching the latter will not catch it.
 */
namespace com.quavanex.pprgenericws.pprreplica.exceptions {
    public class ArgumentException : java.lang.RuntimeException {
        public ArgumentException() {
        }
        public ArgumentException(string arg0) : base(arg0) {
        }
        [com.ms.vjsharp.cor.JavaFlags(4227077)]
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        public override object MemberwiseClone() {
            // ObjectImpl.clone runs first and its result is discarded; if it throws, no copy is
            // made.
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
    }
}
