/*
 * Checks TEACryptoServiceProvider in both directions against files built by TeaFile.Wrap, with
 * zero padding. Decryption starts after the header and description, because the stream is
 * positioned at HeaderLength plus DescriptionLength. Encrypting the same text must give exactly
 * the bytes that follow that offset.
 */
using System.IO;
using System.Security.Cryptography;
using System.Text;
using Xunit;

namespace TEACryptoServices.Tests
{
    public class TEACryptoServiceProviderTests
    {
        [Fact]
        public void DecryptsTheBodyAfterHeaderAndDescription()
        {
            // The markup is 56 characters, so adding 5000 gives 5056 bytes, an exact multiple of
            // 8, and no pad bytes are needed.
            string xml = "<?xml version=\"1.0\"?><Package Name=\"Car.Body\">" + new string('x', 5000) + "</Package>";
            byte[] file = TeaFile.Wrap(xml, "export");
            var tea = new TEACryptoServiceProvider();
            // Zeros padding matches Wrap, which fills out the last block with zero bytes.
            tea.Padding = PaddingMode.Zeros;
            var fs = new MemoryStream(file);
            fs.Position = tea.HeaderLength + tea.DescriptionLength;
            using (var reader = new StreamReader(new CryptoStream(fs, tea.CreateDecryptor(), CryptoStreamMode.Read), Encoding.UTF8))
                Assert.Equal(xml, reader.ReadToEnd().TrimEnd('\0'));
        }

        [Fact]
        public void EncryptorWritesTheBodyOfATeaFile()
        {
            // Here 5003 characters give 5059 bytes, so Wrap and the encryptor must both add 5 zero
            // bytes to reach 5064.
            string xml = "<?xml version=\"1.0\"?><Package Name=\"Car.Body\">" + new string('x', 5003) + "</Package>";
            byte[] file = TeaFile.Wrap(xml, "export");
            var tea = new TEACryptoServiceProvider();
            tea.Padding = PaddingMode.Zeros;
            var body = new MemoryStream();
            byte[] plain = Encoding.UTF8.GetBytes(xml);
            using (var writer = new CryptoStream(body, tea.CreateEncryptor(), CryptoStreamMode.Write))
                writer.Write(plain, 0, plain.Length);
            // Skip drops the header and description, leaving only the enciphered body to compare.
            Assert.Equal(System.Linq.Enumerable.Skip(file, tea.HeaderLength + tea.DescriptionLength), body.ToArray());
        }
    }
}
