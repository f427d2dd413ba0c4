/*
 * Stores a small set of client timestamps, flags and screen dimensions in an encrypted file and
 * reads them back. WriteConfig takes the XML fragment from GetSerialization, has
 * BaseCampEncryption turn it into TripleDES ciphertext and writes the bytes to disk.
 * LoadFromConfig runs the same chain in reverse: it decrypts, decodes the bytes as UTF-8 and hands
 * the XML to LoadSerialization. Every BaseCampEncryption instance carries the same key and IV
 * arrays, so a file written by one instance decrypts in another.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// Wraps TripleDES with a key and IV fixed in the field initializers and the provider's default
    /// cipher mode and padding, so Encrypt and Decrypt undo each other across instances and across
    /// runs.
    /// </summary>
    public class BaseCampEncryption
    {
        /// <summary>
        /// A 24-byte array makes this a three-key TripleDES key; changing it means data encrypted
        /// earlier can no longer be decrypted by this class.
        /// </summary>
        private byte[] m_EncryptionKey = new byte[] { 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24 };
        /// <summary>
        /// Both CreateEncryptor and CreateDecryptor read this one field, so the two directions stay
        /// matched as long as it is changed only here.
        /// </summary>
        private byte[] m_EncryptionIV = new byte[] { 24, 23, 22, 21, 20, 19, 18, 17, 16, 15, 14, 13, 12, 11, 10, 9, 8, 7, 6, 5, 4, 3, 2, 1 };
        public byte[] Encrypt(string Data)
        {
            return UnicodeEncrypt(Data);
        }//Encrypt

        /// <summary>
        /// The ciphertext length is the UTF-8 byte count rounded up to the 8-byte TripleDES block,
        /// plus a whole extra block when the count is already a multiple. So 5 bytes give 8, 8
        /// bytes give 16, and an empty string gives 8.
        /// </summary>
        public byte[] UnicodeEncrypt(string Data)
        {
            TripleDESCryptoServiceProvider tdProvider = new TripleDESCryptoServiceProvider();
            char[] cArray = Data.ToCharArray();
            MemoryStream oMemStream = new MemoryStream();
            CryptoStream oCryptStream = new CryptoStream(oMemStream, tdProvider.CreateEncryptor(m_EncryptionKey, m_EncryptionIV), CryptoStreamMode.Write);
            
            // The text is encoded as UTF-8, not UTF-16, which is why LoadFromConfig decodes the
            // decrypted bytes with Encoding.UTF8.
            byte[] bytes = Encoding.UTF8.GetBytes(Data);

            oCryptStream.Write(bytes, 0, bytes.Length);

            // This call pads and encrypts the last partial block, so the MemoryStream must be read
            // only after it or the final 8 bytes would be missing.
            oCryptStream.FlushFinalBlock();
            oMemStream.Flush();

            byte[] byteArray = oMemStream.ToArray();
            oCryptStream.Close();

            return byteArray;
        }//Encrypt

        /// <summary>
        /// Returns the raw plaintext bytes and leaves text decoding to the caller; the input must
        /// be ciphertext made with this same key and IV.
        /// </summary>
        public byte[] Decrypt(byte[] Data)
        {
            TripleDESCryptoServiceProvider tdProvider = new TripleDESCryptoServiceProvider();
            MemoryStream oMemStream = new MemoryStream();
            CryptoStream oCryptStream = new CryptoStream(oMemStream, tdProvider.CreateDecryptor(m_EncryptionKey, m_EncryptionIV), CryptoStreamMode.Write);

            for (int i = 0; i < Data.Length; i++)
            {
                oCryptStream.WriteByte(Data[i]);
            }

            // The final block is decrypted here and its padding stripped. Input that is not a
            // whole number of 8-byte blocks, or whose padding does not check out, raises a
            // CryptographicException from this call.
            oCryptStream.FlushFinalBlock();

            byte[] byteArray = oMemStream.ToArray();
            oMemStream.Flush();
            oCryptStream.Close();

            return byteArray;
        }
    }


    /// <summary>
    /// Holds the client's timestamps, three flags and the screen size, and converts them to and
    /// from the XML that WriteConfig and LoadFromConfig store.
    /// </summary>
    public class BaseCampAppInfo
    {
        private DateTime m_dtLastFENMEROConnection;
        private DateTime m_dtLastLowVersionQuestion;
        private bool m_bEnableMessages;
        private DateTime m_dtLastPerformanceSend;
        private DateTime m_dtLastAutoFind;
        private DateTime m_dtLastAutoload;
        private int m_iScreenResWidth;
        private int m_iScreenResHeight;
        private bool m_bFenevisionExists;
        private bool m_bEdgeNetExists;

        public DateTime LastFENMEROConnection
        {
            get { return m_dtLastFENMEROConnection; }
            set { m_dtLastFENMEROConnection = value; }
        }
        public DateTime LastLowVersionQuestion
        {
            get { return m_dtLastLowVersionQuestion; }
            set { m_dtLastLowVersionQuestion = value; }
        }
        public bool EnableMessages
        {
            get { return m_bEnableMessages; }
            set { m_bEnableMessages = value; }
        }
        public DateTime LastPerformanceDataSend
        {
            get { return m_dtLastPerformanceSend; }
            set { m_dtLastPerformanceSend = value; }
        }
        public DateTime LastAutoFind
        {
            get { return m_dtLastAutoFind; }
            set { m_dtLastAutoFind = value; }
        }
        public DateTime LastAutoload
        {
            get { return m_dtLastAutoload; }
            set { m_dtLastAutoload = value; }
        }
        public int ScreenResWidth
        {
            get { return m_iScreenResWidth; }
            set { m_iScreenResWidth = value; }
        }
        public int ScreenResHeight
        {
            get { return m_iScreenResHeight; }
            set { m_iScreenResHeight = value; }
        }
        public bool FenevisionExists
        {
            get { return m_bFenevisionExists; }
            set { m_bFenevisionExists = value; }
        }
        public bool EdgenetExists
        {
            get { return m_bEdgeNetExists; }
            set { m_bEdgeNetExists = value; }
        }
        /// <summary>
        /// LastFENMEROConnection and LastLowVersionQuestion start at the current local time and the
        /// other three timestamps at DateTime.MinValue. Screen size starts at zero and all flags at
        /// false; LoadFromConfig replaces only the values found in the file.
        /// </summary>
        public BaseCampAppInfo()
        {
            LastFENMEROConnection = DateTime.Now;
            LastLowVersionQuestion = DateTime.Now;
            EnableMessages = false;
            LastPerformanceDataSend = System.DateTime.MinValue;
            m_dtLastAutoFind = System.DateTime.MinValue;
            m_dtLastAutoload = System.DateTime.MinValue;
            m_iScreenResWidth = 0;
            m_iScreenResHeight = 0;
            FenevisionExists = false;
            EdgenetExists = false;
        }

        /// <summary>
        /// FileMode.Create replaces any existing file at Path. BinaryWriter.Write(byte[]) writes
        /// the ciphertext with no length prefix, so the file length equals the ciphertext length,
        /// which LoadFromConfig relies on when it reads the whole file as one block.
        /// </summary>
        public void WriteConfig(string Path)
        {
            string serialization = GetSerialization();

            BaseCampEncryption oEncryptor = new BaseCampEncryption();
            byte[] EncryptedBits = oEncryptor.Encrypt(serialization);

            BinaryWriter file = new BinaryWriter(File.Open(Path, FileMode.Create));

            file.Write(EncryptedBits);
            file.Close();

            BaseCampSharedFunctions.SetFileSecurity(Path);
        }

        /// <summary>
        /// A missing file is not an error: the method returns and the object keeps its current
        /// values. Read, decrypt and parse failures propagate, since nothing here catches
        /// exceptions.
        /// </summary>
        public void LoadFromConfig(string Path)
        {
            if (System.IO.File.Exists(Path))
            {
                BinaryReader file = new BinaryReader(File.Open(Path, FileMode.Open, FileAccess.Read, FileShare.Read));
                byte[] EncryptedBits = file.ReadBytes((int)file.BaseStream.Length);
                file.Close();

                BaseCampEncryption oDecryptor = new BaseCampEncryption();
                byte[] DecryptedBits = oDecryptor.Decrypt(EncryptedBits);

                LoadSerialization(System.Text.Encoding.UTF8.GetString(DecryptedBits));
            }
        }

        /// <summary>
        /// Produces a ClientConfig fragment with no XML declaration. DateTime values use the
        /// invariant culture's general pattern, which carries whole seconds only and no
        /// DateTimeKind, so milliseconds and kind are lost on a save-and-load round trip. Booleans
        /// come out as "True" or "False".
        /// </summary>
        public string GetSerialization()
        {
            System.Xml.XmlWriterSettings oSettings = new System.Xml.XmlWriterSettings();
            oSettings.Indent = true;
            oSettings.OmitXmlDeclaration = true;
            oSettings.ConformanceLevel = System.Xml.ConformanceLevel.Auto;

            StringBuilder sb = new StringBuilder();
            System.Xml.XmlWriter xwriter = System.Xml.XmlWriter.Create(sb, oSettings);

            xwriter.WriteStartElement("ClientConfig");

            xwriter.WriteStartElement("LastFENMEROConnection", null);
            xwriter.WriteString(this.LastFENMEROConnection.ToString(System.Globalization.CultureInfo.InvariantCulture));
            xwriter.WriteEndElement();

            xwriter.WriteStartElement("LastLowVersionQuestion", null);
            xwriter.WriteString(this.LastLowVersionQuestion.ToString(System.Globalization.CultureInfo.InvariantCulture));
            xwriter.WriteEndElement();

            xwriter.WriteStartElement("EnableMessages", null);
            xwriter.WriteString(this.EnableMessages.ToString());
            xwriter.WriteEndElement();

            xwriter.WriteStartElement("LastPerformanceDataSend", null);
            xwriter.WriteString(this.LastPerformanceDataSend.ToString(System.Globalization.CultureInfo.InvariantCulture));
            xwriter.WriteEndElement();

            xwriter.WriteStartElement("LastAutoFind", null);
            xwriter.WriteString(this.LastAutoFind.ToString(System.Globalization.CultureInfo.InvariantCulture));
            xwriter.WriteEndElement();

            xwriter.WriteStartElement("LastAutoload", null);
            xwriter.WriteString(this.LastAutoload.ToString(System.Globalization.CultureInfo.InvariantCulture));
            xwriter.WriteEndElement();

            xwriter.WriteStartElement("ScreenResWidth", null);
            xwriter.WriteString(this.ScreenResWidth.ToString());
            xwriter.WriteEndElement();

            xwriter.WriteStartElement("ScreenResHeight", null);
            xwriter.WriteString(this.ScreenResHeight.ToString());
            xwriter.WriteEndElement();

            xwriter.WriteStartElement("EdgenetExists", null);
            xwriter.WriteString(this.EdgenetExists.ToString());
            xwriter.WriteEndElement();

            xwriter.WriteStartElement("FenevisionExists", null);
            xwriter.WriteString(this.FenevisionExists.ToString());
            xwriter.WriteEndElement();

            xwriter.WriteEndElement();

            xwriter.Flush();
            xwriter.Close();

            return sb.ToString();
        }

        /// <summary>
        /// The text must parse as a complete document with one root element, or LoadXml throws an
        /// XmlException. A null XmlResolver keeps the parser from resolving external entities or
        /// DTD references.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();
            xmlDoc.XmlResolver = null;
            xmlDoc.LoadXml(serialization);
            this.LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// Finds direct children by element name, so element order does not matter, and a missing
        /// element leaves its property unchanged. Properties are set one at a time, so a value that
        /// fails to convert throws after the earlier properties have already been updated.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            System.Xml.XmlNode val = node.SelectSingleNode("LastFENMEROConnection");
            if (val != null)
            {
                LastFENMEROConnection = Convert.ToDateTime(val.InnerText, System.Globalization.CultureInfo.InvariantCulture);
            }

            val = node.SelectSingleNode("LastLowVersionQuestion");
            if (val != null)
            {
                LastLowVersionQuestion = Convert.ToDateTime(val.InnerText, System.Globalization.CultureInfo.InvariantCulture);
            }

            val = node.SelectSingleNode("EnableMessages");
            if (val != null)
            {
                EnableMessages = Convert.ToBoolean(val.InnerText);
            }

            val = node.SelectSingleNode("LastPerformanceDataSend");
            if (val != null)
            {
                LastPerformanceDataSend = Convert.ToDateTime(val.InnerText, System.Globalization.CultureInfo.InvariantCulture);
            }

            val = node.SelectSingleNode("LastAutoFind");
            if (val != null)
            {
                LastAutoFind = Convert.ToDateTime(val.InnerText, System.Globalization.CultureInfo.InvariantCulture);
            }

            val = node.SelectSingleNode("LastAutoload");
            if (val != null)
            {
                LastAutoload = Convert.ToDateTime(val.InnerText, System.Globalization.CultureInfo.InvariantCulture);
            }

            val = node.SelectSingleNode("ScreenResWidth");
            if (val != null)
            {
                ScreenResWidth = Convert.ToInt32(val.InnerText);
            }

            val = node.SelectSingleNode("ScreenResHeight");
            if (val != null)
            {
                ScreenResHeight = Convert.ToInt32(val.InnerText);
            }

            val = node.SelectSingleNode("EdgenetExists");
            if (val != null)
            {
                EdgenetExists = bool.Parse(val.InnerText);
            }

            val = node.SelectSingleNode("FenevisionExists");
            if (val != null)
            {
                FenevisionExists = bool.Parse(val.InnerText);
            }
        }
    }
}
