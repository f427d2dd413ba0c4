/*
 * Builds and reads the XML messages of the client's key exchange and login with the secure
 * service. KeyExchangeInputParams writes the client's public key. KeyExchangeOutputParams parses
 * the service's reply into a return code, a key ID, the server's public key and its timestamp.
 * AuthenticateUserAppInputParams writes the login request, encrypting each credential with the
 * client's engine under the server public key held in an AsymmetricServerAndClientKeys. The login
 * request carries a KeyID, as the reply does.
 */
using System;
using System.Globalization;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;
using WeltaRia.WebCommon.Encryption;

namespace ZALDETIA.RemoteDataAccess
{
    /// <summary>
    /// The client's half of the key exchange with the secure service, as XML.
    /// </summary>
    public class KeyExchangeInputParams
    {
        public const string SerializationName = "KeyExchangeInputParams";

        public Asymmetric.PublicKey ClientPublicKey { get; set; }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings settings = new XmlWriterSettings { Indent = true, OmitXmlDeclaration = true };
            using (XmlWriter writer = XmlWriter.Create(sb, settings))
            {
                writer.WriteStartElement(SerializationName);
                // A null key still writes the empty root element.
                if (ClientPublicKey != null)
                {
                    writer.WriteStartElement("ClientPublicKey");
                    // CDATA keeps the key's own XML markup from being escaped or read as child
                    // elements.
                    writer.WriteCData(ClientPublicKey.ToXml());
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }
            return sb.ToString();
        }
    }

    /// <summary>
    /// The secure service's answer to the key exchange: its public key, the key's ID and its clock.
    /// </summary>
    public class KeyExchangeOutputParams
    {
        public KeyExchangeOutputParams(string serialization)
        {
            // A null or empty reply leaves every property at its default value.
            if (string.IsNullOrEmpty(serialization))
                return;
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            // Only direct children of the root are read. Unknown names are skipped, a repeated
            // name overwrites the earlier value, and bad numbers or dates throw out of the
            // constructor.
            foreach (XmlNode childNode in doc.DocumentElement.ChildNodes)
            {
                switch (childNode.Name)
                {
                    case "ReturnCode": ReturnCode = (ReturnCodes)int.Parse(childNode.InnerText, CultureInfo.InvariantCulture); break;
                    case "KeyID": KeyID = long.Parse(childNode.InnerText, CultureInfo.InvariantCulture); break;
                    case "ServerPublicKey": ServerPublicKey = new Asymmetric.PublicKey(childNode.InnerText); break;
                    // The text must match this pattern exactly, with six fractional digits, or
                    // ParseExact throws.
                    case "ServerTimestamp": ServerTimestamp = DateTime.ParseExact(childNode.InnerText, "yyyy-MM-dd HH:mm:ss.ffffff", CultureInfo.InvariantCulture); break;
                }
            }
        }

        public ReturnCodes ReturnCode { get; set; }
        public long KeyID { get; set; }
        public Asymmetric.PublicKey ServerPublicKey { get; set; }
        public DateTime ServerTimestamp { get; set; }
    }

    /// <summary>
    /// The login request, each credential encrypted to the server's public key.
    /// </summary>
    public class AuthenticateUserAppInputParams
    {
        public const string SerializationName = "AuthenticateUserAppInputParams";

        public bool UseUTF8Encoding { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }
        public Guid MachineID { get; set; }
        public string AuthenticationKey { get; set; }
        public AuthApplications Application { get; set; }
        public long KeyID { get; set; }
        public byte[] Salt { get; set; }
        public byte[] HashedPassword { get; set; }

        public string GetSerialization(AsymmetricServerAndClientKeys encryption)
        {
            // The flag picks how UserName, Password and AuthenticationKey become bytes, with code
            // page 1252 when it is false. The flag itself is sent as the first element.
            Encoding encoding = UseUTF8Encoding ? Encoding.UTF8 : Data.CODE_PAGE_1252;
            // Each value is encrypted under the server's public key and the cipher bytes are sent
            // as Base64.
            Func<Data, string> encrypt = d => Convert.ToBase64String(encryption.ClientKeys.Engine.Encrypt(d, encryption.ServerPublicKey).Bytes);

            StringBuilder results = new StringBuilder();
            XmlWriterSettings settings = new XmlWriterSettings { Indent = true, OmitXmlDeclaration = true };
            using (XmlWriter writer = XmlWriter.Create(results, settings))
            {
                IFormatProvider format = CultureInfo.InvariantCulture;
                writer.WriteStartElement(SerializationName);
                // bool.ToString writes "True" or "False".
                writer.WriteElementString("UseUTF8Encoding", UseUTF8Encoding.ToString());
                // Null strings become empty strings before encryption, so these elements are
                // always written.
                writer.WriteElementString("UserName", encrypt(new Data(UserName ?? "", encoding)));
                writer.WriteElementString("Password", encrypt(new Data(Password ?? "", encoding)));
                // The Guid is encrypted from its raw bytes, so the chosen encoding does not apply
                // to it.
                writer.WriteElementString("MachineID", encrypt(new Data(MachineID.ToByteArray())));
                // Application and KeyID are sent as plain invariant-culture numbers, not
                // encrypted.
                writer.WriteElementString("Application", ((int)Application).ToString(format));
                writer.WriteElementString("AuthenticationKey", encrypt(new Data(AuthenticationKey ?? "", encoding)));
                writer.WriteElementString("KeyID", KeyID.ToString(format));
                // Salt and HashedPassword are only Base64 encoded, not encrypted, and are left out
                // when null.
                if (Salt != null)
                    writer.WriteElementString("Salt", Convert.ToBase64String(Salt));
                if (HashedPassword != null)
                    writer.WriteElementString("HashedPassword", Convert.ToBase64String(HashedPassword));
                writer.WriteEndElement();
            }
            return results.ToString();
        }
    }
}

namespace ZALDETIA.RemoteDataAccess
{
    /// <summary>
    /// The kind of line the server's import builds (ImportLineItem); apparel lines only so far.
    /// </summary>
    public enum ImportLineTypes
    {
        Apparel
    }
}
