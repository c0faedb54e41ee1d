/*
 * Holds a fixed set of visibility instances, compared by reference, with lookups by stored text
 * and by position in the private _vis array, each giving null or -1 when nothing matches.
 */
namespace com.quavanex.pprgenericws.pprreplica.dsattributes {
    public sealed class Visibility {
        public static readonly Visibility Public;
        public static readonly Visibility Protected;
        public static readonly Visibility Private;
        private static Visibility[] _vis;
        private string type;
        private Visibility(string type) => this.type = type;
        public override string ToString() => type;
        public static Visibility getVisibilityFromXsd(string xsd) {
            for (int index = 0; index < _vis.Length; index++) if (com.ms.vjsharp.lang.StringImpl.equals(_vis[index].type, xsd)) return _vis[index];
            return null;
        }
        public static int indexOf(Visibility vis) {
            for (int index = 0; index < _vis.Length; index++) if (_vis[index] == vis) return index;
            return -1;
        }
        /// <summary>
        /// Only negative indexes yield null; an index at or beyond _vis.Length is passed straight
        /// to the array and fails with its bounds error.
        /// </summary>
        public static Visibility getItem(int i) => i >= 0 ? _vis[i] : null;
        [com.ms.vjsharp.cor.JavaFlags(4227077)]
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        public object MemberwiseClone() {
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
    }
}
