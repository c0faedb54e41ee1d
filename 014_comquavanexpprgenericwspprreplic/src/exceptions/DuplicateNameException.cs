/*
 * Defines an unchecked exception derived from java.lang.RuntimeException, built empty or with a
 * message that the base constructor stores.
 */
namespace com.quavanex.pprgenericws.pprreplica.exceptions {
    public class DuplicateNameException : java.lang.RuntimeException {
        public DuplicateNameException() {
        }
        public DuplicateNameException(string arg0) : base(arg0) {
        }
        [com.ms.vjsharp.cor.JavaFlags(4227077)]
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        public override object MemberwiseClone() {
            // ObjectImpl.clone runs first and its result is ignored; the returned object comes
            // from the base copy.
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
    }
}
