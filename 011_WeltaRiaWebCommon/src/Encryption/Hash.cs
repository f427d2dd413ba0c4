// Hash engine, with the provider settings in QuoteHashTypeStatic (the user management and the data access hash a
// user's password with the user's salt).
using System;
using System.Security.Cryptography;
using System.Text;

namespace WeltaRia.WebCommon.Encryption
{
    public class Hash
    {
        public enum Provider
        {
            MD5
        }

        /// <summary>
        /// The hex digest of the text: UTF-8 bytes for the UTF8 version, code page 1252 for Legacy. The type that was
        /// once SHA-512 takes the provider QuoteHashTypeStatic keeps for it; the others MD5.
        /// </summary>
        public static string CalculateQuoteHashAsText(string text, QuoteHashCodeType hashCodeType, QuoteHashCodeTypeVersion version)
        {
            Provider provider = hashCodeType == QuoteHashCodeType.CustomOriginallySHA512 ? QuoteHashTypeStatic.FormerlySHA512HashProvider : Provider.MD5;
            Encoding encoding = version == QuoteHashCodeTypeVersion.UTF8 ? Encoding.UTF8 : Data.CODE_PAGE_1252;
            return Calculate(provider, encoding.GetBytes(text));
        }

        public static string CalculateStockUnitHashCode(string text)
        {
            return Calculate(QuoteHashTypeStatic.StockUnitHashCodeProvider, Encoding.UTF8.GetBytes(text));
        }

        /// <summary>
        /// A user's password hash: SHA-256 of the salt followed by the password's UTF-8 bytes.
        /// </summary>
        /// <summary>A new user's random salt for HashCenterPointUserPassword.</summary>
        public static byte[] CreateCenterPointUserPasswordSalt()
        {
            byte[] salt = new byte[16];
            using (RandomNumberGenerator rng = RandomNumberGenerator.Create())
                rng.GetBytes(salt);
            return salt;
        }

        public static Data HashCenterPointUserPassword(byte[] salt, string password)
        {
            return new Data(HashCenterPointUserPasswordToBytes(salt, password));
        }

        public static byte[] HashCenterPointUserPasswordToBytes(byte[] salt, string password)
        {
            byte[] passwordBytes = Encoding.UTF8.GetBytes(password ?? string.Empty);
            byte[] salted = new byte[(salt?.Length ?? 0) + passwordBytes.Length];
            salt?.CopyTo(salted, 0);
            passwordBytes.CopyTo(salted, salted.Length - passwordBytes.Length);
            using (SHA256 sha = SHA256.Create())
                return sha.ComputeHash(salted);
        }

        private static string Calculate(Provider provider, byte[] data)
        {
            using (HashAlgorithm algorithm = HashAlgorithm.Create(provider.ToString()))
                return BitConverter.ToString(algorithm.ComputeHash(data)).Replace("-", "");
        }
    }
}
