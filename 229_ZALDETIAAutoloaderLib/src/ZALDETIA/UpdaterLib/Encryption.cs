// The encryption engines that the key exchange, the session cookie and the local database passwords use
// (missing from the first commit; written from their callers), on the framework's RSA and Rijndael.
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace ZALDETIA.UpdaterLib
{
    /// <summary>Bytes handed to and from the engines.</summary>
    public class Data
    {
        public static readonly Encoding CODE_PAGE_1252 = Encoding.GetEncoding(1252);

        public Data(byte[] bytes) { Bytes = bytes; }
        public Data(string text) : this(text, Encoding.UTF8) { }
        public Data(string text, Encoding encoding) : this(encoding.GetBytes(text)) { }
        public byte[] Bytes { get; set; }
        /// <summary>The bytes read as UTF-8.</summary>
        public string Text { get { return GetText(Encoding.UTF8); } }
        public string Base64 { get { return Convert.ToBase64String(Bytes); } }
        public string GetText(Encoding encoding) { return encoding.GetString(Bytes); }
    }

    /// <summary>RSA with PKCS#1 v1.5 padding; a key travels as the framework's key XML.</summary>
    public class Asymmetric
    {
        public class PublicKey
        {
            public PublicKey() { }
            public PublicKey(string xml) { Xml = xml; }
            public string Xml { get; set; }
            public string ToXml() { return Xml; }
        }

        public class PrivateKey
        {
            public string Xml { get; set; }
        }

        private readonly int m_iKeySize;

        public Asymmetric(int keySize) { m_iKeySize = keySize; }

        public void GenerateNewKeyset(ref PublicKey publicKey, ref PrivateKey privateKey)
        {
            using (var rsa = new RSACryptoServiceProvider(m_iKeySize))
            {
                rsa.PersistKeyInCsp = false;
                publicKey = new PublicKey(rsa.ToXmlString(false));
                privateKey = new PrivateKey { Xml = rsa.ToXmlString(true) };
            }
        }

        public Data Encrypt(Data data, PublicKey key) { return Run(key.Xml, rsa => rsa.Encrypt(data.Bytes, false)); }

        public Data Decrypt(Data data, PrivateKey key) { return Run(key.Xml, rsa => rsa.Decrypt(data.Bytes, false)); }

        private Data Run(string keyXml, Func<RSACryptoServiceProvider, byte[]> work)
        {
            using (var rsa = new RSACryptoServiceProvider(m_iKeySize))
            {
                rsa.PersistKeyInCsp = false;
                rsa.FromXmlString(keyXml);
                return new Data(work(rsa));
            }
        }
    }

    /// <summary>
    /// With the default initialization vector (all zeros) any instance with the same key decrypts what
    /// another encrypted; the key is cut or padded with zeros to the key size.
    /// </summary>
    public class Symmetric
    {
        public enum Provider { Rijndael }

        private readonly SymmetricAlgorithm m_oAlgorithm = new RijndaelManaged();

        public Symmetric(Provider provider, bool useDefaultInitializationVector)
        {
            if (useDefaultInitializationVector)
                m_oAlgorithm.IV = new byte[m_oAlgorithm.BlockSize / 8];
        }

        public Data Key
        {
            get { return new Data(m_oAlgorithm.Key); }
            set
            {
                byte[] key = new byte[m_oAlgorithm.KeySize / 8];
                Array.Copy(value.Bytes, key, Math.Min(key.Length, value.Bytes.Length));
                m_oAlgorithm.Key = key;
            }
        }

        public Data Encrypt(Data data) { return Transform(data, m_oAlgorithm.CreateEncryptor()); }

        public Data Decrypt(Data data) { return Transform(data, m_oAlgorithm.CreateDecryptor()); }

        public Data Encrypt(Data data, Data key)
        {
            Key = key;
            return Encrypt(data);
        }

        public Data Decrypt(Data data, Data key)
        {
            Key = key;
            return Decrypt(data);
        }

        private static Data Transform(Data data, ICryptoTransform transform)
        {
            using (transform)
            using (var output = new MemoryStream())
            {
                using (var crypto = new CryptoStream(output, transform, CryptoStreamMode.Write))
                    crypto.Write(data.Bytes, 0, data.Bytes.Length);
                return new Data(output.ToArray());
            }
        }
    }
}
