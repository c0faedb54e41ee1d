/*
 * Encrypts or decrypts bytes in 8-byte blocks with 32-round TEA, and one class serves as both the
 * SymmetricAlgorithm that hands out transforms and the ICryptoTransform that runs them. The
 * m_encrypt flag picks the direction. TransformBlock and TransformFinalBlock copy the input and
 * pass it to decodeBuffer. decodeBuffer reads each block as two big-endian uints, runs
 * encodePacket or decodePacket on them, and writes the result back in place.
 */
using System;
using System.Security.Cryptography;

namespace TEACryptoServices
{
    public class TEACryptoServiceProvider : SymmetricAlgorithm, ICryptoTransform
    {

        private const string TEAHEADER = "TEA";
        private const int TEAHEADERLENGTH = 3;
        private const int TEADESCRIPTIONLENGTH = 0x200;

        /// <summary>
        /// The current instance is returned, so its direction is whatever its m_encrypt holds,
        /// which is decrypt unless it was itself made by CreateEncryptor.
        /// </summary>
        public override ICryptoTransform CreateDecryptor()
        {
            return this;
        }

        public override ICryptoTransform CreateDecryptor(byte[] key, byte[] iv)
        {
            return this;
        }

        public override ICryptoTransform CreateEncryptor()
        {
            return new TEACryptoServiceProvider { m_encrypt = true };
        }

        public override ICryptoTransform CreateEncryptor(byte[] key, byte[] iv)
        {
            return new TEACryptoServiceProvider { m_encrypt = true };
        }

        public override void GenerateKey()
        {
        }

