using WeltaRia.WebCommon;
using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Linq;

namespace ZALDETIA.CommonLibrary
{
    #region ClientGroupingChangeStoreDetailsList
    /// <summary>
    /// Represents the details for a list of clients store groups.
    /// </summary>
    public class ClientGroupingChangeStoreDetailsList : WELLERIABinarySerializationList<ClientGroupingChangeStoreDetails>
    {
        private const short m_iBinarySerializeVersion = 1;
        protected override short BinarySerializeVersion
        {
            get
            {
                return ClientGroupingChangeStoreDetailsList.m_iBinarySerializeVersion;
            }
        }

        protected override Type ChildObjectType
        {
            get
            {
                return typeof(ClientGroupingChangeStoreDetails);
            }
        }

        /// <summary>
        /// Converts all the ClientGroupingChangeStore Details into its xml serialization and places it on the XmlWriter.
        /// </summary>
        /// <returns>XmlWriter</returns>
        public void GetSerialization(XmlWriter writer)
        {
            // An empty list writes nothing at all, not even the wrapper element.
            if (this.Count != 0)
            {
                writer.WriteStartElement("ClientGroupingStoreDetailsList");
                foreach (ClientGroupingChangeStoreDetails cgcsd in this)
                    XElement.Parse(cgcsd.GetSerialization()).WriteTo(writer);
                writer.WriteEndElement();
            }
        }

        //<Parameters>
        //<paramname= "rootNode">hierarchiesnode contains  all attributes of the hierarchy node passed
        //</paramname>
        //</Parameters>
        public void LoadSerialization(XmlNode hierarchiesNode)
        {
            if (hierarchiesNode != null)
            {
                foreach (XmlNode node in hierarchiesNode.ChildNodes)
                {
                    if (node.NodeType != XmlNodeType.Element)
                    {
                        continue;
                    }

                    //Creates a new ClientGroupingChangeStoreDetails object for each node that is passed
                    ClientGroupingChangeStoreDetails cgcsd = new ClientGroupingChangeStoreDetails();
                    // Each child element is re-parsed from its own outer XML, and child elements
                    // of any name are accepted.
                    cgcsd.LoadSerialization(node.OuterXml);
                    Add(cgcsd);
                }
            }
        }
    }
    #endregion
    #region ClientGroupingChangeHierarchyDetailsList
    /// <summary>
    /// Represents the details for a list of clients hierarchies.
    /// </summary>
    public class ClientGroupingChangeHierarchyDetailsList : WELLERIABinarySerializationList<ClientGroupingChangeHierarchyDetails>
    {
        private const short m_iBinarySerializeVersion = 1;
        protected override short BinarySerializeVersion
        {
            get
            {
                return ClientGroupingChangeHierarchyDetailsList.m_iBinarySerializeVersion;
            }
        }

        protected override Type ChildObjectType
        {
            get
            {
                return typeof(ClientGroupingChangeHierarchyDetails);
            }
        }

        /// <summary>
        /// Converts all the ClientGroupingChangeHierarchy Details into its xml serialization and places it on the XmlWriter.
        /// </summary>
        /// <returns>XmlWriter</returns>
        public void GetSerialization(XmlWriter writer)
        {
            // As with stores, an empty list produces no element.
            if (this.Count != 0)
            {
                writer.WriteStartElement("ClientGroupingChangeHierarchyDetailsList");
                foreach (ClientGroupingChangeHierarchyDetails cgcsd in this)
                    XElement.Parse(cgcsd.GetSerialization()).WriteTo(writer);
                writer.WriteEndElement();
            }
        }

        //<Parameters>
        //<paramname= "rootNode">hierarchiesnode contains  all attributes of the hierarchy node passed
        //</paramname>
        //</Parameters>
        public void LoadSerialization(XmlNode hierarchiesNode)
        {
            if (hierarchiesNode != null)
            {
                foreach (XmlNode node in hierarchiesNode.ChildNodes)
                {
                    if (node.NodeType != XmlNodeType.Element)
                    {
                        continue;
                    }

                    //Creates a new ClientGroupingChangeHierarchyDetails object for each node that is passed
                    ClientGroupingChangeHierarchyDetails cgchd = new ClientGroupingChangeHierarchyDetails();
                    // Every element child becomes an entry regardless of its name.
                    cgchd.LoadSerialization(node.OuterXml);
                    Add(cgchd);
                }
            }
        }

    }
    #endregion
    #region ClientGroupingChangeUserDetails
    /// <summary>
    /// Represents the details of a user for changing client groupings.
    /// </summary>
    public class ClientGroupingChangeUserDetails : WELLERIABinarySerialization
    {

