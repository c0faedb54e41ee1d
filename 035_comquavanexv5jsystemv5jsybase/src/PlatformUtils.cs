/*
 * Builds a Properties table from Java-style -Dkey=value command-line arguments and ignores every
 * other argument.
 */
using com.ms.vjsharp.lang;
using com.quavanex.v5jsystem.v5jsybase;

namespace com.quavanex.v5jsystem.v5jsybase {
    public sealed class PlatformUtils {
        public static java.util.Properties getSystemProperties(string[] iArgs) {
            java.util.Properties properties = new java.util.Properties();
            int count = iArgs.Length;
            for (int index = 0; index < count; index++) {
                string arg = iArgs[index];
                if (com.ms.vjsharp.lang.StringImpl.startsWith(arg, "-D")) {
                    // The search starts after the -D prefix. equalsIndex > 2 rejects both a
                    // missing '=' (-1) and an empty key, so -Dx=1 gives key x with value 1, while
                    // -D=1 is skipped.
                    int equalsIndex = com.ms.vjsharp.lang.StringImpl.indexOf(arg, "=", 2);
                    if (equalsIndex > 2) {
                        string key = com.ms.vjsharp.lang.StringImpl.substring(arg, 2, equalsIndex);
                        // Everything after the first '=' is the value, so -Da=b=c stores a → b=c.
                        // A later duplicate key replaces the earlier one.
                        string value = com.ms.vjsharp.lang.StringImpl.substring(arg, equalsIndex + 1);
                        properties.put(key, value);
                    }
                }
            }
            return properties;
        }
    }
}
