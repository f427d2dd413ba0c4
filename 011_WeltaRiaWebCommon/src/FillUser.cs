/*
 * Defines three message types that are turned into XML and back: a request holding a user ID and a
 * manufacturer flag, a fill-user request with no fields, and a fill-user reply whose XML is
 * encrypted with a caller-supplied key. Each type builds its XML with an indented XmlWriter that
 * omits the declaration. Each reads XML back through a string overload that parses a document and
 * hands its root element to an XmlNode overload. The UserSimpleInputParams and FillUserOutput node
 * overloads match child elements by exact name and ignore anything else, so absent elements leave
 * current values untouched. The reply's encrypt and decrypt paths need the same key and the same
 * text encoding.
 */
using WeltaRia.WebCommon.Encryption;
using System;
using System.Data.SqlClient;
using System.Globalization;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon
{
    public class UserSimpleInputParams
    {
        /// <summary>
        /// Name of the root element written by GetSerialization; the load path never checks the
        /// root name, so any root with matching children is accepted.
        /// </summary>
        public const String SerializationName = "UserSimpleInputParams";

        public UserSimpleInputParams()
        {
        }
        /// <summary>
        /// Null or empty text leaves the defaults in place: UserID stays Guid.Empty and
        /// Manufacturer stays false.
        /// </summary>
        public UserSimpleInputParams(String serialization)
        {
            LoadSerialization(serialization);
        }
        public UserSimpleInputParams(Guid userID, Boolean manufacturer)
        {
            this.UserID = userID;
            this.Manufacturer = manufacturer;
        }
        public Guid UserID { get; set; }
        public Boolean Manufacturer { get; set; }

        public String GetSerialization()
        {
            StringBuilder strWriter = new StringBuilder();

            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;

            using (XmlWriter wtr = XmlWriter.Create(strWriter, settings))
            {
                // Output looks like a root element with a UserID child holding the 36-character
                // hyphenated GUID and a Manufacturer child holding "True" or "False".
                wtr.WriteStartElement(UserSimpleInputParams.SerializationName);

                wtr.WriteStartElement("UserID");
                wtr.WriteString(this.UserID.ToString());
                wtr.WriteEndElement();

                wtr.WriteStartElement("Manufacturer");
                wtr.WriteString(this.Manufacturer.ToString());
                wtr.WriteEndElement();

                wtr.WriteEndElement();

                // The writer must be flushed and closed before the StringBuilder is read, or
                // buffered closing tags could be missing from the result.
                wtr.Flush();
                wtr.Close();
            }

            return strWriter.ToString();
        }

        public void LoadSerialization(String xml)
        {
            // Null or empty input returns without changing any field; text that is not well-formed
            // XML makes LoadXml throw an XmlException.
            if (String.IsNullOrEmpty(xml))
                return;

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);

            this.LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            // Names are matched case-sensitively and non-element nodes such as whitespace or
            // comments are skipped; if an element repeats, the last one wins.
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType != XmlNodeType.Element)
                    continue;

                switch (node.Name)
                {
                    case "UserID":
                        // Throws FormatException when the text is not a GUID.
                        this.UserID = new Guid(node.InnerText);
                        break;
                    case "Manufacturer":
                        // Boolean.Parse accepts "True" or "false" in any letter case and throws
                        // FormatException for other text such as "1".
                        this.Manufacturer = Boolean.Parse(node.InnerText);
                        break;
                }
            }
        }

    }

    public class FillUserOutput
    {
        public const String SerializationName = "FillUserOutput";
        public ReturnCodes ReturnCode { get; set; }
        public UserData User { get; set; }

        /// <summary>
        /// User must be set before this call, because its own serialization is embedded in the
        /// output.
        /// </summary>
        public String GetSerialization(byte[] encryptionKey, Encoding encoding)
        {
            // The key is checked before any XML is built, so a missing key fails before any other
            // work is done.
            if (encryptionKey == null || encryptionKey.Length == 0)
                throw new InvalidOperationException("An encryption key is required, but no key was passed to this method");

            StringBuilder strWriter = new StringBuilder();

            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;

            using (XmlWriter wtr = XmlWriter.Create(strWriter, settings))
            {
                wtr.WriteStartElement(SerializationName);

                IFormatProvider culture = CultureInfo.InvariantCulture;

                wtr.WriteStartElement("ReturnCode");
                // The enum is written as its underlying integer in the invariant culture, e.g. a
                // member with value 3 becomes "3", so the reader relies on numbers rather than
                // member names.
                wtr.WriteString(Convert.ToInt32(this.ReturnCode).ToString(culture));
                wtr.WriteEndElement();

                wtr.WriteStartElement("User");
                // The user's serialized text goes in a CDATA section so its markup stays as plain
                // text; the reader gets it back through InnerText.
                wtr.WriteCData(this.User.GetSerialization());
                wtr.WriteEndElement();

                wtr.WriteEndElement();

                wtr.Flush();
                wtr.Close();

                // The writer was closed just above, so the XML string is complete before it is
                // turned into bytes with the given encoding and encrypted.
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
            // Decrypted bytes are decoded with the caller's encoding; using a different encoding
            // than the writer did yields text that is not the XML that was written.
            doc.LoadXml(xmlBytes.GetText(encoding));

            this.LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            IFormatProvider culture = CultureInfo.InvariantCulture;

            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType != XmlNodeType.Element)
                    continue;
                switch (node.Name)
                {
                    case "ReturnCode":
                        int code;
                        // Non-numeric text leaves ReturnCode unchanged; a number with no matching
                        // enum member, e.g. "999", is still cast in.
                        if (!int.TryParse(node.InnerText, out code))
                            break;
                        this.ReturnCode = (ReturnCodes)code;
                        break;
                    case "User":
                        // A fresh UserData replaces any earlier one and is filled from the text
                        // that was stored in the CDATA section.
                        this.User = new UserData();
                        this.User.LoadSerialization(node.InnerText);
                        break;
                }
            }
        }

    }

    /// <summary>
    /// Request with no fields; its serialization is only an empty root element.
    /// </summary>
    public class FillUserInputParam
    {
        public const String SerializationName = "FillUserInputParam";
        
        public FillUserInputParam()
        {
        }
        public FillUserInputParam(String serializedInput)
        {
            this.LoadSerialization(serializedInput);
        }
       
        public String GetSerialization()
        {
            StringBuilder strWriter = new StringBuilder();

            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;

            using (XmlWriter wtr = XmlWriter.Create(strWriter, settings))
            {
                // With no children written, the result is the self-closing element
                // "<FillUserInputParam />".
                wtr.WriteStartElement(FillUserInputParam.SerializationName);

                wtr.WriteEndElement();
                

                wtr.Flush();
                wtr.Close();
            }
            return strWriter.ToString();
        }

        public void LoadSerialization(String xml)
        {
            // Null or empty input returns without doing anything; malformed XML makes LoadXml
            // throw.
            if (String.IsNullOrEmpty(xml))
                return;

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);

            this.LoadSerialization(doc.DocumentElement);
        }
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode.ChildNodes != null && rootNode.ChildNodes.Count>0)
            {
                foreach (XmlNode node in rootNode.ChildNodes)
                {
                    if (node.NodeType != XmlNodeType.Element)
                        continue;
                }
            }
        }
    }
}
