// The client's session with the secure services (the autoloader library keeps its own twin in ZALDETIA.AutoloaderLib,
// whose behaviour this follows).
using System;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon.Encryption;

namespace WeltaRia.WebCommon
{
    public class SessionCookie
    {
        /// <summary>Local key that encrypts the session key inside the serialization.</summary>
        private readonly byte[] LocalEncryptionKey = new byte[16];

        private AsymmetricServerAndClientKeys m_oKeys;
        private TimeSpan m_oServerDiff;

        public string SessionID { get; set; }

        public byte[] EncryptionKey { get; set; }

        public const string SerializationName = "SessionCookie";

        /// <summary>A token of the session ID, the server's time now and a random GUID, encrypted with the session key.</summary>
        public SessionToken ObtainSessionToken()
        {
            if (String.IsNullOrEmpty(SessionID) || m_oKeys == null)
                return null;
            string data = SessionID + "|" + (DateTime.UtcNow + m_oServerDiff).ToString("yyyy-MM-dd HH:mm:ss.ffffff") + "|" + Guid.NewGuid();
            Symmetric sym = new Symmetric(Symmetric.Provider.Rijndael, true);
            return new SessionToken(sym.Encrypt(new Data(data, Encoding.UTF8), new Data(EncryptionKey)).Base64);
        }

        public void SetKeys(AsymmetricServerAndClientKeys keys, TimeSpan serverDiff)
        {
            m_oKeys = keys;
            m_oServerDiff = serverDiff;
        }

        public void LoadSerialization(string xml)
        {
            if (String.IsNullOrEmpty(xml))
                return;
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            foreach (XmlNode childNode in doc.DocumentElement.ChildNodes)
            {
                if (childNode.Name == "SessionID")
                    SessionID = childNode.InnerText;
                else if (childNode.Name == "EncryptionKey")
                    EncryptionKey = new Symmetric(Symmetric.Provider.Rijndael, true)
                        .Decrypt(new Data(Convert.FromBase64String(childNode.InnerText)), new Data(LocalEncryptionKey)).Bytes;
            }
        }

        /// <summary>The session ID, and the session key encrypted with the local key when there is one.</summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, new XmlWriterSettings { Indent = true, OmitXmlDeclaration = true }))
            {
                writer.WriteStartElement(SerializationName);
                writer.WriteElementString("SessionID", SessionID);
                if (EncryptionKey != null && EncryptionKey.Length > 0)
                    writer.WriteElementString("EncryptionKey", new Symmetric(Symmetric.Provider.Rijndael, true)
                        .Encrypt(new Data(EncryptionKey), new Data(LocalEncryptionKey)).Base64);
                writer.WriteEndElement();
            }
            return sb.ToString();
        }
    }
}
