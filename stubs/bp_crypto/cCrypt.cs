// Stand-in for the encryption class cCrypt of the outside component bp_crypto (a VB6 wrapper of
// the Windows crypto API that is not to be had): RC2 for real through
// System.Security.Cryptography. The key is the MD5 hash of the password; the text and the
// cipher travel as strings of one character per byte (0-255).
namespace bp_crypto
{
    using System;
    using System.Runtime.InteropServices;
    using System.Security.Cryptography;
    using System.Text;

    [ProgId("bp_crypto.cCrypt"), ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class cCrypt
    {
        /// <summary>
        /// The crypto API's algorithm id of RC2.
        /// </summary>
        public int CALG_RC2 => 0x6602;

        private static readonly Encoding Bytes = Encoding.GetEncoding(1252);

        public string Encryption(int nProvider, int nAlgorithm, string sText, string sPassword)
        {
            using (ICryptoTransform transform = Algorithm(nAlgorithm, sPassword).CreateEncryptor())
            {
                byte[] plain = Bytes.GetBytes(sText ?? "");
                return Bytes.GetString(transform.TransformFinalBlock(plain, 0, plain.Length));
            }
        }

        public string Decryption(int nProvider, int nAlgorithm, string sCipher, string sPassword)
        {
            using (ICryptoTransform transform = Algorithm(nAlgorithm, sPassword).CreateDecryptor())
            {
                byte[] cipher = Bytes.GetBytes(sCipher ?? "");
                return Bytes.GetString(transform.TransformFinalBlock(cipher, 0, cipher.Length));
            }
        }

        private SymmetricAlgorithm Algorithm(int nAlgorithm, string sPassword)
        {
            if (nAlgorithm != CALG_RC2) throw new COMException("Algorithm not supported: " + nAlgorithm);
            var rc2 = new RC2CryptoServiceProvider();
            using (var md5 = MD5.Create())
            {
                rc2.Key = md5.ComputeHash(Bytes.GetBytes(sPassword ?? ""));
            }
            rc2.IV = new byte[8];
            rc2.Mode = CipherMode.CBC;
            rc2.Padding = PaddingMode.PKCS7;
            return rc2;
        }
    }
}
