/*
 * Holds one installation category and converts it to and from two formats. The category has an
 * identifier, a name, a license identifier, an optional client Guid and a nested charge list. The
 * XML path writes only fields with non-default values and reads back whatever elements are
 * present. The charge list is nested as its own escaped XML text. The binary path writes a version
 * number and then the fields in a fixed order, and the reader must check that version and consume
 * the fields in the same order.
 */
using System;
using System.Globalization;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class InstallationCategory : WELLERIABinarySerialization
    {
        /// <summary>
        /// Version written first in the binary form. LoadBinarySerialization rejects any stream
        /// whose leading value differs, so change it whenever the field order below changes.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        private int m_iCategoryID;
        private string m_sCategoryName;   
        private int m_iLicenseID;
        /// <summary>
        /// Backing field for Charges. The constructor sets it to an empty list, and both load paths
        /// fill this existing instance rather than assigning a new one.
        /// </summary>
        private InstallationChargeList m_oICL;
        public int CategoryID { get => m_iCategoryID; set => m_iCategoryID = value; }

        public string CategoryName { get => m_sCategoryName; set => m_sCategoryName = value; }

        public int LicenseID { get => m_iLicenseID; set => m_iLicenseID = value; }

        /// <summary>
        /// Null means no client. The binary form stores null as Guid.Empty and turns Guid.Empty
        /// back into null when reading.
        /// </summary>
        public Guid? ClientID { get; set; }

        public InstallationChargeList Charges { get => m_oICL; set => m_oICL = value; }

        public InstallationCategory()
        {
            CategoryID = 0;
            CategoryName = string.Empty;
            LicenseID = 0;
            Charges = new InstallationChargeList();
            ClientID = null;
        }

        /// <summary>
        /// Copies the scalar fields and ClientID, and takes the charges from Charges.Clone().
        /// </summary>
        public InstallationCategory Clone()
        {
            return new InstallationCategory
            {
                CategoryID = this.CategoryID,
                CategoryName = this.CategoryName,
                LicenseID = this.LicenseID,
                Charges = this.Charges.Clone(),
                ClientID = this.ClientID
            };
        }

        private string GetAttrValue(XmlNode node, int Count)
        {
            XmlNamedNodeMap myAttr = node.Attributes;

            if (myAttr.Count > 0)
            {
                return myAttr.Item(Count).Value;
            }

            return null;
        }

        /// <summary>
        /// Builds an InstallationCategory element with a child only for each field holding a
        /// non-default value: the IDs only when greater than zero, the name only when not empty,
        /// ClientID only when set, and Charges only when it has items.
        /// </summary>
        public virtual string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("InstallationCategory");

            IFormatProvider provider = CultureInfo.InvariantCulture;

            if (this.CategoryID > 0)
            {
                writer.WriteStartElement("CategoryID");
                writer.WriteString(this.CategoryID.ToString());
                writer.WriteEndElement();
            }

            if (this.CategoryName != string.Empty)
            {
                writer.WriteStartElement("CategoryName");
                writer.WriteString(this.CategoryName);
                writer.WriteEndElement();
            }

            if (this.LicenseID > 0)
            {
                writer.WriteStartElement("LicenseID");
                writer.WriteString(this.LicenseID.ToString());
                writer.WriteEndElement();
            }


            if (ClientID != null)
            {
                writer.WriteStartElement("ClientID");
                // The nullable's ToString yields the Guid text, which new Guid in
                // LoadSerialization parses back.
                writer.WriteString(this.ClientID.ToString());
                writer.WriteEndElement();
            }

            if (this.Charges != null && this.Charges.Count > 0)
            {
                writer.WriteStartElement("Charges");
                // The charge list's own XML is written as text, so its markup is escaped.
                // LoadSerialization reads it through InnerText, which hands the unescaped string
                // to Charges.LoadSerialization.
                writer.WriteString(this.Charges.GetSerialization());
                writer.WriteEndElement();
            }

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        public virtual void LoadSerialization(string serialization)
        {
            XmlDocument oDocument = new XmlDocument();
            oDocument.LoadXml(serialization);
            this.LoadSerialization(oDocument.DocumentElement);
        }

        /// <summary>
        /// Assigns only the elements that are present. For example, XML holding only a CategoryName
        /// element changes the name and keeps every other field as it was.
        /// </summary>
        public virtual void LoadSerialization(XmlNode node)
        {
            IFormatProvider provider = CultureInfo.InvariantCulture;

            if (node.Attributes != null)
            {
                XmlNode x = node.Attributes.GetNamedItem("CultureInfo");

                if (x != null)
                {
                    provider = new CultureInfo(x.Value, true);
                }
            }

            XmlNode xmlNode =node.SelectSingleNode("CategoryID");
            if (xmlNode != null)
                Int32.TryParse(xmlNode.InnerText, out m_iCategoryID);

            xmlNode = node.SelectSingleNode("CategoryName");
            if (xmlNode != null)
                this.CategoryName = xmlNode.InnerText;

            xmlNode = node.SelectSingleNode("LicenseID");
            if (xmlNode != null)
                Int32.TryParse(xmlNode.InnerText, out m_iLicenseID);

            xmlNode = node.SelectSingleNode("ClientID");
            // Unlike the ID fields, text that is not a valid Guid makes this constructor throw.
            if (xmlNode != null)
                this.ClientID = new Guid(xmlNode.InnerText);

            xmlNode = node.SelectSingleNode("Charges");
            if (xmlNode != null)
                this.Charges.LoadSerialization(xmlNode.InnerText);
        }

        /// <summary>
        /// Writes the version, CategoryID, CategoryName, LicenseID, ClientID and the nested charge
        /// bytes in this order; LoadBinarySerialization reads them back in the same sequence.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.WriteOptimized(this.CategoryID);
            writer.Write(this.CategoryName);
            writer.WriteOptimized(this.LicenseID);

            if (this.ClientID != null)
                writer.Write(this.ClientID.Value);
            else
                writer.Write(Guid.Empty);
         
            writer.Write(this.Charges.GetBinarySerialization());

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // A version other than 1 stops loading with an exception before any field changes.
            short iVersion = reader.ReadOptimizedInt16();

            if (iVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            this.CategoryID = reader.ReadOptimizedInt32();
            this.CategoryName = reader.ReadString();
            this.LicenseID = reader.ReadOptimizedInt32();           
            this.ClientID = reader.ReadGuid();
            if (this.ClientID == null || this.ClientID == Guid.Empty)
                this.ClientID = null;
            this.Charges.LoadBinarySerialization(reader.ReadByteArray());

            // Only a top-level load closes the reader. When a parent is reading a larger stream,
            // the reader stays open for the data that follows.
            if (CalledFromParent == false)
            {
                reader.Close();
            }
        }

    }
}
