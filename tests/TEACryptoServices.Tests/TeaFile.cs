/*
 * Builds a TEA file in memory. Wrap pads the UTF-8 body to whole 8-byte blocks and enciphers each
 * block in place as two big-endian 32-bit halves. It then writes the three-byte marker, the
 * space-filled description block and the body. ReadBE and WriteBE convert between bytes and the
 * 32-bit halves.
 */
using System.IO;
using System.Text;

namespace TEACryptoServices.Tests
{
    /// <summary>Writes the TEA file format the tools read: "TEA", a 0x200-byte description block, then the
    /// body enciphered in 8-byte big-endian blocks with the all-zero key (zero-padded).</summary>
    public static class TeaFile
    {
        public static byte[] Wrap(string xml, string description)
        {
            byte[] body = Encoding.UTF8.GetBytes(xml);
            // The length is rounded up to a multiple of 8; for example, 5059 bytes become 5064,
            // and the added bytes stay zero.
            byte[] padded = new byte[(body.Length + 7) / 8 * 8];
            body.CopyTo(padded, 0);
            for (int i = 0; i < padded.Length; i += 8)
            {
                // sum restarts at zero for each block, so blocks are enciphered independently and
                // identical plaintext blocks give identical output.
                uint x = ReadBE(padded, i), y = ReadBE(padded, i + 4), sum = 0;
                for (int n = 0; n < 32; n++)
                {
                    // uint arithmetic wraps modulo 2^32 in the default unchecked context, which
                    // the 32 rounds depend on.
                    sum += 0x9e3779b9;
                    x += ((y << 4)) ^ (y + sum) ^ ((y >> 5));
                    y += ((x << 4)) ^ (x + sum) ^ ((x >> 5));
                }
                WriteBE(padded, i, x); WriteBE(padded, i + 4, y);
            }
            var ms = new MemoryStream();
            ms.Write(Encoding.ASCII.GetBytes("TEA"), 0, 3);
            byte[] desc = new byte[0x200];
            for (int i = 0; i < desc.Length; i++) desc[i] = (byte)' ';
            // A description longer than 0x200 bytes makes CopyTo throw, and a shorter one leaves
            // the rest of the block as spaces.
            Encoding.ASCII.GetBytes(description).CopyTo(desc, 0);
            ms.Write(desc, 0, desc.Length);
            ms.Write(padded, 0, padded.Length);
            return ms.ToArray();
        }

        /// <summary>
        /// The shifts are done on int, and the cast to uint keeps the bit pattern even when the top
        /// byte is 0x80 or higher.
        /// </summary>
        static uint ReadBE(byte[] b, int i) => (uint)(b[i] << 24 | b[i + 1] << 16 | b[i + 2] << 8 | b[i + 3]);
        static void WriteBE(byte[] b, int i, uint v) { b[i] = (byte)(v >> 24); b[i + 1] = (byte)(v >> 16); b[i + 2] = (byte)(v >> 8); b[i + 3] = (byte)v; }
    }
}
