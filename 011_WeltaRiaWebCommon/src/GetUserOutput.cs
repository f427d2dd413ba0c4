/*
 * Carries a user's login and pricing details across a boundary as encrypted XML text.
 * GetSerialization writes each field as a child of one root element, encodes the text with the
 * caller's Encoding, encrypts it with the Symmetric Rijndael provider and the caller's key, and
 * returns the Base64 property. The string LoadSerialization reverses that path: Base64-decode,
 * decrypt, decode text, parse, then fill fields through the XmlNode overload. Numbers and dates
 * use the invariant culture so both sides agree whatever the server locale. Both directions need
 * the same key and the same Encoding.
 */
using System;
using System.Text;

using System.Data.SqlClient;
using WeltaRia.WebCommon.Encryption;
using System.Xml;
using System.Globalization;

namespace WeltaRia.WebCommon
{
    //I don't know why this class was put in the WebCommon namespace, but it was.
    //We'll leave that to avoid potential breaking changes.
    public class GetUserOutput
    {
        /// <summary>
        /// Fields are written in declaration order but read back by element name, so element order
        /// does not matter on load.
        /// </summary>
        public ReturnCodes ReturnCode;
        public String HashedUserName;
        /// <summary>
        /// Optional: a null salt writes no element, and a missing element on load leaves Salt as it
        /// was.
        /// </summary>
        public byte[] Salt;
        public String SecurityXML;
        public String QuoteHeaderConfigXML;
        public System.DateTime LastUpdate;
        public Guid UserID;
        public Guid GroupID;
        public Boolean Manufacturer;
        public float MinMarkupPct;
        public float MaxMarkupPct;
        public float MinMarkupAmt;
        public float MaxMarkupAmt;

        public const String SerializationName = "GetUserOutput";
        public String GetSerialization(byte[] encryptionKey, Encoding encoding)
        {
            // The key is checked before any XML is built, so a missing key fails immediately.
            if (encryptionKey == null || encryptionKey.Length == 0)
                throw new InvalidOperationException("An encryption key is required, but no key was passed to this method");

            StringBuilder strWriter = new StringBuilder();

            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;

            using (XmlWriter wtr = XmlWriter.Create(strWriter, settings))
            {
                wtr.WriteStartElement(GetUserOutput.SerializationName);
                IFormatProvider culture = CultureInfo.InvariantCulture;

                wtr.WriteStartElement("ReturnCode");
                wtr.WriteString(Convert.ToInt32(this.ReturnCode).ToString(culture));
                wtr.WriteEndElement();

                wtr.WriteStartElement("HashedUserName");
                wtr.WriteString(this.HashedUserName);
                wtr.WriteEndElement();

                if (this.Salt != null)
                {
                    wtr.WriteStartElement("Salt");
                    // Stored as Base64; a 16-byte salt becomes a 24-character string.
                    wtr.WriteString(Convert.ToBase64String(this.Salt));
                    wtr.WriteEndElement();
                }

                wtr.WriteStartElement("SecurityXML");
                // XmlWriter writes an empty CDATA block for null, so a null value is read back as
                // an empty string.
                wtr.WriteCData(this.SecurityXML);
                wtr.WriteEndElement();

                wtr.WriteStartElement("QuoteHeaderConfigXML");
                wtr.WriteCData(this.QuoteHeaderConfigXML);
                wtr.WriteEndElement();

                wtr.WriteStartElement("LastUpdate");
                // Only whole seconds in 24-hour time are kept: 12:30:45.678 is written as
                // 12:30:45, and the DateTime Kind is not stored.
                wtr.WriteString(this.LastUpdate.ToString("yyyy-MM-dd HH:mm:ss", culture));
                wtr.WriteEndElement();

                wtr.WriteStartElement("UserID");
                wtr.WriteString(this.UserID.ToString());
                wtr.WriteEndElement();

                wtr.WriteStartElement("GroupID");
                wtr.WriteString(this.GroupID.ToString());
                wtr.WriteEndElement();

                wtr.WriteStartElement("Manufacturer");
                wtr.WriteString(this.Manufacturer.ToString());
                wtr.WriteEndElement();

                wtr.WriteStartElement("MinMarkupPct");
                // The invariant culture gives a dot separator, e.g. 12.5 is written "12.5" even
                // where the current culture would write "12,5".
                wtr.WriteString(this.MinMarkupPct.ToString(culture));
                wtr.WriteEndElement();

                wtr.WriteStartElement("MaxMarkupPct");
                wtr.WriteString(this.MaxMarkupPct.ToString(culture));
                wtr.WriteEndElement();

                wtr.WriteStartElement("MinMarkupAmt");
                wtr.WriteString(this.MinMarkupAmt.ToString(culture));
                wtr.WriteEndElement();

                wtr.WriteStartElement("MaxMarkupAmt");
                wtr.WriteString(this.MaxMarkupAmt.ToString(culture));
                wtr.WriteEndElement();

                wtr.WriteEndElement();

                wtr.Flush();
                wtr.Close();

                // The writer was closed above, so the complete XML is encrypted.
                Symmetric enc = new Symmetric(Symmetric.Provider.Rijndael, true);
                Data key = new Data(encryptionKey);

                return enc.Encrypt(new Data(strWriter.ToString(), encoding), key).Base64;
            }
        }

