// Hash engine (missing from the first commit; written from its callers and the provider settings in QuoteHashTypeStatic).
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

        private static string Calculate(Provider provider, byte[] data)
        {
            using (HashAlgorithm algorithm = HashAlgorithm.Create(provider.ToString()))
                return BitConverter.ToString(algorithm.ComputeHash(data)).Replace("-", "");
        }
    }
}
