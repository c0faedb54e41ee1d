using System;
using com.ms.vjsharp.cor;

namespace com.quavanex.v5jsystem.v5jsymonitor
{
    public class CATMonitorUtil
    {
        private static char[] alphabet;
        private static sbyte[] codes;
        public CATMonitorUtil()
        {
        }
        [JavaFlags(4227077)]
        [JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        public virtual Object MemberwiseClone()
        {
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
        [JavaFlags(4227073)]
        public override string ToString() { return com.ms.vjsharp.lang.ObjectImpl.jloToString(this); }
    }
}
