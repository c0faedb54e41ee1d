/*
 * Holds a fixed set of access-mode instances, compared by reference, and maps them to and from
 * their stored text and their position in the private _acc array. Every lookup scans _acc linearly
 * and returns null or -1 when nothing matches.
 */
namespace com.quavanex.pprgenericws.pprreplica.dsattributes {
    public sealed class AccessMode {
        public static readonly AccessMode Read;
        public static readonly AccessMode Write;
        public static readonly AccessMode ReadWrite;
        private static AccessMode[] _acc;
        private string access;
        private AccessMode(string access) => this.access = access;
        public override string ToString() => access;
        public static AccessMode getAccessModeFromXsd(string xsd) {
            for (int index = 0; index < _acc.Length; index++) if (com.ms.vjsharp.lang.StringImpl.equals(_acc[index].access, xsd)) return _acc[index];
            return null;
        }
        public static int indexOf(AccessMode mode) {
            for (int index = 0; index < _acc.Length; index++) if (_acc[index] == mode) return index;
            return -1;
        }
        /// <summary>
        /// Only a negative index yields null; an index at or past _acc.Length goes straight to the
        /// array and fails with its bounds error.
        /// </summary>
        public static AccessMode getItem(int i) => i >= 0 ? _acc[i] : null;
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        [com.ms.vjsharp.cor.JavaFlags(4227077)]
        public object MemberwiseClone() {
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
    }
}
