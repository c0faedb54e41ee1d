/*
 * Wraps a string identifier that can be checked on construction against two accepted layouts, one
 * of 35 characters and one of 36. Each character position has its own row in a lookup table of
 * allowed characters, and any mismatch throws a RuntimeException whose message includes the
 * rejected string.
 */
namespace com.quavanex.pprgenericws.pprreplica.dsattributes {
    public class Uuid {
        private static readonly bool[] hex;
        private static readonly bool[] minus;
        private const int LENGTH_AIX = 35;
        private static readonly bool[][] table_AIX;
        private const int LENGTH_WINDOWS = 36;
        private static readonly bool[][] table_WINDOWS;
        private string uuid;
        /// <summary>
        /// With bVerif false the string is stored unchecked, so getUuid can later return text that
        /// verifySyntax would reject.
        /// </summary>
        public Uuid(string s, bool bVerif) {
            if (bVerif) verifySyntax(s);
            uuid = s;
        }
        public virtual string getUuid() => uuid;
        private void verifySyntax(string s) {
            // Length alone picks the table: a 35-character string is checked against table_AIX, a
            // 36-character one against table_WINDOWS, and any other length, such as 34, is
            // rejected without looking at its characters.
            if (com.ms.vjsharp.lang.StringImpl.length(s) == LENGTH_AIX) {
                for (int pos = 0; pos < LENGTH_AIX; pos++) {
                    char c = com.ms.vjsharp.lang.StringImpl.charAt(s, pos);
                    // Characters above 127 are rejected before the table lookup, so each table row
                    // needs 128 entries, indexed by character code.
                    if (c < '\0' || c > 127) throw new java.lang.RuntimeException(new java.lang.StringBuffer().append("invalid uuid ").append(s).ToString());
                    if (!table_AIX[pos][c]) throw new java.lang.RuntimeException(new java.lang.StringBuffer().append("invalid uuid ").append(s).ToString());
                }
            } else if (com.ms.vjsharp.lang.StringImpl.length(s) == LENGTH_WINDOWS) {
                for (int pos = 0; pos < LENGTH_WINDOWS; pos++) {
                    char c = com.ms.vjsharp.lang.StringImpl.charAt(s, pos);
                    if (c < '\0' || c > 127) throw new java.lang.RuntimeException(new java.lang.StringBuffer().append("invalid uuid ").append(s).ToString());
                    if (!table_WINDOWS[pos][c]) throw new java.lang.RuntimeException(new java.lang.StringBuffer().append("invalid uuid ").append(s).ToString());
                }
            } else throw new java.lang.RuntimeException(new java.lang.StringBuffer().append("invalid uuid ").append(s).ToString());
        }
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        [com.ms.vjsharp.cor.JavaFlags(4227077)]
        public virtual object MemberwiseClone() {
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
        [com.ms.vjsharp.cor.JavaFlags(4227073)]
        public override string ToString() => com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
    }
}
