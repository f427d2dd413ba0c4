// Asymmetric (RSA) key engine, on the framework's RSA.
using System;
using System.Security.Cryptography;

namespace WeltaRia.WebCommon.Encryption
{
    public class Asymmetric
    {
        /// <summary>The public half of a key pair, as the framework's key XML.</summary>
        public class PublicKey
        {
            public PublicKey() { }

            public PublicKey(string xml) { Xml = xml; }

            public string Xml;

            public string ToXml() { return Xml; }

            /// <summary>Takes the key from its XML (the counterpart of ToXml).</summary>
            public void LoadFromXml(string xml) { Xml = xml; }
        }

        /// <summary>The whole key pair, as the framework's key XML.</summary>
        public class PrivateKey
        {
            public string Xml;
        }

        public Asymmetric(int keySize) { KeySizeBits = keySize; }

        public int KeySizeBits { get; set; }

        public void GenerateNewKeyset(ref PublicKey publicKey, ref PrivateKey privateKey)
        {
            using (var rsa = new RSACryptoServiceProvider(KeySizeBits))
            {
                rsa.PersistKeyInCsp = false;
                publicKey = new PublicKey { Xml = rsa.ToXmlString(false) };
                privateKey = new PrivateKey { Xml = rsa.ToXmlString(true) };
            }
        }

        public Data Encrypt(Data data, PublicKey key) { return Transform(key.Xml, rsa => rsa.Encrypt(data.Bytes, false)); }

        public Data Decrypt(Data data, PrivateKey key) { return Transform(key.Xml, rsa => rsa.Decrypt(data.Bytes, false)); }

        private Data Transform(string keyXml, Func<RSACryptoServiceProvider, byte[]> transform)
        {
            using (var rsa = new RSACryptoServiceProvider())
            {
                rsa.PersistKeyInCsp = false;
                rsa.FromXmlString(keyXml);
                return new Data(transform(rsa));
            }
        }
    }
}
