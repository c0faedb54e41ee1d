/*
 * Encodes text for sending: pack turns a string into its UTF-8 bytes and writes them in base 64
 * with the standard alphabet and '=' padding.
 */
using System;
using com.ms.vjsharp.cor;

namespace com.quavanex.catjsystem.catjsymonitor
{
    public class CATMonitorUtil
    {
        private static char[] alphabet = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/".ToCharArray();
        private static sbyte[] codes;
        public CATMonitorUtil()
        {
        }
        // packs a dump for the wire: its UTF-8 bytes in base 64 over alphabet
        public static String pack(String s)
        {
            byte[] data = System.Text.Encoding.UTF8.GetBytes(s);
            // Every 3 bytes become 4 characters, rounded up, e.g. 5 bytes take 8 characters.
            System.Text.StringBuilder sb = new System.Text.StringBuilder((data.Length + 2) / 3 * 4);
            for (int i = 0; i < data.Length; i += 3)
            {
                // Packs up to three bytes into a 24-bit number, filling missing bytes with zero.
                // For the single byte 77 ('M'), n is 77 << 16.
                int n = data[i] << 16 | (i + 1 < data.Length ? data[i + 1] << 8 : 0) | (i + 2 < data.Length ? data[i + 2] : 0);
                sb.Append(alphabet[n >> 18 & 63]).Append(alphabet[n >> 12 & 63]);
                // Each missing input byte turns its output slot into '=', so 'M' gives indexes 19
                // and 16, written as "TQ==".
                sb.Append(i + 1 < data.Length ? alphabet[n >> 6 & 63] : '=').Append(i + 2 < data.Length ? alphabet[n & 63] : '=');
            }
            return sb.ToString();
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
