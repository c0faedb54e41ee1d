/*
 * Carries front-end failures as a CompilerException subtype, built either from a message alone or
 * from a message plus an underlying Throwable cause.
 */
namespace com.quavanex.catjwsinfra.catjwsitools.frontend
{
    /// <summary> Base class for all Front-end Exceptions</summary>
    public class FrontendException : CompilerException
    {
        public FrontendException(System.String message) : base(message)
        {
        }

        public FrontendException(System.String message, global::java.lang.Throwable cause) : base(message, cause)
        {
        }
    }
}
