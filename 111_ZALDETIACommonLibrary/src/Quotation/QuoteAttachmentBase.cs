/*
 * Models one quote attachment, covering its identity and line links, file bytes and thumbnail,
 * metadata, signatures and access scope, and converts it to and from two formats. The XML path
 * writes into a caller-supplied XmlWriter and leaves out most fields that hold their default. The
 * XML loader reads elements back by name and leaves a property untouched where its element is
 * absent. The binary path writes a version number, then every field in a fixed order that
 * LoadBinarySerialization must read back in exactly that order with matching reader calls. Clone
 * and ResetFieldsForCopy prepare an attachment for duplication into another quote.
 */
using System;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using System.Drawing.Imaging;
using WeltaRia.WebCommon;
namespace ZALDETIA.CommonLibrary.Quotation
{
    public class QuoteAttachmentBase : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written first by GetBinarySerialization and compared on load. Data carrying any other
        /// value is rejected before any field is read, so a change to the binary field layout needs
        /// a new value here.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        private Int32 m_iQuoteAttachmentID;
        private	Guid	m_gQuoteID = new Guid();
        private Guid m_gLineItemMasterID = new Guid();
        private byte[] m_sAttachmentData;
        private DateTime	m_dAttachmentCreatedDate;
        private string	m_sAttachmentFileName; 
        private string m_sAttachmentHashCode;
        private string m_sDescription;

        /// <summary>
        /// Scratch target for Int32.TryParse in LoadSerialization, because a property cannot be
        /// passed as an out argument.
        /// </summary>
        private int iTemp;
        /// <summary>
        /// GetSerialization uses this flag: with SaveToServer set, AttachmentData is written only
        /// when the flag is true.
        /// </summary>
        private bool m_bDirty;
        private bool m_bShowInReports;
        private byte[] m_oThumbnail;
        private Guid m_gAttachmentID;

        public Int32 QuoteAttachmentID { get => m_iQuoteAttachmentID; set => m_iQuoteAttachmentID = value; }
        public Guid QuoteID { get => m_gQuoteID; set => m_gQuoteID = value; }
        public Guid LineItemMasterID { get => m_gLineItemMasterID; set => m_gLineItemMasterID = value; }
        public byte[] AttachmentData { get => m_sAttachmentData; set => m_sAttachmentData = value; }
        public DateTime AttachmentCreatedDate { get => m_dAttachmentCreatedDate; set => m_dAttachmentCreatedDate = value; }
        public string AttachmentFileName { get => m_sAttachmentFileName; set => m_sAttachmentFileName = value; }
        public string AttachmentHashCode { get => m_sAttachmentHashCode; set => m_sAttachmentHashCode = value; }
        public string Description { get => m_sDescription; set => m_sDescription = value; }
        public bool Dirty { get => m_bDirty; set => m_bDirty = value; }
        /// <summary>
        /// True whenever AttachmentData holds an array, even an empty one. Loading XML without an
        /// AttachmentData element keeps the previous value, which is null on a new object.
        /// </summary>
        public bool DataLoaded { get => (AttachmentData != null); }
        public bool ShowInReports { get => m_bShowInReports; set => m_bShowInReports = value; }
        public byte[] Thumbnail { get => m_oThumbnail; set => m_oThumbnail = value; }
        public Guid AttachmentID { get => m_gAttachmentID; set => m_gAttachmentID = value; }
        public int AttachmentNumber { get;set; }

        public Guid LineID { get; set; }
        public QuoteAttachmentType AttachmentType { get; set; }
        public QuoteAttachmentSource AttachmentSource { get; set; }
        public Guid ReportID { get; set; }
        public Guid UserID { get; set; }
        public List<SignedDocumentSignature> Signatures { get; set; }
        public QuoteAttachmentAccessScope AccessScope { get; set; }

