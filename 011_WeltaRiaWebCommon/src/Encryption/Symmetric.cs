// Symmetric encryption engine, on the framework's algorithms.
using System;
using System.IO;
using System.Security.Cryptography;

namespace WeltaRia.WebCommon.Encryption
{
    public class Symmetric
    {
        public enum Provider
        {
            Rijndael,
            TripleDES
        }

        private readonly SymmetricAlgorithm m_oAlgorithm;

        /// <summary>
        /// With the default initialization vector (all zeros) what one instance encrypts any other instance
        /// with the same key decrypts; otherwise the vector is random and only this instance can decrypt.
        /// </summary>
        public Symmetric(Provider provider, bool useDefaultInitializationVector)
        {
            m_oAlgorithm = provider == Provider.TripleDES ? (SymmetricAlgorithm)new TripleDESCryptoServiceProvider() : new RijndaelManaged();
            if (useDefaultInitializationVector)
                m_oAlgorithm.IV = new byte[m_oAlgorithm.BlockSize / 8];
        }

        public int KeySizeBits
        {
            get { return m_oAlgorithm.KeySize; }
            set { m_oAlgorithm.KeySize = value; }
        }

        /// <summary>Cut or padded with zeros to the key size.</summary>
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

        /// <summary>The whole stream encrypted with the key, as a new stream at position 0.</summary>
        public Stream Encrypt(Stream data, Data key, bool closeInput) { return Transform(data, key, closeInput, true); }

        public Stream Decrypt(Stream data, Data key, bool closeInput) { return Transform(data, key, closeInput, false); }

        private Stream Transform(Stream data, Data key, bool closeInput, bool encrypt)
        {
            var input = new MemoryStream();
            data.CopyTo(input);
            if (closeInput)
                data.Close();
            Data result = encrypt ? Encrypt(new Data(input.ToArray()), key) : Decrypt(new Data(input.ToArray()), key);
            return new MemoryStream(result.Bytes);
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
