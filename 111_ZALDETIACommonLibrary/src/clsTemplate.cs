using System;
using System.Text;
using System.Xml;
using System.Globalization;
using System.ComponentModel;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Part of Jump Task- This class holds information for a template
    /// </summary>
    public class clsTemplateList : WELLERIABinarySerializationList<clsTemplate>
    {
        private const Int16 m_iBinarySerializeVersion = (Int16)1;

        /// <summary>
        /// Returns a string which represents the serialization of the current object
        /// </summary>
        /// <returns>A string(xml) of the serialized object</returns>
        public string GetSerialization()
        {
            CultureInfo ci = CultureInfo.InvariantCulture;

            StringBuilder sb = new StringBuilder();
            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            xw.WriteStartElement("clsTemplateList");

            foreach (clsTemplate template in this)
            {
                // WriteRaw inserts each item's complete XML fragment without escaping it, which
                // nests the item's elements inside the list element.
                xw.WriteRaw(template.GetSerialization());                
            }

            xw.WriteEndElement();
            xw.Flush();
            xw.Close();

            return sb.ToString();
        }
        /// <summary>
        /// This function loads the object based on the serialized xml string
        /// </summary>
        /// <param name="sXML">String which represents the serialization data of this object</param>
        public void LoadSerialization(string sXML)
        {
            CultureInfo ci = CultureInfo.InvariantCulture;

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);

            // Appends to whatever the list already holds, unlike TemplateInfoList, which clears
            // itself first.
            foreach (XmlNode node in doc.DocumentElement.ChildNodes)
            {
                clsTemplate template = new clsTemplate();
                template.LoadSerialization(node);
                this.Add(template);
            }            
        }
        public void Sort()
        {
            // Sorts in place by ClientID, so the relative order of templates with the same
            // ClientID is not guaranteed.
            base.Sort(delegate(clsTemplate x, clsTemplate y) { return x.ClientID.CompareTo(y.ClientID); });
        }
        protected override Int16 BinarySerializeVersion
        {
            get
            {
                return clsTemplateList.m_iBinarySerializeVersion;
            }
        }
        protected override Type ChildObjectType
        {
            get
            {
                return typeof(clsTemplate);
            }
        }
    }
    public class clsTemplate : WELLERIABinarySerialization
    {
        private const Int16 m_iBinarySerializeVersion = (Int16)1;

        #region Construction/Destruction

        public clsTemplate()
        {
            m_iTemplateID = 0;
            m_sTemplateName = "";
            m_sTemplateDescription = "";
            m_isActive = false;
            m_gQuoteID = Guid.Empty;
            m_gClientID = Guid.Empty;
        }

        #endregion

        #region Fields

        private int m_iTemplateID;
        private string m_sTemplateName;
        private string m_sTemplateDescription;
        private bool m_isActive;
        private Guid m_gQuoteID;
        private Guid m_gClientID;

        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the iD.
        /// </summary>
        /// <value>The iD.</value>
        public int ID
        {
            get { return m_iTemplateID; }
            set { m_iTemplateID = value; }
        }
        
        /// <summary>
        /// Gets or sets the name.
        /// </summary>
        /// <value>The name.</value>
        public string Name
        {
            get { return m_sTemplateName; }
            set { m_sTemplateName = value; }
        }
        
        /// <summary>
        /// Gets or sets the description.
        /// </summary>
        /// <value>The description.</value>
        public string Description
        {
            get { return m_sTemplateDescription; }
            set { m_sTemplateDescription = value; }
        }
        
        /// <summary>
        /// Gets or sets a value indicating whether this object is active.
        /// </summary>
        /// <value><c>true</c> if active; otherwise, <c>false</c>.</value>
        public bool Active
        {
            get { return m_isActive; }
            set { m_isActive = value; }
        }

        /// <summary>
        /// Gets or sets the quote ID.
        /// </summary>
        /// <value>The quote ID.</value>
        public Guid QuoteID
        {
            get { return m_gQuoteID; }
            set { m_gQuoteID = value; }
        }

        /// <summary>
        /// Gets or sets the client ID.
        /// </summary>
        /// <value>The client ID.</value>
        public Guid ClientID
        {
            get { return m_gClientID; }
            set { m_gClientID = value; }
        }

        #endregion

        #region Public Functions

        /// <summary>
        /// Initializes this instance.
        /// </summary>
        /// <param name="ID">The ID.</param>
        /// <param name="name">The name.</param>
        /// <param name="description">The description.</param>
        /// <param name="active">if set to <c>true</c> [active].</param>
        public void Initialize(int ID, string name, string description, 
            bool active, Guid quoteID, Guid clientID)
        {
            m_iTemplateID = ID;
            m_sTemplateName = name;
            m_sTemplateDescription = description;
            m_isActive = active;
            m_gQuoteID = quoteID;
            m_gClientID = clientID;
        }

        /// <summary>
        /// Converts To string.
        /// </summary>
        /// <returns>A <see cref="System.String"/> that represents this instance.</returns>
        public override string ToString()
        {
            return m_iTemplateID.ToString() + " - " + m_sTemplateName;
        }

        /// <summary>
        /// Returns a string which represents the serialization of the current object
        /// </summary>
        /// <returns>A string(xml) of the serialized object</returns>
        public string GetSerialization()
        {
            CultureInfo ci = CultureInfo.InvariantCulture;

            StringBuilder sb = new StringBuilder();
            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            xw.WriteStartElement("clsTemplate");

            // Elements are written alphabetically. LoadSerialization finds them by name, so their
            // order in the XML does not matter. Every one must be present, because missing nodes
            // are not checked for null.
            xw.WriteStartElement("Active");
            xw.WriteString(this.Active.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("ClientID");
            xw.WriteString(this.ClientID.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("Description");
            xw.WriteString(this.Description);
            xw.WriteEndElement();

            xw.WriteStartElement("ID");
            xw.WriteString(this.ID.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("Name");
            xw.WriteString(this.Name);
            xw.WriteEndElement();

            xw.WriteStartElement("QuoteID");
            xw.WriteString(this.QuoteID.ToString());
            xw.WriteEndElement();

            xw.WriteEndElement();

            xw.Flush();
            xw.Close();

            return sb.ToString();
        }
        /// <summary>
        /// This function loads the object based on the serialized xml string
        /// </summary>
        /// <param name="serialization">String which represents the serialization data of this object</param>
        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            XmlNode root = doc.DocumentElement;

            LoadSerialization(root);
        }
        /// <summary>
        /// This function loads the object based on the serialized xml string
        /// </summary>
        /// <param name="node">XmlNode for the root of the item in question(this object)</param>
        public void LoadSerialization(XmlNode node)
        {
            CultureInfo ci = CultureInfo.InvariantCulture;

            XmlNode child = node.SelectSingleNode("Active");
            this.Active = bool.Parse(child.InnerText);

            child = node.SelectSingleNode("ClientID");
            this.ClientID = new Guid(child.InnerText);

            child = node.SelectSingleNode("Description");
            this.Description = child.InnerText;

            child = node.SelectSingleNode("ID");
            this.ID = int.Parse(child.InnerText);

            child = node.SelectSingleNode("Name");
            this.Name = child.InnerText;

            child = node.SelectSingleNode("QuoteID");
            this.QuoteID = new Guid(child.InnerText);
        }

        #region Binary Serialization
        /// <summary>
        /// The write order must match LoadBinarySerialization. ID is read back as Int32.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            
            writer.Write(Active);
            writer.Write(ClientID);
            writer.Write(Description);
            writer.Write(ID);
            writer.Write(Name);
            writer.Write(QuoteID);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            Int16 version = reader.ReadOptimizedInt16();
            if (version != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            
            Active = reader.ReadBoolean();
            ClientID = reader.ReadGuid();
            Description = reader.ReadString();
            ID = reader.ReadInt32();
            Name = reader.ReadString();
            QuoteID = reader.ReadGuid();
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
        #endregion
    }

    /// <summary>
    /// Part of Jump Task- Helper class for templates
    /// </summary>
    public static class clsTemplateHelper
    {
        #region Serialization

        /// <summary>
        /// This reads a different layout from clsTemplate.LoadSerialization. Each child element
        /// holds per-field elements named TemplateID, TemplateName and so on, and each field's
        /// value sits in its first attribute. Unknown element names are ignored. A field whose
        /// attribute is missing gets an empty string, so Int32.Parse, Boolean.Parse or new Guid
        /// throw for the numeric, bool and ID fields.
        /// </summary>
        public static clsTemplateList Deserialize(string xml)
        {
            clsTemplateList templates = new clsTemplateList();

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            
            XmlNode rootNode = doc.DocumentElement;
            if (rootNode != null)
            {
				foreach (XmlNode childNode in rootNode.ChildNodes)
				{
					clsTemplate template = new clsTemplate();

					foreach (XmlNode node in childNode.ChildNodes)
					{
						switch (node.LocalName)
						{
							case "TemplateID":
								template.ID = Int32.Parse(GetAttrValue(node, 0));
                                break;
                            case "TemplateName":
								template.Name = GetAttrValue(node, 0);
								break;
                            case "TemplateDescription":
								template.Description = GetAttrValue(node, 0);
								break;
                            case "Active":
                                template.Active = Boolean.Parse(GetAttrValue(node, 0));
                                break;
                            case "QuoteID":
                                template.QuoteID = new Guid(GetAttrValue(node, 0));
                                break;
                            case "ClientID":
                                template.ClientID = new Guid(GetAttrValue(node, 0));
                                break;
                        }
                    }

                    templates.Add(template);
                }
            }

            return templates;
        }

        /// <summary>
        /// Returns the attribute at the given index, or an empty string when the node has no
        /// attributes or the index is out of range, because Item returns null then.
        /// </summary>
        private static string GetAttrValue(XmlNode node, int Count)
        {
            string value = "";
            if (node.Attributes != null)
            {
                XmlNamedNodeMap Attrs = node.Attributes;
                if (Attrs.Item(Count) != null)
                {
                    value = (string)Attrs.Item(Count).Value;
                }
            }
            return value;
        }
        #endregion
    }
}