        public void LoadSerialization(String base64XML, byte[] encryptionKey, Encoding encoding)
        {
            if (encryptionKey == null || encryptionKey.Length == 0)
                throw new InvalidOperationException("An encryption key is required, but no key was passed to this method");

            Symmetric enc = new Symmetric(Symmetric.Provider.Rijndael, true);
            Data key = new Data(encryptionKey);

            // Throws FormatException if the text is not valid Base64.
            byte[] encryptedBytes = Convert.FromBase64String(base64XML);

            Data xmlBytes = enc.Decrypt(new Data(encryptedBytes), key);

            XmlDocument doc = new XmlDocument();
            // Must use the same encoding the writer used, or the decoded text will not be the
            // original XML.
            doc.LoadXml(xmlBytes.GetText(encoding));

            this.LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            IFormatProvider culture = CultureInfo.InvariantCulture;

            // Element names match case-sensitively and unknown elements are ignored; a repeated
            // element overwrites the earlier value, and missing ones leave fields unchanged.
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType != XmlNodeType.Element)
                    continue;

                switch (node.Name)
                {
                    case "HashedUserName":
                        this.HashedUserName = node.InnerText;
                        break;
                    case "Salt":
                        // Throws FormatException if the salt text is not valid Base64.
                        this.Salt = Convert.FromBase64String(node.InnerText);
                        break;
                    case "ReturnCode":
                        int code;
                        // Non-numeric text leaves ReturnCode as it was instead of throwing.
                        if (!int.TryParse(node.InnerText, out code))
                            break;
                        this.ReturnCode = (ReturnCodes)code;
                        break;
                    case "SecurityXML":
                        this.SecurityXML = node.InnerText;
                        break;
                    case "QuoteHeaderConfigXML":
                        this.QuoteHeaderConfigXML = node.InnerText;
                        break;
                    case "LastUpdate":
                        // ParseExact needs the exact pattern written above; text with milliseconds
                        // or another layout throws FormatException, and the result has Kind
                        // Unspecified.
                        this.LastUpdate = DateTime.ParseExact(node.InnerText, "yyyy-MM-dd HH:mm:ss", culture);
                        break;
                    case "UserID":
                        // Throws FormatException when the text is not a GUID.
                        this.UserID = new Guid(node.InnerText);
                        break;
                    case "GroupID":
                        this.GroupID = new Guid(node.InnerText);
                        break;
                    case "Manufacturer":
                        this.Manufacturer = Boolean.Parse(node.InnerText);
                        break;
                    case "MinMarkupPct":
                        // Parsed with the invariant culture, so "12.5" reads as twelve and a half
                        // regardless of the server locale.
                        this.MinMarkupPct = float.Parse(node.InnerText, culture);
                        break;
                    case "MaxMarkupPct":
                        this.MaxMarkupPct = float.Parse(node.InnerText, culture);
                        break;
                    case "MinMarkupAmt":
                        this.MinMarkupAmt = float.Parse(node.InnerText, culture);
                        break;
                    case "MaxMarkupAmt":
                        this.MaxMarkupAmt = float.Parse(node.InnerText, culture);
                        break;
                }
            }
        }
    }
}
