/*
 * Defines an unchecked exception derived from java.lang.RuntimeException that can be raised bare
 * or with a message kept by the base class.
 */
namespace com.quavanex.pprgenericws.pprreplica.exceptions {
    public class ClassDefException : java.lang.RuntimeException {
        public ClassDefException() {
        }
        public ClassDefException(string s) : base(s) {
        }
        [com.ms.vjsharp.cor.JavaFlags(4227077)]
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        public override object MemberwiseClone() {
            // ObjectImpl.clone is called for its checks only; the copy returned comes from the
            // base.
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
    }
}