        public string UserName { get; set; }
        public Guid UserID { get; set; }

        //Using Linq method to produce xml serializalition for the ClientGroupingChangeUserDetails
        //<Summary>
        // Method:GetXml
        // Description: This is the method that returns a Xml serialization 
        //creates an Xml document for ClientGroupings Change UserDetails
        //</Summary>
        //<Returns>XELement:String representation of the ClientGroupings Change UserDetails object</Returns>
        public XElement GetXml()
        {
            // Only the name goes into the attribute; UserID is not part of this form.
            XElement UserIDElement =
                    new XElement(
                                 "User",
                                 new XAttribute("Name", !String.IsNullOrEmpty(UserName) ? UserName : string.Empty));
            return UserIDElement;
        }

        //<Summary>
        // Method:LoadXml
        // Description: This is the method that loads an Xml serialization for the ClientGroupingChangeUserDetails
        //</Summary>
        //<Parameters>
        //<paramname="element">element: Passed as an Xmlnode representation of the ClientGroupingChangeUserDetails object  
        //</paramname>
        //</Parameters>
        //<Returns>string representation of the UserName of the ClientGroupingChangeUserDetails object</Returns>
        public string LoadXml(XElement element)
        {
            // Returns the name instead of filling this object; a missing attribute gives an empty
            // string.
            if (element != null && element.Attribute("Name") != null)
            {
                return element.Attribute("Name").Value;
            }

            return string.Empty;
        }

        public String GetSerialization()
        {
            StringBuilder myStringBuilder = new StringBuilder();
            using (XmlWriter myXmlTextWriter = XmlWriter.Create(myStringBuilder, XmlSettingHelper.GetSettings()))
            {
                myXmlTextWriter.WriteStartElement("User");
                {
                    // Empty names and empty GUIDs are omitted, so loading leaves those properties
                    // at their current values.
                    if (!String.IsNullOrEmpty(UserName))
                    {
                        myXmlTextWriter.WriteStartElement("UserName");
                        myXmlTextWriter.WriteString(UserName);
                        myXmlTextWriter.WriteEndElement();
                    }
                    if (UserID != Guid.Empty)
                    {
                        myXmlTextWriter.WriteStartElement("UserID");
                        myXmlTextWriter.WriteString(UserID.ToString());
                        myXmlTextWriter.WriteEndElement();
                    }
                }
                myXmlTextWriter.WriteEndElement();
            }
            return myStringBuilder.ToString();
        }

        public void LoadSerialization(String xml)
        {
            // Unlike LeadTimeCode, there is no guard here: null or empty text makes LoadXml throw.
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            foreach (XmlNode oXMLReader in doc.DocumentElement.ChildNodes)
            {
                if (oXMLReader.NodeType != XmlNodeType.Element)
                {
                    continue;
                }

                switch (oXMLReader.Name)
                {
                    case "UserName":
                        this.UserName = oXMLReader.InnerText;
                        break;
                    case "UserID":
                        // A malformed GUID throws FormatException.
                        this.UserID = new Guid(oXMLReader.InnerText);
                        break;
                }
            }
        }

        #region Binary Serialization

        private const short m_iBinarySerializeVersion = 1;

        protected override Byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent)
        {
            writer.WriteOptimized(ClientGroupingChangeUserDetails.m_iBinarySerializeVersion);

            // The write order must match the read order in LoadBinarySerialization.
            writer.Write(UserName);
            writer.Write(UserID);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, Boolean CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != ClientGroupingChangeUserDetails.m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            this.UserName = reader.ReadString();
            this.UserID = reader.ReadGuid();

            if (!CalledFromParent)
            {
                reader.Close();
            }
        }