        /// <summary>
        /// Copies each property onto a new object. The byte arrays are shared with the source, not
        /// duplicated. Each signature becomes a new SignedDocumentSignature through its copy
        /// constructor, and a null Signatures list stays null on the copy.
        /// </summary>
        public QuoteAttachmentBase Clone()
        {
            QuoteAttachmentBase newClass = new QuoteAttachmentBase();
            newClass.QuoteAttachmentID = QuoteAttachmentID;
            newClass.QuoteID = QuoteID;
            newClass.LineItemMasterID = LineItemMasterID;
            newClass.AttachmentData = AttachmentData;
            newClass.AttachmentCreatedDate = AttachmentCreatedDate;
            newClass.AttachmentFileName = AttachmentFileName;
            newClass.AttachmentHashCode = this.AttachmentHashCode;
            newClass.Description = Description;
            newClass.Dirty = Dirty;
            newClass.ShowInReports = ShowInReports;
            newClass.Thumbnail = Thumbnail;
            newClass.AttachmentID = AttachmentID;
            newClass.LineID = LineID;
            newClass.AttachmentNumber = AttachmentNumber;
            newClass.AttachmentSource = AttachmentSource;
            newClass.AttachmentType = AttachmentType;
            newClass.ReportID = ReportID;
            newClass.UserID = UserID;
            if (Signatures != null)
            {
                newClass.Signatures = new List<SignedDocumentSignature>();
                foreach (var signature in Signatures)
                {
                    newClass.Signatures.Add(new SignedDocumentSignature(signature));
                }
            }
            newClass.AccessScope = AccessScope;
            return newClass;
        }

        /// <summary>
        /// Retargets this attachment to a new quote and line. Only one link is rewritten:
        /// LineItemMasterID when it is set, otherwise LineID, otherwise neither, so an attachment
        /// with both empty stays at quote level. Example: with LineItemMasterID X and LineID Y,
        /// LineItemMasterID becomes newLineID and LineID stays Y.
        /// </summary>
        public void ResetFieldsForCopy(Guid newQuoteID, Guid newLineID)
        {
            // AttachmentID is a unique key so it has to be changed
            this.AttachmentID = System.Guid.NewGuid();
            this.QuoteID = newQuoteID;
            // Marking loaded data dirty makes a later SaveToServer serialization include the
            // bytes. When no data is loaded, Dirty is left as it was.
            if (this.AttachmentData != null)
            {
                this.Dirty = true;
            }
            // attachments can either be mapped by lineItemMasterID or lineID
            if (this.LineItemMasterID != Guid.Empty)
            {
                this.LineItemMasterID = newLineID;
            }
            else if (this.LineID != Guid.Empty)
            {
                this.LineID = newLineID;
            }
        }

