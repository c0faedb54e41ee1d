/*
 * Wraps a .NET exception inside a FrontendException. The constructor message goes to the base
 * class, while getMessage and ToString report the wrapped exception instead.
 */
using System;

namespace com.quavanex.catjwsinfra.catjwsitools.frontend.wsdl
{

    public class MsFrontendException
        : FrontendException

    {

        private Exception _exception;

        public MsFrontendException(string message, Exception t)
            : base(message)
        {
            _exception = t;
        }

        public override void printStackTrace()
        {
            base.printStackTrace();
        }

        public override void printStackTrace(global::java.io.PrintStream s)
        {
            base.printStackTrace(s);
        }

        public override string getMessage()
        {
            // Returns the wrapped exception's Message, not the constructor message, so t must not
            // be null.
            return _exception.Message;
        }

        public override string ToString()
        {
            // For a wrapped exception whose Message is "bad", the text is "MsFrontendException:bad
            // [", then the wrapped exception's ToString text, then "]".
            return new global::java.lang.StringBuffer().append("MsFrontendException:").append(getMessage()).append(" [").append(_exception.ToString()).append("]").ToString();
        }

        [global::com.ms.vjsharp.cor.JavaThrownExceptions((new string[] {
    "1;java/lang/CloneNotSupportedException;"
}))]
        [global::com.ms.vjsharp.cor.JavaFlags(4227077)]
        public override object MemberwiseClone()
        {
            global::com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
    }

}