        #endregion Binary Serialization
    }
    #endregion
    #region ClientGroupingChangeStoreDetails
    /// <summary>
    /// Represents the details of a store for changing client groupings.
    /// </summary>
    public class ClientGroupingChangeStoreDetails : WELLERIABinarySerialization
    {
        private const String STORE = "Store";
        private const String STOREID = "ID";
        private const String STORENAME = "Name";

        public string StoreName { get; set; }
        public Guid StoreID { get; set; }

        //Using Linq method to produce xml serializalition for the ClientGroupingChangeStoreDetails

        //<Summary>
        // Method:GetXml
        // Description: This is the method that returns a Xml serialization 
        // creates an Xml document for ClientGroupings Change Store Details
        //</Summary>
        //<Returns>XElement representation of the ClientGroupinsChangeStoreDetails object</Returns> 
        public XElement GetXml()
        {
            XElement StoreElement =
                    new XElement(
                                 STORE,
                                 new XAttribute(STORENAME, !String.IsNullOrEmpty(StoreName) ? StoreName : string.Empty),
                                 new XAttribute(STOREID, StoreID != new Guid() ? StoreID : new Guid()));
            return StoreElement;
        }

        //<Summary>
        // Method:LoadXml
        // Description: This is the method that loads an Xml serialization for the ClientGroupingChangeStoreDetails
        //</Summary>
        //<Parameters>
        //<paramname="element">element: Passed as an Xmlnode representation of the ClientGroupingChangeStoreDetails object  
        //</paramname>
        //</Parameters>
        //<Returns>a new ClientGroupingChangeStoreDetails object, or null if no element was passed</Returns>
        public ClientGroupingChangeStoreDetails LoadXml(XElement element)
        {
            // Returns a new object and leaves this instance untouched; null input gives null.
            if (element != null)
            {
                ClientGroupingChangeStoreDetails clientGroupingChangeStoreDetails = new ClientGroupingChangeStoreDetails();
                if (element.Attribute(STORENAME) != null)
                    clientGroupingChangeStoreDetails.StoreName = element.Attribute(STORENAME).Value;
                if (element.Attribute(STOREID) != null)
                    clientGroupingChangeStoreDetails.StoreID = new Guid(element.Attribute(STOREID).Value);
                return clientGroupingChangeStoreDetails;
            }

            return null;
        }

        public String GetSerialization()
        {
            StringBuilder myStringBuilder = new StringBuilder();
            using (XmlWriter myXmlTextWriter = XmlWriter.Create(myStringBuilder, XmlSettingHelper.GetSettings()))
            {
                myXmlTextWriter.WriteStartElement(STORE);
                {
                    if (!String.IsNullOrEmpty(StoreName))
                    {
                        myXmlTextWriter.WriteStartElement(STORENAME);
                        myXmlTextWriter.WriteString(StoreName);
                        myXmlTextWriter.WriteEndElement();
                    }
                    if (!StoreID.Equals(Guid.Empty))
                    {
                        myXmlTextWriter.WriteStartElement(STOREID);
                        myXmlTextWriter.WriteString(StoreID.ToString());
                        myXmlTextWriter.WriteEndElement();
                    }
                }
                myXmlTextWriter.WriteEndElement();
            }
            return myStringBuilder.ToString();
        }

        public void LoadSerialization(String xml)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            foreach (XmlNode oXMLReader in doc.DocumentElement.ChildNodes)
            {
                if (oXMLReader.NodeType != XmlNodeType.Element)
                {
                    continue;
                }

                // The element names "Name" and "ID" are the same strings used as attribute names
                // in GetXml.
                switch (oXMLReader.Name)
                {
                    case STORENAME:
                        this.StoreName = oXMLReader.InnerText;
                        break;
                    case STOREID:
                        this.StoreID = new Guid(oXMLReader.InnerText);
                        break;
                }
            }
        }

        #region Binary Serialization

        private const short m_iBinarySerializeVersion = 1;

        protected override Byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent)
        {
            // Version first, then name, then ID; the reader relies on this order.
            writer.WriteOptimized(ClientGroupingChangeStoreDetails.m_iBinarySerializeVersion);

            writer.Write(StoreName);
            writer.Write(StoreID);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, Boolean CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != ClientGroupingChangeStoreDetails.m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            this.StoreName = reader.ReadString();
            this.StoreID = reader.ReadGuid();

            if (!CalledFromParent)
            {
                reader.Close();
            }
        }

        #endregion Binary Serialization
    }
    #endregion
    #region ClientGroupingChangeHierarchyDetails
    /// <summary>
    /// Represents the details of a hierarchy for changing client groupings.
    /// </summary>
    public class ClientGroupingChangeHierarchyDetails : WELLERIABinarySerialization
    {
        private const String HIERARCHY = "Hierarchy";
        private const String HIERARCHYID = "ID";
        private const String HIERARCHYNAME = "Name";

        public string HierarchyName { get; set; }
        public Guid HierarchyID { get; set; }

        //Using Linq method to produce xml serializalition for the ClientGroupingChangeHierarchyDetails

        //<Summary>
        // Method:GetXml
        // Description: This is the method that returns a Xml serialization 
        //creates an Xml document for ClientGroupingsChangeHierarchyDetails
        //</Summary>
        //<Returns>XElement representation of the ClientGroupingsChangeHierarchy object</Returns> 
        public XElement GetXml()
        {
            // The ID attribute is always present, as in the store form.
            XElement HierarchyElement =
                    new XElement(
                                 HIERARCHY,
                                 new XAttribute(HIERARCHYNAME, !String.IsNullOrEmpty(HierarchyName) ? HierarchyName : string.Empty),
                                 new XAttribute(HIERARCHYID, HierarchyID != new Guid() ? HierarchyID : new Guid()));
            return HierarchyElement;
        }

        //<Summary>
        // Method:LoadXml
        // Description: This is the method that loads an Xml serialization for the ClientGroupingChangeHierarchyDetails
        //</Summary>
        //<Parameters>
        //<paramname="element">element: Passed as an Xmlnode representation of the ClientGroupingChangeHierarchyDetails object  
        //</paramname>
        //</Parameters>
        //<Returns>a new ClientGroupingChangeHierarchyDetails object, or null if no element was passed</Returns>
        public ClientGroupingChangeHierarchyDetails LoadXml(XElement element)
        {
            if (element != null)
            {
                // This instance is not changed; the caller gets a separate object.
                ClientGroupingChangeHierarchyDetails clientGroupingChangeHierarchyDetails = new ClientGroupingChangeHierarchyDetails();
                if (element.Attribute(HIERARCHYNAME) != null)
                    clientGroupingChangeHierarchyDetails.HierarchyName = element.Attribute(HIERARCHYNAME).Value;
                if (element.Attribute(HIERARCHYID) != null)
                    clientGroupingChangeHierarchyDetails.HierarchyID = new Guid(element.Attribute(HIERARCHYID).Value);
                return clientGroupingChangeHierarchyDetails;
            }

            return null;
        }

        public String GetSerialization()
        {
            StringBuilder myStringBuilder = new StringBuilder();
            using (XmlWriter myXmlTextWriter = XmlWriter.Create(myStringBuilder, XmlSettingHelper.GetSettings()))
            {
                myXmlTextWriter.WriteStartElement(HIERARCHY);
                {
                    if (!String.IsNullOrEmpty(HierarchyName))
                    {
                        myXmlTextWriter.WriteStartElement(HIERARCHYNAME);
                        myXmlTextWriter.WriteString(HierarchyName);
                        myXmlTextWriter.WriteEndElement();
                    }
                    if (HierarchyID != Guid.Empty)
                    {
                        myXmlTextWriter.WriteStartElement(HIERARCHYID);
                        myXmlTextWriter.WriteString(HierarchyID.ToString());
                        myXmlTextWriter.WriteEndElement();
                    }
                }
                myXmlTextWriter.WriteEndElement();
            }
            return myStringBuilder.ToString();
        }

        public void LoadSerialization(String xml)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            foreach (XmlNode oXMLReader in doc.DocumentElement.ChildNodes)
            {
                if (oXMLReader.NodeType != XmlNodeType.Element)
                {
                    continue;
                }

                switch (oXMLReader.Name)
                {
                    case HIERARCHYNAME:
                        this.HierarchyName = oXMLReader.InnerText;
                        break;
                    case HIERARCHYID:
                        // A malformed ID throws FormatException.
                        this.HierarchyID = new Guid(oXMLReader.InnerText);
                        break;
                }
            }
        }

        #region Binary Serialization

        private const short m_iBinarySerializeVersion = 1;

        protected override Byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent)
        {
            // Field order must stay in step with LoadBinarySerialization.
            writer.WriteOptimized(ClientGroupingChangeHierarchyDetails.m_iBinarySerializeVersion);

            writer.Write(HierarchyName);
            writer.Write(HierarchyID);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, Boolean CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != ClientGroupingChangeHierarchyDetails.m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            this.HierarchyName = reader.ReadString();
            this.HierarchyID = reader.ReadGuid();

            if (!CalledFromParent)
            {
                reader.Close();
            }
        }

        #endregion Binary Serialization
    }
    #endregion
}
