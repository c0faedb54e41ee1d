/*
 * Holds the remote-control side of one checkpoint: a queue of commands sent to it, and the object
 * streamer used to answer them. CATMonitorManager stores an instance under its checkpoint number,
 * appends EXE commands with addCommand and notifies it. The thread waiting on the snippet reads
 * the commands back through getEvents and drops them with removeEvents. expandObject and execute
 * send their answers to the listener as GTO and RES messages tagged with the checkpoint.
 */
using System;
using System.ComponentModel;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using java.util;

namespace com.quavanex.catjsystem.catjsymonitor
{
    [JavaInterfaces("1;com/quavanex/v5jsystem/v5jsymonitor/CATIMonitorConstants;")]
    public class CATMonitorSnippet : CATIMonitorConstants
    {
        /// <summary>
        /// Null until the first command arrives; each element is an Object[] of the command string
        /// and the listener to answer.
        /// </summary>
        private Vector events;
        private CATMonitorObjectStreamer reference;
        private String ckptName;
        public CATMonitorSnippet(CATMonitorObjectStreamer reference, String ckptName)
        {
            this.reference = reference;
            this.ckptName = ckptName;
        }
        public virtual void addCommand(String cmd, CATIMonitorListener listener)
        {
            if (this.events == null)
                this.events = new Vector();
            this.events.addElement(new Object[] { cmd, listener });
        }
        public virtual void removeEvents()
        { this.events = null; }
        public virtual Enumeration getEvents()
        {
            // Returns an empty enumeration rather than null, so callers can always loop over the
            // result.
            if (this.events == null)
                return new CATMonitorSnippet.EmptyEnumeration(this);
            return this.events.elements();
        }

        // GTO: dump of the sub-object registered under the index cmd
        public virtual void expandObject(String name, String cmd, CATIMonitorListener listener)
        {
            // The trimmed command is parsed as an integer index; a non-numeric value makes
            // parseInt throw.
            listener.writeToClient(CATIMonitorConstants_Fields.GETOBJECTMARKER + name + " " + reference.stream(java.lang.Integer.parseInt(cmd.Trim())));
        }

        // EXE: cmd = method name, then quoted "type" "value" pairs; the result goes back as RES
        public virtual void execute(String cmd, CATIMonitorListener listener)
        {
            int idx = cmd.IndexOf(' ');
            // For `foo "int" "5"` the method name is "foo" and the parsed values are ["int", "5"].
            // With no space the whole command is the method name and there are no arguments.
            String[] args = parseValue(idx < 0 ? "" : cmd.Substring(idx + 1));
            // Values are taken as type/value pairs; with an odd count the last value is dropped,
            // e.g. 3 values give 1 pair.
            String[] types = new String[args.Length / 2];
            String[] values = new String[args.Length / 2];
            for (int i = 0; i < types.Length; i++)
            {
                types[i] = args[2 * i];
                values[i] = args[2 * i + 1];
            }
            String result;
            try
            {
                result = reference.executeMethod(idx < 0 ? cmd : cmd.Substring(0, idx), types, values);
            }
            catch (System.Exception e)
            {
                // A failing call still answers: the exception's message is sent as the result.
                result = ThrowableWrapper.wrapThrowable(e).getMessage();
            }
            listener.writeToClient(CATIMonitorConstants_Fields.RESULTMARKER + ckptName + " " + result);
        }

        // decode the value of an attribute (can be delimited and contain spaces or quotes)
        private String[] parseValue(String val)
        {
            // toggle is always true, so the XOR below just flips inMultiValue at each quote.
            bool toggle = true;
            Vector values = new Vector();
            bool inMultiValue = false;
            java.lang.StringBuffer currentArg = new java.lang.StringBuffer();
            for (int cur = 0; cur < val.Length; cur++)
            {
                char c = val[cur];
                // A backslash copies the next character literally, so `"a\"b"` yields `a"b`.
                if (c == '\\')
                    currentArg.append(val[++cur]);
                else if (c == '"')
                {
                    // A closing quote stores the gathered text. An opening quote starts a new
                    // buffer, so text outside quotes, such as the spaces between values, is thrown
                    // away.
                    if (inMultiValue)
                        values.addElement(currentArg.ToString());
                    else
                        currentArg = new java.lang.StringBuffer();
                    inMultiValue ^= toggle; // switch inMultiValue
                }
                else
                    currentArg.append(c);
            }
            String[] args = new String[values.size()];
            values.copyInto(args);
            return args;
        }

        [JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        [JavaFlags(4227077)]
        public virtual Object MemberwiseClone()
        {
            ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
        [JavaFlags(4227073)]
        public override string ToString() { return ObjectImpl.jloToString(this); }

        [JavaInterfaces("1;java/util/Enumeration;")]
        [JavaFlags(0x20)]
        [InnerAttribute]
        public class EmptyEnumeration : Enumeration
        {
            [EditorBrowsable(EditorBrowsableState.Never)]
            [JavaFlags(0x8002)]
            private CATMonitorSnippet snippet;
            /// <summary>
            /// Has no elements: it reports none and returns null.
            /// </summary>
            public virtual bool hasMoreElements() { return false; }
            public virtual Object nextElement() { return null; }
            public EmptyEnumeration(CATMonitorSnippet snippet) { this.snippet = snippet; if (snippet == null) ObjectImpl.getClass(snippet); }
            [JavaFlags(4227077)]
            [JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
            public virtual Object MemberwiseClone()
            {
                ObjectImpl.clone(this);
                return base.MemberwiseClone();
            }
            [JavaFlags(4227073)]
            public override string ToString() { return ObjectImpl.jloToString(this); }
        }
    }
}
