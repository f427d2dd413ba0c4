/*
 * Defines result types for client lookups. These are a typed ArrayList of ClientsStruct, and a
 * list of ClientsStructSearchResult records, each carrying a contact ID with billing and shipping
 * address fields. A record turns into XML and back through GetSerialization and LoadSerialization,
 * and into a versioned binary stream through the WELLERIABinarySerialization overrides. The list
 * builds its XML by joining each record's XML under one root, and rebuilds itself by loading every
 * child of that root as a record. Binary handling of the list sits in its generic base, which this
 * class supplies with a version number and the child type.
 */
using System;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Only the indexer is typed. Add and the other ArrayList members accept any object, and
    /// reading an element that is not a ClientsStruct throws InvalidCastException.
    /// </summary>
    public class ClientsStructList : System.Collections.ArrayList
    {
        public ClientsStruct this[int indexin]
        {
            get { return (ClientsStruct)base[indexin]; }
            set { base[indexin] = value; }
        }
    }

    public class ClientsStructSearchResultList : WELLERIABinarySerializationList<ClientsStructSearchResult>
    {
        /// <summary>
        /// Handed to the generic base through BinarySerializeVersion.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Each record writes its own complete XML string, which is inserted raw between the list's
        /// start and end tags.
        /// </summary>
        public string GetSerialization()
        {
            System.Text.StringBuilder strXMLOutput = new System.Text.StringBuilder();
            XmlWriter myXmlTextWriter = System.Xml.XmlWriter.Create(strXMLOutput, XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("ClientsStructSearchResultList");

            foreach (ClientsStructSearchResult cont in this)
            {
                myXmlTextWriter.WriteRaw(cont.GetSerialization());
            }

            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            
            return strXMLOutput.ToString();
        }

        /// <summary>
        /// Appends to whatever the list already holds and does not clear it first. Every child of
        /// the root is loaded as a record whatever its element name. A child missing a field throws
        /// part-way through, leaving the records before it already added.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);
            foreach (XmlNode xn in doc.DocumentElement.ChildNodes)
            {
                ClientsStructSearchResult cont = new ClientsStructSearchResult();
                cont.LoadSerialization(xn);
                this.Add(cont);
            }
        }

        protected override short BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        /// <summary>
        /// Returns ClientsStructSearchResult as the child type for the generic base.
        /// </summary>
        protected override Type ChildObjectType
        {
            get { return typeof(ClientsStructSearchResult); }
        }
    }

    /// <summary>
    /// All 19 values are auto-properties with no initial values, so strings start null and
    /// ContactID starts as Guid.Empty.
    /// </summary>
    public class ClientsStructSearchResult : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        public Guid ContactID { get; set; }
        public string ShipName { get; set; }
        public string ShipFirstName { get; set; }
        public string ShipLastName { get; set; }
        public string ShipCity { get; set; }
        public string ShipState { get; set; }
        public string ShipPotalCode { get; set; }
        public string ShipPhone { get; set; }
        public string ShipFax { get; set; }
        public string ShipAddress1 { get; set; }
        public string ShipAddress2 { get; set; }
        public string BillName { get; set; }
        public string BillCity { get; set; }
        public string BillState { get; set; }
        public string BillPotalCode { get; set; }
        public string BillPhone { get; set; }
        public string BillFax { get; set; }
        public string BillAddress1 { get; set; }
        public string BillAddress2 { get; set; }

        /// <summary>
        /// Writes billing fields, then ContactID, then shipping fields, in the same order the
        /// binary writer uses. XmlWriter.WriteString writes no text for null, so a null property
        /// comes back as an empty string after an XML round trip.
        /// </summary>
        public string GetSerialization()
        {
            System.Text.StringBuilder strXMLOutput = new System.Text.StringBuilder();
            XmlWriter myXmlTextWriter = System.Xml.XmlWriter.Create(strXMLOutput, XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("ClientsSturctSearchResult");
            myXmlTextWriter.WriteStartElement("BillAddress1");
            myXmlTextWriter.WriteString(BillAddress1);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("BillAddress2");
            myXmlTextWriter.WriteString(BillAddress2);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("BillCity");
            myXmlTextWriter.WriteString(BillCity);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("BillFax");
            myXmlTextWriter.WriteString(BillFax);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("BillName");
            myXmlTextWriter.WriteString(BillName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("BillPhone");
            myXmlTextWriter.WriteString(BillPhone);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("BillPotalCode");
            myXmlTextWriter.WriteString(BillPotalCode);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("BillState");
            myXmlTextWriter.WriteString(BillState);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ContactID");
            // Guid.ToString() gives the default hyphenated form, which new Guid(string) in
            // LoadSerialization accepts.
            myXmlTextWriter.WriteString(ContactID.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ShipAddress1");
            myXmlTextWriter.WriteString(ShipAddress1);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ShipAddress2");
            myXmlTextWriter.WriteString(ShipAddress2);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ShipCity");
            myXmlTextWriter.WriteString(ShipCity);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ShipFax");
            myXmlTextWriter.WriteString(ShipFax);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ShipName");
            myXmlTextWriter.WriteString(ShipName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ShipFirstName");
            myXmlTextWriter.WriteString(ShipFirstName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ShipLastName");
            myXmlTextWriter.WriteString(ShipLastName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ShipPhone");
            myXmlTextWriter.WriteString(ShipPhone);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ShipPotalCode");
            myXmlTextWriter.WriteString(ShipPotalCode);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ShipState");
            myXmlTextWriter.WriteString(ShipState);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteEndElement();
            
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return strXMLOutput.ToString();
        }

        /// <summary>
        /// The root element's name is not checked; only its child elements are read.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);  
        }

        /// <summary>
        /// All 19 elements are required. SelectSingleNode returns null for a missing one, and the
        /// following InnerText throws NullReferenceException, leaving the fields read before it
        /// already set. The method is virtual, so a subclass can extend the read.
        /// </summary>
        public virtual void LoadSerialization(XmlNode node)
        {
            XmlNode xmlNode;
            xmlNode = node.SelectSingleNode("BillAddress1");
            this.BillAddress1 = xmlNode.InnerText;
            xmlNode = node.SelectSingleNode("BillAddress2");
            this.BillAddress2 = xmlNode.InnerText;
            xmlNode = node.SelectSingleNode("BillCity");
            this.BillCity = xmlNode.InnerText;
            xmlNode = node.SelectSingleNode("BillFax");
            this.BillFax = xmlNode.InnerText;
            xmlNode = node.SelectSingleNode("BillName");
            this.BillName = xmlNode.InnerText;
            xmlNode = node.SelectSingleNode("BillPhone");
            this.BillPhone = xmlNode.InnerText;
            xmlNode = node.SelectSingleNode("BillPotalCode");
            this.BillPotalCode = xmlNode.InnerText;
            xmlNode = node.SelectSingleNode("BillState");
            this.BillState = xmlNode.InnerText;
            xmlNode = node.SelectSingleNode("ContactID");
            // Throws FormatException if the text is not a valid GUID.
            this.ContactID = new Guid(xmlNode.InnerText);
            xmlNode = node.SelectSingleNode("ShipAddress1");
            this.ShipAddress1 = xmlNode.InnerText;
            xmlNode = node.SelectSingleNode("ShipAddress2");
            this.ShipAddress2 = xmlNode.InnerText;
            xmlNode = node.SelectSingleNode("ShipCity");
            this.ShipCity = xmlNode.InnerText;
            xmlNode = node.SelectSingleNode("ShipFax");
            this.ShipFax = xmlNode.InnerText;
            xmlNode = node.SelectSingleNode("ShipName");
            this.ShipName = xmlNode.InnerText;
            xmlNode = node.SelectSingleNode("ShipFirstName");
            this.ShipFirstName = xmlNode.InnerText;
            xmlNode = node.SelectSingleNode("ShipLastName");
            this.ShipLastName = xmlNode.InnerText;
            xmlNode = node.SelectSingleNode("ShipPhone");
            this.ShipPhone = xmlNode.InnerText;
            xmlNode = node.SelectSingleNode("ShipPotalCode");
            this.ShipPotalCode = xmlNode.InnerText;
            xmlNode = node.SelectSingleNode("ShipState");
            this.ShipState = xmlNode.InnerText;          
        }

        /// <summary>
        /// Version 1 layout: the version, then the 19 fields in this order. LoadBinarySerialization
        /// must read the same sequence, so any change here needs the matching change there and a
        /// new version number.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            //Version
            writer.WriteOptimized(m_iBinarySerializeVersion);

            //Normal properties
            writer.Write(this.BillAddress1);
            writer.Write(this.BillAddress2);
            writer.Write(this.BillCity);
            writer.Write(this.BillFax);
            writer.Write(this.BillName);
            writer.Write(this.BillPhone);
            writer.Write(this.BillPotalCode);
            writer.Write(this.BillState);
            // ContactID is written as a Guid value and read back with ReadGuid; every other field
            // is a string.
            writer.Write(this.ContactID);
            writer.Write(this.ShipAddress1);
            writer.Write(this.ShipAddress2);
            writer.Write(this.ShipCity);
            writer.Write(this.ShipFax);
            writer.Write(this.ShipName);
            writer.Write(this.ShipFirstName);
            writer.Write(this.ShipLastName);
            writer.Write(this.ShipPhone);
            writer.Write(this.ShipPotalCode);
            writer.Write(this.ShipState);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// The version is checked before any field is read, so a mismatched stream leaves the
        /// object unchanged.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            int version = reader.ReadOptimizedInt16();
            if (version != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            //Normal properties
            this.BillAddress1 = reader.ReadString();
            this.BillAddress2 = reader.ReadString();
            this.BillCity = reader.ReadString();
            this.BillFax = reader.ReadString();
            this.BillName = reader.ReadString();
            this.BillPhone = reader.ReadString();
            this.BillPotalCode = reader.ReadString();
            this.BillState = reader.ReadString();
            this.ContactID = reader.ReadGuid();
            this.ShipAddress1 = reader.ReadString();
            this.ShipAddress2 = reader.ReadString();
            this.ShipCity = reader.ReadString();
            this.ShipFax = reader.ReadString();
            this.ShipName = reader.ReadString();
            this.ShipFirstName = reader.ReadString();
            this.ShipLastName = reader.ReadString();
            this.ShipPhone = reader.ReadString();
            this.ShipPotalCode = reader.ReadString();
            this.ShipState = reader.ReadString();

            // When the load is nested inside a parent's stream, the reader stays open for the
            // parent's remaining fields.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
    }
}