        public override void GenerateIV()
        {
         }
        public bool CanReuseTransform
        {
            get
            {
                return true;
            }
            set
            {
            }
        }
        public bool CanTransformMultipleBlocks
        {
            get
            {
                return true;
            }
            set
            {
            }
        }
        /// <summary>
        /// Both block sizes are 8 bytes, matching the 64-bit block that decodeBuffer ciphers.
        /// </summary>
        public int InputBlockSize
        {
            get
            {
                return 8;
            }
            set
            {
            }
        }
        public int OutputBlockSize
        {
            get
            {
                return 8;
            }
            set
            {
            }
        }
        public int TransformBlock(byte[] inputBuffer, int inputOffset, int inputCount, byte[] outputBuffer, int outputOffset)
        {
            // Only whole blocks are processed: for inputCount 20, 16 bytes are ciphered and 16 is
            // returned, and the last 4 input bytes are never read.
            int nOutLen = (inputCount / 8) * 8;
            // Ciphering in a separate array keeps overlapping input and output ranges from
            // corrupting each other.
            byte[] tmp = new byte[nOutLen];
            Buffer.BlockCopy(inputBuffer, inputOffset, tmp, 0, nOutLen);
            decodeBuffer(tmp, tmp, (uint)nOutLen);
            Buffer.BlockCopy(tmp, 0, outputBuffer, outputOffset, nOutLen);
            return nOutLen;
        }
        public byte[] TransformFinalBlock(byte[] inputBuffer, int inputOffset, int inputCount)
        {
            // Encryption rounds up to whole blocks and decryption rounds down. For inputCount 13,
            // encryption ciphers 16 bytes, with bytes 13 to 15 still zero from allocation.
            // Decryption ciphers 8 bytes and returns all 13, with the last 5 copied unchanged.
            int nOutLen = m_encrypt ? (inputCount + 7) / 8 * 8 : (inputCount / 8) * 8;
            byte[] outputBuffer = new Byte[m_encrypt ? nOutLen : inputCount];
            // Empty input returns an empty array before any copy or ciphering.
            if (inputCount == 0) return outputBuffer;
            Buffer.BlockCopy(inputBuffer, inputOffset, outputBuffer, 0, inputCount);
            decodeBuffer(outputBuffer, outputBuffer, (uint)nOutLen);
            return outputBuffer;
        }
        public string GetTEAHeader()
        {
            return TEAHEADER;
        }
        public string GetSignature()
        {
            return TEAHEADER;
        }
        public string GetDescription()
        {
            return m_description;
        }
        public int HeaderLength
        {
            get
            {
                return TEAHEADERLENGTH;
            }
            set
            {
            }
        }
        public int DescriptionLength
        {
            get
            {
                return TEADESCRIPTIONLENGTH;
            }
            set
            {
            }
        }
        // Private part
        private bool decodeBuffer(byte[] fromRead, byte[] toFill, uint uiLen)
        {
            // Both callers pass multiples of 8 and ignore the result, so the false path is not
            // reached from them.
            if (uiLen % 8 != 0) return false;
            long uiBlocks = (uiLen / 8);
            uint[] lInts = new uint[2];
            byte[] b8Bytes = new byte[8];
            for (long i = 0; i < uiBlocks; i++)
            {
                // Each block is read fully into the scratch array before it is written back, so
                // fromRead and toFill can be the same array, as both callers pass.
                get8Bytes(b8Bytes, fromRead, i * 8);
                Convert8Bto2I(b8Bytes, lInts);
                if (m_encrypt) encodePacket(lInts); else decodePacket(lInts);
                Convert2Ito8B(lInts, b8Bytes);
                set8Bytes(b8Bytes, toFill, i * 8);
            }

            return true;
        }
        private void get8Bytes(byte[] outBuf, byte[] inBuf, long lPos)
        {
            outBuf[0] = inBuf[lPos];
            outBuf[1] = inBuf[lPos + 1];
            outBuf[2] = inBuf[lPos + 2];
            outBuf[3] = inBuf[lPos + 3];
            outBuf[4] = inBuf[lPos + 4];
            outBuf[5] = inBuf[lPos + 5];
            outBuf[6] = inBuf[lPos + 6];
            outBuf[7] = inBuf[lPos + 7];

        }
        private void set8Bytes(byte[] inBuf, byte[] outBuf, long lPos)
        {
            outBuf[lPos] = inBuf[0];
            outBuf[lPos + 1] = inBuf[1];
            outBuf[lPos + 2] = inBuf[2];
            outBuf[lPos + 3] = inBuf[3];
            outBuf[lPos + 4] = inBuf[4];
            outBuf[lPos + 5] = inBuf[5];
            outBuf[lPos + 6] = inBuf[6];
            outBuf[lPos + 7] = inBuf[7];
        }
        /// <summary>
        /// Words 0 and 1 mix into x and words 2 and 3 into y in both packet methods, so the two
        /// methods stay inverse as long as they share this array.
        /// </summary>
        private readonly uint[] TEAKEY = { 0x00000000, 0x00000000, 0x00000000, 0x00000000 };
        private void decodePacket(uint[] v)
        {
            uint n = 32;
            uint x, y;
            x = v[0];
            y = v[1];

            uint sum, delta;

            delta = 0x9e3779b9;

            // Shifting left by 5 multiplies by 32, so sum starts at the value encodePacket reaches
            // after its 32 additions, mod 2^32.
            sum = delta << 5;

            // The rounds run in reverse. Each round undoes y before x, because encode changes y
            // using the new x, and sum steps down only after both updates.
            while (n-- > 0)
            {
                y -= ((x << 4) + TEAKEY[2]) ^ (x + sum) ^ ((x >> 5) + TEAKEY[3]);
                x -= ((y << 4) + TEAKEY[0]) ^ (y + sum) ^ ((y >> 5) + TEAKEY[1]);
                sum -= delta;
            }

            v[0] = x;
            v[1] = y;
        }
        private void encodePacket(uint[] v)
        {
            uint n = 32;
            uint x, y;
            x = v[0];
            y = v[1];

            uint sum, delta;

            delta = 0x9e3779b9;

            sum = 0;

            while (n-- > 0)
            {
                // Incrementing before use means the first round uses delta and the last uses 32
                // times delta.
                sum += delta;
                x += ((y << 4) + TEAKEY[0]) ^ (y + sum) ^ ((y >> 5) + TEAKEY[1]);
                y += ((x << 4) + TEAKEY[2]) ^ (x + sum) ^ ((x >> 5) + TEAKEY[3]);
            }

            v[0] = x;
            v[1] = y;
        }
        private void Convert8Bto2I(byte[] i8B, uint[] o2I)
        {
            // Bytes are packed big-endian, so bytes 00 00 01 02 give 0x00000102.
            o2I[0] = (uint)((i8B[0] << 24 & 0xFF000000) + (i8B[1] << 16 & 0x00FF0000) + (i8B[2] << 8 & 0x0000FF00) + (i8B[3] & 0x000000FF));
            o2I[1] = (uint)((i8B[4] << 24 & 0xFF000000) + (i8B[5] << 16 & 0x00FF0000) + (i8B[6] << 8 & 0x0000FF00) + (i8B[7] & 0x000000FF));
        }
        private void Convert2Ito8B(uint[] i2Ints, byte[] o8Bytes)
        {
            // Most significant byte first, the inverse of Convert8Bto2I, so a round trip restores
            // the original bytes.
            o8Bytes[0] = (byte)((i2Ints[0] >> 24) & 0xFF);
            o8Bytes[1] = (byte)((i2Ints[0] >> 16) & 0xFF);
            o8Bytes[2] = (byte)((i2Ints[0] >> 8) & 0xFF);
            o8Bytes[3] = (byte)((i2Ints[0]) & 0xFF);
            o8Bytes[4] = (byte)((i2Ints[1] >> 24) & 0xFF);
            o8Bytes[5] = (byte)((i2Ints[1] >> 16) & 0xFF);
            o8Bytes[6] = (byte)((i2Ints[1] >> 8) & 0xFF);
            o8Bytes[7] = (byte)((i2Ints[1]) & 0xFF);
        }
        private String m_description = "";
        /// <summary>
        /// False by default, so only instances built by CreateEncryptor encrypt.
        /// </summary>
        private bool m_encrypt = false;
    }
}
