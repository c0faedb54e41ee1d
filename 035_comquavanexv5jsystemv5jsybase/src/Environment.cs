/*
 * Keeps a process-wide list of install directories. initFromCommandLine reads the CATInstallPath
 * value from the -D arguments and splits it at the platform path separator into an array, which
 * other code reads through getConcatenationPathes. The string and the array are static and shared
 * by all callers.
 */
using System;
using com.ms.vjsharp.lang;
using com.quavanex.v5jsystem.v5jsybase;


namespace com.quavanex.v5jsystem.v5jsybase {
    public sealed class Environment {
        private static string _concatenation;
        private static int _concatCount;
        private static string[] _concat;
        private Environment() {
        }
        public static string getConcatenation() => _concatenation;
        public static string[] getConcatenationPathes() => _concat;
        public static void initFromCommandLine(string[] iArgs) {
            java.util.Properties properties = PlatformUtils.getSystemProperties(iArgs);
            _concatenation = properties.getProperty("CATInstallPath");
            updateConcatenation();
        }
        public static void setConcatenation(string iValue) => _concatenation = iValue;
        /// <summary>
        /// Counts separators first so the array is sized exactly, then copies each segment. n
        /// separators give n+1 entries: on a ':' platform "a:b:" yields "a", "b" and an empty last
        /// entry, and an empty string yields one empty entry.
        /// </summary>
        private static void updateConcatenation() {
            _concatCount = 0;
            // A missing property leaves the array null, which ExtendedProperties checks for before
            // searching.
            if (_concatenation == null) _concat = null; else {
                int length = com.ms.vjsharp.lang.StringImpl.length(_concatenation);
                _concatCount = 1;
                int index;
                for (index = 0; index < length; index++) if (com.ms.vjsharp.lang.StringImpl.charAt(_concatenation, index) == java.io.File.pathSeparatorChar) _concatCount++;
                int start, pathIndex, position;
                _concat = new string[_concatCount];
                start = 0;
                pathIndex = 0;
                for (position = 0; position < length; position++) if (com.ms.vjsharp.lang.StringImpl.charAt(_concatenation, position) == java.io.File.pathSeparatorChar) {
                    _concat[pathIndex] = com.ms.vjsharp.lang.StringImpl.substring(_concatenation, start, position);
                    pathIndex++;
                    start = position + 1;
                }
                _concat[pathIndex] = com.ms.vjsharp.lang.StringImpl.substring(_concatenation, start, length);
            }
        }
    }
}