        /// <summary>
        /// Writes one QuoteAttachmentBase element into the caller's writer and does not create,
        /// flush or close it. QuoteAttachmentID, QuoteID, LineItemMasterID, AttachmentID, LineID
        /// and AccessScope are written every time. The other elements appear only when they are not
        /// at their default, and LoadSerialization matches this by skipping absent elements.
        /// </summary>
        public void GetSerialization(bool IgnoreAttachmentData, bool SaveToServer, XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("QuoteAttachmentBase");

            myXmlTextWriter.WriteStartElement("QuoteAttachmentID");
            myXmlTextWriter.WriteString(this.QuoteAttachmentID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("QuoteID");
            myXmlTextWriter.WriteString(this.QuoteID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LineItemMasterID");
            myXmlTextWriter.WriteString(this.LineItemMasterID.ToString());
            myXmlTextWriter.WriteEndElement();

            if (!IgnoreAttachmentData)
            {
                // AttachmentData is written only when IgnoreAttachmentData is false, the bytes are
                // non-null, and either this is not a server save or the attachment is dirty.
                // Example: SaveToServer true with Dirty false omits the bytes, while SaveToServer
                // false includes any loaded bytes.
                if (SaveToServer == false  || (SaveToServer == true && this.Dirty == true))
                {
                    if (AttachmentData != null)
                    {
                        myXmlTextWriter.WriteStartElement("AttachmentData");
                        myXmlTextWriter.WriteBase64(this.AttachmentData, 0, AttachmentData.GetLength(0));
                        myXmlTextWriter.WriteEndElement();
                    }
                }
            }

            if (this.AttachmentCreatedDate != System.DateTime.MinValue)
            {
                myXmlTextWriter.WriteStartElement("AttachmentCreatedDate");
                // The invariant culture and fixed pattern keep the text readable by
                // LoadSerialization under any locale. Fractions of a second are dropped.
                myXmlTextWriter.WriteString(this.AttachmentCreatedDate.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(this.AttachmentFileName))
            {
                myXmlTextWriter.WriteStartElement("AttachmentFileName");
                myXmlTextWriter.WriteString(this.AttachmentFileName);
                myXmlTextWriter.WriteEndElement();
            }

            if (string.IsNullOrEmpty(this.AttachmentHashCode) == false)
            {
                myXmlTextWriter.WriteStartElement("AttachmentHashCode");
                myXmlTextWriter.WriteString(this.AttachmentHashCode);
                myXmlTextWriter.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(this.Description))
            {
                myXmlTextWriter.WriteStartElement("Description");
                myXmlTextWriter.WriteString(this.Description);
                myXmlTextWriter.WriteEndElement();
            }

            if (this.Dirty == true)
            {
                myXmlTextWriter.WriteStartElement("Dirty");
                // Written only when true, as bool.ToString's "True", which Convert.ToBoolean reads
                // back on load.
                myXmlTextWriter.WriteString(this.Dirty.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (this.ShowInReports == true)
            {
                myXmlTextWriter.WriteStartElement("ShowInReports");
                myXmlTextWriter.WriteString(this.ShowInReports.ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (Thumbnail != null)
            {
                {
                    myXmlTextWriter.WriteStartElement("Thumbnail");
                    myXmlTextWriter.WriteBase64(Thumbnail, 0, Thumbnail.GetLength(0));
                    myXmlTextWriter.WriteEndElement();
                }
            }

            myXmlTextWriter.WriteStartElement("AttachmentID");
            myXmlTextWriter.WriteString(this.AttachmentID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LineID");
            myXmlTextWriter.WriteString(this.LineID.ToString());
            myXmlTextWriter.WriteEndElement();

            // Zero or negative numbers are not written, so reloading keeps the target's current
            // AttachmentNumber.
            if (this.AttachmentNumber > 0)
            {
                myXmlTextWriter.WriteStartElement("AttachmentNumber");
                myXmlTextWriter.WriteString(this.AttachmentNumber.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            // Enums are stored as their integer values, so renumbering an enum member changes what
            // already-stored data means.
            if(this.AttachmentSource != QuoteAttachmentSource.unknown)
            {
                myXmlTextWriter.WriteStartElement("AttachmentSource");
                myXmlTextWriter.WriteString(Convert.ToInt32(this.AttachmentSource).ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (this.AttachmentType != QuoteAttachmentType.unknown)
            {
                myXmlTextWriter.WriteStartElement("AttachmentType");
                myXmlTextWriter.WriteString(Convert.ToInt32(this.AttachmentType).ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (this.ReportID != Guid.Empty)
            {
                myXmlTextWriter.WriteStartElement("ReportID");
                myXmlTextWriter.WriteString(this.ReportID.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (this.UserID != Guid.Empty)
            {
                myXmlTextWriter.WriteStartElement("UserID");
                myXmlTextWriter.WriteString(this.UserID.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            // A null list writes nothing, while an empty list writes an empty Signatures element,
            // so the two cases stay distinct on reload. Only type, name and date are written;
            // width, height and image are not kept.
            if (this.Signatures != null)
            {
                myXmlTextWriter.WriteStartElement("Signatures");
                foreach (var signature in this.Signatures)
                {
                    myXmlTextWriter.WriteStartElement("Signature");
                    myXmlTextWriter.WriteAttributeString("type", Convert.ToInt32(signature.SignatureType).ToString());
                    myXmlTextWriter.WriteAttributeString("name", signature.Name);
                    myXmlTextWriter.WriteAttributeString("date", signature.SignatureDate.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture));
                    myXmlTextWriter.WriteEndElement();
                }
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteStartElement("AccessScope");
            myXmlTextWriter.WriteString(Convert.ToInt32(this.AccessScope).ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement(); // QuoteAttachmentBase
        }

        public void LoadSerialization(string serialization)
        {
            System.Xml.XmlDocument oXML = new System.Xml.XmlDocument();
            oXML.LoadXml(serialization);
            LoadSerialization(oXML.DocumentElement);
        }

        /// <summary>
        /// Reads each known element under node. A missing element leaves its property as it was, so
        /// loading into an existing object overlays it rather than resetting it. Malformed Guid,
        /// integer, base64, date or boolean text throws from the respective parser.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            System.Xml.XmlNode currentNode = node.SelectSingleNode("QuoteAttachmentID");
            if (currentNode != null)
            {
                // Non-numeric text makes TryParse yield 0, so QuoteAttachmentID becomes 0 instead
                // of throwing.
                Int32.TryParse(currentNode.InnerText, out this.iTemp);
                this.QuoteAttachmentID = this.iTemp;
            }

            currentNode = node.SelectSingleNode("QuoteID");
            if (currentNode != null)
            {
                this.QuoteID = new Guid(currentNode.InnerText);
            }

            currentNode = node.SelectSingleNode("LineItemMasterID");
            if (currentNode != null)
            {
                this.LineItemMasterID = new Guid(currentNode.InnerText);
            }

            currentNode = node.SelectSingleNode("AttachmentData");
            if (currentNode != null)
            {
                this.AttachmentData = System.Convert.FromBase64String(currentNode.InnerText);
            }

            currentNode = node.SelectSingleNode("AttachmentCreatedDate");
            if (currentNode != null)
            {
                // A 10-character value is read as a date only, with time at midnight. Any other
                // value must match the full pattern that GetSerialization writes.
                if (currentNode.InnerText.Length == 10)
                {
                    this.AttachmentCreatedDate = DateTime.ParseExact(currentNode.InnerText, "yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture);
                }
                else
                {
                    this.AttachmentCreatedDate = DateTime.ParseExact(currentNode.InnerText, "yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture);
                }
            }

            currentNode = node.SelectSingleNode("AttachmentFileName");
            if (currentNode != null)
            {
                this.AttachmentFileName = currentNode.InnerText.ToString();
            }

            currentNode = node.SelectSingleNode("AttachmentHashCode");
            if (currentNode != null)
            {
                this.AttachmentHashCode = currentNode.InnerText.ToString();
            }

            currentNode = node.SelectSingleNode("Description");
            if (currentNode != null)
            {
                this.Description = currentNode.InnerText.ToString();
            }

            currentNode = node.SelectSingleNode("Dirty");
            if (currentNode != null)
            {
                this.Dirty = Convert.ToBoolean(currentNode.InnerText.ToString());
            }

            currentNode = node.SelectSingleNode("ShowInReports");
            if (currentNode != null)
            {
                this.ShowInReports = Convert.ToBoolean(currentNode.InnerText.ToString());
            }

            currentNode = node.SelectSingleNode("Thumbnail");
            if (currentNode != null)
            {
                this.Thumbnail = System.Convert.FromBase64String(currentNode.InnerText);
            }

            currentNode = node.SelectSingleNode("AttachmentID");
            if (currentNode != null)
            {
                this.AttachmentID = new Guid(currentNode.InnerText);
            }

            currentNode = node.SelectSingleNode("LineID");
            if (currentNode != null)
            {
                this.LineID = new Guid(currentNode.InnerText);
            }

            currentNode = node.SelectSingleNode("AttachmentNumber");
            if (currentNode != null)
            {
                this.AttachmentNumber = int.Parse(currentNode.InnerText);
            }

            currentNode = node.SelectSingleNode("AttachmentSource");
            if (currentNode != null)
            {
                this.AttachmentSource = (QuoteAttachmentSource)int.Parse(currentNode.InnerText);
            }

            currentNode = node.SelectSingleNode("AttachmentType");
            if (currentNode != null)
            {
                this.AttachmentType = (QuoteAttachmentType)int.Parse(currentNode.InnerText);
            }

            currentNode = node.SelectSingleNode("ReportID");
            if (currentNode != null)
            {
                this.ReportID = new Guid(currentNode.InnerText);
            }

            currentNode = node.SelectSingleNode("UserID");
            if (currentNode != null)
            {
                this.UserID = new Guid(currentNode.InnerText);
            }

            currentNode = node.SelectSingleNode("Signatures");
            if (currentNode != null)
            {
                this.Signatures = new List<SignedDocumentSignature>();
                // Each Signature element must carry type, name and date attributes. A missing one
                // yields a null Attributes entry, and reading its Value throws
                // NullReferenceException.
                foreach (XmlNode signatureNode in currentNode.SelectNodes("Signature"))
                {
                    SignedDocumentSignature signature = new SignedDocumentSignature();
                    signature.SignatureType = (WBCSignatureType)Convert.ToInt32( signatureNode.Attributes["type"].Value);
                    signature.Name = signatureNode.Attributes["name"].Value;
                    signature.SignatureDate = DateTime.ParseExact(signatureNode.Attributes["date"].Value, "yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture);
                    this.Signatures.Add(signature);
                }
            }

            currentNode = node.SelectSingleNode("AccessScope");
            if (currentNode != null)
            {
                this.AccessScope = (QuoteAttachmentAccessScope)int.Parse(currentNode.InnerText);
            }
        }

        /// <summary>
        /// Writes the version, then every field in a fixed sequence that LoadBinarySerialization
        /// reads back. Adding, removing or reordering a field here needs the matching change there
        /// and a new version. Each Write or WriteOptimized call pairs with a specific reader call,
        /// for example WriteOptimized(ReportID) with ReadOptimizedGuid and Write(AttachmentNumber)
        /// with ReadInt32.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.WriteOptimized(QuoteAttachmentID);
            writer.Write(QuoteID);
            writer.Write(LineItemMasterID);
            writer.Write(AttachmentData);
            writer.WriteOptimized(AttachmentCreatedDate);
            writer.WriteOptimized(AttachmentFileName);
            writer.WriteOptimized(this.AttachmentHashCode);         
            writer.WriteOptimized(Description);
            writer.Write(Dirty);
            writer.Write(ShowInReports);
            writer.Write(Thumbnail);
            writer.Write(AttachmentID);
            writer.Write(LineID);
            writer.Write(AttachmentNumber);
            writer.Write(Convert.ToInt32(AttachmentSource));
            writer.Write(Convert.ToInt32(AttachmentType));
            writer.WriteOptimized(ReportID);
            writer.WriteOptimized(UserID);
            // The count is -1 for a null list, which lets the reader tell null from empty. Each
            // signature then contributes its type, name and date only.
            writer.WriteOptimized(this.Signatures == null ? -1 : this.Signatures.Count);
            if (this.Signatures != null)
            {
                foreach (var signature in this.Signatures)
                {
                    writer.WriteOptimized(Convert.ToInt32(signature.SignatureType));
                    writer.WriteOptimized(signature.Name);
                    writer.WriteOptimized(signature.SignatureDate);
                }
            }
            writer.Write(Convert.ToInt32(AccessScope));
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // Rejects data written under any other version before reading a field.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            QuoteAttachmentID = reader.ReadOptimizedInt32();
            QuoteID = reader.ReadGuid();
            LineItemMasterID = reader.ReadGuid();
            AttachmentData = reader.ReadByteArray();
            AttachmentCreatedDate = reader.ReadOptimizedDateTime();
            AttachmentFileName = reader.ReadOptimizedString();
            this.AttachmentHashCode = reader.ReadOptimizedString();
            Description = reader.ReadOptimizedString();
            Dirty = reader.ReadBoolean();
            ShowInReports = reader.ReadBoolean();
            Thumbnail = reader.ReadByteArray();
            AttachmentID = reader.ReadGuid();
            LineID = reader.ReadGuid();
            AttachmentNumber = reader.ReadInt32();
            AttachmentSource = (QuoteAttachmentSource)reader.ReadInt32();
            AttachmentType = (QuoteAttachmentType)reader.ReadInt32();
            ReportID = reader.ReadOptimizedGuid();
            UserID = reader.ReadOptimizedGuid();
            var signatureCount = reader.ReadOptimizedInt32();
            // A count of -1 leaves Signatures as it was, which is null on a new object. A count of
            // 0 produces an empty list.
            if (signatureCount >= 0)
            {
                this.Signatures = new List<SignedDocumentSignature>();
                for (int i = 0; i < signatureCount; i++)
                {
                    SignedDocumentSignature signature = new SignedDocumentSignature();
                    signature.SignatureType = (WBCSignatureType)reader.ReadOptimizedInt32();
                    signature.Name = reader.ReadOptimizedString();
                    signature.SignatureDate = reader.ReadOptimizedDateTime();
                    this.Signatures.Add(signature);
                }
            }
            AccessScope = (QuoteAttachmentAccessScope)reader.ReadInt32();

            // The reader is closed only on a top-level load. When a parent object is reading, the
            // reader is left open for the parent to continue with.
            if (CalledFromParent == false)
            {
                reader.Close();
            }
        }
    }
}
