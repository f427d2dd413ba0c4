/*
 * Holds a customer contact's ID, name, phone number and integration ID, and round-trips them
 * through XML and a versioned binary form. Identity rests on the ID alone: Equals and GetHashCode
 * use only it, and a contact with an empty ID is equal to nothing. In the XML form each field is
 * the Value attribute of a child element, and the loader takes the first attribute of each
 * element, whatever its name.
 */
namespace ZALDETIA.CommonLibrary
{
	using System;
	using System.Xml;
    using System.Text;
    using System.IO;

    using WeltaRia.WebCommon;

    public class CustomerContact : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Defaults of Guid.Empty and empty strings let ToString and the serializers work on a
        /// fresh instance.
        /// </summary>
        private Guid   m_gID		  = Guid.Empty;
	    private string m_sName			= "";
	    private string m_sPhoneNumber	= "";
        private string m_sIntegrationID = "";


        public Guid ID
        {
            get { return m_gID;  }
            set { m_gID = value; }
        }

        public string Name
        {
            get { return m_sName;  }
            set { m_sName = value; }
        }

        public string PhoneNumber
        {
            get { return m_sPhoneNumber;  }
            set { m_sPhoneNumber = value; }
        }

        public string IntegrationID
        {
            get { return m_sIntegrationID;  }
            set { m_sIntegrationID = value; }
        }
        

        /// <summary>
        /// Produces the same element layout that LoadSerialization(XmlNode) looks up by name.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder oSB = new StringBuilder();

            XmlWriter myXmlTextWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());
            myXmlTextWriter.WriteStartElement("CustomerContact");

            myXmlTextWriter.WriteStartElement("ID");
            myXmlTextWriter.WriteAttributeString("Value", this.ID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Name");
            myXmlTextWriter.WriteAttributeString("Value", this.Name);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("PhoneNumber");
            myXmlTextWriter.WriteAttributeString("Value", this.PhoneNumber);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("IntegrationID");
            myXmlTextWriter.WriteAttributeString("Value", this.IntegrationID);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return oSB.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            // Input not wrapped in angle brackets is treated as entity-escaped XML, so &lt; and
            // &gt; are turned back into brackets before parsing.
            if (!serialization.StartsWith("<") || !serialization.EndsWith(">"))
            {
                // For example, "&lt;CustomerContact&gt;…" becomes "<CustomerContact>…". Other
                // entities such as &amp; are left for the XML parser.
                serialization = serialization.Replace("&lt;", "<").Replace("&gt;", ">");
            }

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            this.LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(System.Xml.XmlNode node)
        {
            System.Xml.XmlNode nodeTmp = node.SelectSingleNode("ID");

            try
            {
                // Any failure while reading the ID is swallowed, whether a missing element, no
                // attribute or a malformed GUID, and m_gID keeps its previous value. Name,
                // PhoneNumber and IntegrationID have no such guard, so a missing element for any
                // of them throws.
                this.m_gID = new Guid(this.GetAttrValue(nodeTmp, 0));
            }
            catch
            {

            }

            nodeTmp = node.SelectSingleNode("Name");
            this.m_sName = this.GetAttrValue(nodeTmp, 0);

            nodeTmp = node.SelectSingleNode("PhoneNumber");
            this.m_sPhoneNumber = this.GetAttrValue(nodeTmp, 0);

            nodeTmp = node.SelectSingleNode("IntegrationID");
            this.m_sIntegrationID = this.GetAttrValue(nodeTmp, 0);
        }

        private string GetAttrValue(System.Xml.XmlNode node, int Count)
        {
            // Count is a position, not a number of items. A null node or an index past the last
            // attribute makes this throw.
            return node.Attributes.Item(Count).Value;

        }

        /// <summary>
        /// A name "Desk" with phone "42" gives "Desk 42"; with an empty phone it gives "Desk" with
        /// no trailing space.
        /// </summary>
        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append(this.Name);
            if (this.PhoneNumber.Length > 0)
            {
                sb.Append(" " + this.PhoneNumber);
            }
            return (sb.ToString());
        }

        /// <summary>
        /// A null or non-contact argument fails the type test and returns false. A contact with
        /// Guid.Empty as its ID is unequal even to itself. Otherwise two contacts with the same ID
        /// are equal even when their names or phone numbers differ.
        /// </summary>
        public override bool Equals(Object obj)
        {
            if (!(obj is CustomerContact))
            {
                return false;
            }

            var contact = ((CustomerContact)obj);

            if (contact.ID == Guid.Empty || this.ID == Guid.Empty)
            {
                return false;
            }

            return contact.ID == this.ID;
        }

        public override int GetHashCode()
        {
            // Uses only the ID, matching Equals, so contacts that compare equal produce the same
            // hash.
            return m_gID.GetHashCode();
        }

        #region Binary serialization

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Field order here must match LoadBinarySerialization: ID, IntegrationID, Name,
            // PhoneNumber.
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.Write(this.ID);
            writer.Write(this.IntegrationID);
            writer.Write(this.Name);
            writer.Write(this.PhoneNumber);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // A wrong version tag throws before any field changes. The reader is closed at the end
            // only when no parent is reading further.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            this.ID = reader.ReadGuid();
            this.IntegrationID = reader.ReadString();
            this.Name = reader.ReadString();
            this.PhoneNumber = reader.ReadString();

            if (!CalledFromParent) 
            { 
                reader.Close(); 
            }
        }
        #endregion    
    }
}
