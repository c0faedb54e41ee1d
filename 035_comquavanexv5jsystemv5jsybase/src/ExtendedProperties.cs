/*
 * Loads a named properties file. For each directory from Environment.getConcatenationPathes, in
 * order, it tries the resources/properties subdirectory and then two older docs locations, and the
 * first existing file is used. If none is found it falls back to a classpath resource and prints
 * warnings, and the constructor throws if that is also absent. Environment must be initialised
 * first; otherwise the path array is null and only the classpath is tried.
 */
using System;
using com.ms.vjsharp.lang;
using com.quavanex.v5jsystem.v5jsybase;

namespace com.quavanex.v5jsystem.v5jsybase {
    public sealed class ExtendedProperties {
        private readonly java.util.Properties _props;
        private ExtendedProperties() => _props = null;
        public ExtendedProperties(string iFilename) {
            java.io.InputStream stream = null;
            _props = new java.util.Properties();
            try {
                string[] paths = Environment.getConcatenationPathes();
                // With no configured paths the loop is skipped and only the classpath lookup runs.
                if (paths != null) {
                    int count = paths.Length;
                    // Each hit breaks out of the loop, so an earlier directory shadows later ones.
                    // Within one directory, resources/properties wins over docs/javacommon, which
                    // wins over docs/java.
                    for (int index = 0; index < count; index++) {
                        java.io.File file = new java.io.File(new java.lang.StringBuffer().append(paths[index]).append("/resources/properties").ToString(), iFilename);
                        if (file.exists()) {
                            stream = new java.io.BufferedInputStream(new java.io.FileInputStream(file));
                            break;
                        }
                        // Files in this older location still load, but a message points the user
                        // to resources/properties.
                        file = new java.io.File(new java.lang.StringBuffer().append(paths[index]).append("/docs/javacommon").ToString(), iFilename);
                        if (file.exists()) {
                            stream = new java.io.BufferedInputStream(new java.io.FileInputStream(file));
                            java.lang.System.@out.println(new java.lang.StringBuffer().append("Warning: deprecated location for property file: ").append(file.getAbsolutePath()).ToString());
                            java.lang.System.@out.println(new java.lang.StringBuffer().append("Property files must be in ").append(paths[index]).append("/resources/properties").ToString());
                            break;
                        }
                        file = new java.io.File(new java.lang.StringBuffer().append(paths[index]).append("/docs/java").ToString(), iFilename);
                        if (file.exists()) {
                            stream = new java.io.BufferedInputStream(new java.io.FileInputStream(file));
                            java.lang.System.@out.println(new java.lang.StringBuffer().append("Warning: deprecated location for property file: ").append(file.getAbsolutePath()).ToString());
                            java.lang.System.@out.println(new java.lang.StringBuffer().append("Property files must be in ").append(paths[index]).append("/resources/properties").ToString());
                            break;
                        }
                    }
                }
                // This warning is printed even when the resource then turns out to be missing,
                // just before the exception below.
                if (stream == null) {
                    stream = getResourceAsBufferedStream(iFilename);
                    java.lang.System.@out.println(new java.lang.StringBuffer().append("Warning: property file ").append(iFilename).append(" found using CLASSPATH").ToString());
                    java.lang.System.@out.println("Property files must be in <os>/resources/properties");
                }
                // Failure to find any source surfaces as a java.lang.Exception that carries the
                // file name.
                if (stream != null) _props.load(stream); else throw new java.lang.Exception(new java.lang.StringBuffer().append("Cannot load property file: ").append(iFilename).ToString());
            } finally {
                // The stream is closed whether loading succeeded or threw. A close error is only
                // printed, so it does not replace the original outcome.
                if (stream != null) {
                    try {
                        stream.close();
                    } catch (java.io.IOException ex) {
                        ex.printStackTrace();
                    }
                }
            }
        }
        /// <summary>
        /// Returns iDefaultValue when the key is absent from the loaded file.
        /// </summary>
        public string getProperty(string iKey, string iDefaultValue) => _props.getProperty(iKey, iDefaultValue);
        private java.io.BufferedInputStream getResourceAsBufferedStream(string iFilename) {
            java.io.BufferedInputStream bufferedStream = null;
            java.io.InputStream resourceStream = null;
            // The leading slash makes the name absolute, so it resolves from the classpath root
            // rather than relative to this class's package.
            resourceStream = com.ms.vjsharp.lang.ObjectImpl.getClass(this).getResourceAsStream(new java.lang.StringBuffer().append("/").append(iFilename).ToString());
            // Returns null when the resource does not exist, which leads the constructor to throw.
            if (resourceStream != null) bufferedStream = new java.io.BufferedInputStream(resourceStream);
            return bufferedStream;
        }
    }
}
