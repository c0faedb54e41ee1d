// Stand-in for XSignatureBoxLib_NetW (the sign-in service's client signature box): issues the module signature
// of the signed-in user on this computer, which the PLM database stand-in checks when module authentication is on.
using System;
using System.Security.Cryptography;
using System.Text;

namespace XSignatureBoxLib_NetW
{
    public class E5ClientAuthentication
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
