using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CommonLibrary.ConfiguratorAndEditor
{
    /// <summary>
    /// Handles a tag on the tree, generally users custom text.
    /// </summary>
    public class TreeTag
    {

        // Serialization version indicator
        private const int SerializationVersion = 1;

        private string m_sName;
        private string m_sValue;
        private string m_sDefaultValue;

        /// <summary>
        /// Default constructor for tree tag
        /// </summary>
        public TreeTag()
        {
            // A new tag is named "Unspecified" with empty Value and DefaultValue strings, so a
            // load that leaves a field out keeps these defaults.
            m_sName = "Unspecified";
            m_sValue = "";
            m_sDefaultValue = "";
        }

        /// <summary>
        /// Property for the name of the tree tag
        /// </summary>
        public string Name
        {
            get
            {
                return m_sName;
            }
            set
            {
                m_sName = value;
            }
        }

        /// <summary>
        /// Property for the value of the tree tag
        /// </summary>
        public string Value
        {
            get
            {
                return m_sValue;
            }
            set
            {
                m_sValue = value;
            }
        }

        /// <summary>
        /// Property for the default value of the tree tag
        /// </summary>
        public string DefaultValue
        {
            get
            {
                return m_sDefaultValue;
            }
            set
            {
                m_sDefaultValue = value;
            }
        }


        /// <summary>
        /// Serializes the TreeTag and all of its sub-elements to 
        /// an XML text string
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            using (System.Xml.XmlWriter writer = System.Xml.XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                writer.WriteStartElement("TreeTag");

                writer.WriteStartElement("Name");
                writer.WriteString(m_sName);
                writer.WriteEndElement();

                writer.WriteStartElement("Value");
                writer.WriteString(m_sValue);
                writer.WriteEndElement();

                writer.WriteStartElement("DefaultValue");
                writer.WriteString(m_sDefaultValue);
                writer.WriteEndElement();

                writer.WriteEndElement();
                writer.Flush();
                writer.Close();
            }

            return sb.ToString();
        }

        /// <summary>
        /// Loads the serialized TreeTag from an
        /// XML text string
        /// </summary>
        /// <param name="serializedData"></param>
        public void LoadSerialization(string serializedData)
        {
            XmlDocument xd = new XmlDocument();
            xd.LoadXml(serializedData);

            this.LoadSerialization(xd.DocumentElement);
        }

        /// <summary>
        /// Loads the serialized TreeTag from an
        /// XML document
        /// </summary>
        /// <param name="rootNode"></param>
        public void LoadSerialization(System.Xml.XmlNode rootNode)
        {
            foreach (XmlNode child in rootNode.ChildNodes)
            {
                if (child.NodeType == XmlNodeType.Element)
                {
                    string text = child.InnerText;
                    switch (child.Name)
                    {
                        case "Name":
                            this.Name = text;
                            break;
                        case "Value":
                            this.Value = text;
                            break;
                        case "DefaultValue":
                            this.DefaultValue = text;
                            break;
                    }
                }
            }
        }
    }
}
