// Stand-in for PPRCoAuxiliaryLib (the sign-in service's signature helper used by the change-order import):
// issues the module signature of the signed-in user on this computer, checked by the PLM database stand-in.
using System;
using System.Security.Cryptography;
using System.Text;

namespace PPRCoAuxiliaryLib
{
    public class PPRCoAuxiliary
    {
        public string GetSignature()
        {
            using (SHA256 sha = SHA256.Create())
            {
                byte[] hash = sha.ComputeHash(Encoding.UTF8.GetBytes("E5Client|" + Environment.UserName + "|" + Environment.MachineName));
                return BitConverter.ToString(hash).Replace("-", "");
            }
        }
    }
}
