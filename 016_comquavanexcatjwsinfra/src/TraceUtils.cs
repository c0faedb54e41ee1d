namespace com.quavanex.catjwsinfra {
    using System;
    using System.Diagnostics;
    using java.io;
    using java.util;
    using com.quavanex.catjsystem;

    /// <summary>
    /// Utility class for easy tracing.
    /// </summary>
    public sealed class TraceUtils {
        /// <summary>
        /// Private constructor prevents from creating instances of this class.
        /// </summary>
        private TraceUtils() {
        }

        /// <summary>
        /// Gets the name of the function calling this code.
        /// </summary>
        /// <returns>Name of the calling function.</returns>
        private static String getCurrentMethodName() {
            String methodName = null;

            try {
                // Gets the stack trace.
                ByteArrayOutputStream buffer = new ByteArrayOutputStream();
                PrintWriter writer = new PrintWriter(buffer);
                // The Throwable's stack trace is printed and parsed to find the method two frames
                // above this one, the caller of traceX.
                new java.lang.Throwable().printStackTrace(writer);
                writer.flush();
                String stackTrace = buffer.ToString();
                writer.close();

                StringTokenizer stk = new StringTokenizer(stackTrace, "\n");
                // The first token is the exception header. Tokens two to four are the frames for
                // this method, the traceX helper and its caller, so the fourth line names the
                // caller.
                String line = stk.nextToken();
                line = stk.nextToken();
                line = stk.nextToken();
                line = stk.nextToken();
                // The second token after splitting on space, '<' or '(' is the method name that
                // follows "at".
                stk = new StringTokenizer(line.Trim(), " <(");
                methodName = stk.nextToken();
                methodName = stk.nextToken();
                methodName = methodName + "(): ";
            }
            catch(System.Exception e) {
                // A stack shorter than expected ends up here, and the prefix becomes empty while
                // the message is still written.
                methodName = "";
            }

            return methodName;
        }

        /// <summary>
        /// Traces a runtime error with the specified message.
        /// </summary>
        /// <param name="trace">Trace to write on.</param>
        /// <param name="message">Message to trace.</param>
        public static void traceError(CATTrace trace, String message) {
            trace.println("ERROR " + getCurrentMethodName() + message);
        }

        /// <summary>
        /// Traces an exception.
        /// </summary>
        /// <param name="trace">Trace to write on.</param>
        /// <param name="t">Exception to trace.</param>
        public static void traceException(CATTrace trace, java.lang.Throwable t) {
            // The method name is looked up once here and again inside traceError, so the prefix
            // holds two names taken from different stack depths.
            traceError(trace, "EXCEPTION " + getCurrentMethodName() + "The following exception has been caught:");
            trace.printStackTrace(t);
        }

        /// <summary>
        /// Traces an information message with the specified message.
        /// </summary>
        /// <param name="trace">Trace to write on.</param>
        /// <param name="message">Message to trace.</param>
        public static void traceInfo(CATTrace trace, String message) {
            trace.println("INFO " + getCurrentMethodName() + message);
        }

        /// <summary>
        /// Traces a warning with the specified message.
        /// </summary>
        /// <param name="trace">Trace to write on.</param>
        /// <param name="message">Message to trace.</param>
        public static void traceWarning(CATTrace trace, String message) {
            trace.println("WARNING " + getCurrentMethodName() + message);
        }
    }
}
