/*
 * Defines an unchecked exception derived from java.lang.RuntimeException, distinct from
 * System.IndexOutOfRangeException, so handlers for the system type do not catch it.
 */
namespace com.quavanex.pprgenericws.pprreplica.exceptions {
    public class IndexOutOfRangeException : java.lang.RuntimeException {
        public IndexOutOfRangeException() {
        }
        public IndexOutOfRangeException(string s) : base(s) {
        }
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        [com.ms.vjsharp.cor.JavaFlags(4227077)]
        public override object MemberwiseClone() {
            // The clone call runs before the base copy, which is what gets returned.
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
    }
}
