using System.Text;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// This class has a simple method to encrypt and decrypt a string
    /// </summary>
    public static class XOREncryptorDecryptor
    {
        private const int key = 129;

        /// <summary>
        /// This is a 2 way encryption technique: applying it twice returns the original text
        /// </summary>
        /// <param name="textToEncrypt">The string which needs to be encrypted or decrypted</param>
        /// <returns>The encrypted or decrypted string</returns>
        public static string EncryptDecrypt(string textToEncrypt)
        {
            StringBuilder inSb = new StringBuilder(textToEncrypt);
            StringBuilder outSb = new StringBuilder(textToEncrypt.Length);
            char c;
            for (int i = 0; i < textToEncrypt.Length; i++)
            {
                c = inSb[i];
                c = (char)(c ^ key);
                outSb.Append(c);
            }
            return outSb.ToString();
        }
    }
}
