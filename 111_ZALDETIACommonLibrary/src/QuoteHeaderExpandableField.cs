/*
 * Holds one selectable quote header value with its description, an active flag and a pair of
 * visibility flags that the property setters keep from both being true. The object round-trips
 * through a versioned binary layout in the WELLERIABinarySerialization overrides and through an
 * XML element with one child per property. Both loaders assign through the public setters in
 * alphabetical property order, which decides how conflicting visibility flags resolve.
 */
namespace ZALDETIA.CommonLibrary
{
    using System;
    using System.Globalization;

    public class QuoteHeaderExpandableField : WELLERIABinarySerialization
    {
        private int m_iID;
        private string m_sValue;
        private string m_sDescription;
        private bool m_IsActive;
        private bool m_InternalOnly;
        private bool m_ExternalOnly;
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Defaults: ID 0, empty value and description, inactive, and neither visibility flag set.
        /// </summary>
        public QuoteHeaderExpandableField()
        {
            this.Initialize(0, "", "", false, false, false);
        }
        /// <summary>
        /// Goes through Initialize, which writes the fields directly, so unlike the setters it
        /// accepts InternalOnly and ExternalOnly both true.
        /// </summary>
        public QuoteHeaderExpandableField(int ID, string Value, string Description, bool Active, bool InternalOnly, bool ExternalOnly)
        {
            this.Initialize(ID, Value, Description, Active, InternalOnly, ExternalOnly);
        }

        public int ID
        {
            get { return m_iID; }
            set { m_iID = value; }
        }
        public string Value
        {
            get { return m_sValue; }
            set { m_sValue = value; }
        }
        public string Description
        {
            get { return m_sDescription; }
            set { m_sDescription = value; }
        }
        public bool Active
        {
            get { return m_IsActive; }
            set { m_IsActive = value; }
        }
        /// <summary>
        /// Setting true clears ExternalOnly; setting false leaves ExternalOnly alone, so through
        /// the setters both flags can be false but not both true. For example, ExternalOnly = true
        /// followed by InternalOnly = true ends with InternalOnly true and ExternalOnly false.
        /// </summary>
        public bool InternalOnly
        {
            get { return m_InternalOnly; }
            set
            {
                m_InternalOnly = value;
                if (m_InternalOnly == true)
                {
                    m_ExternalOnly = false;
                }
            }
        }
        /// <summary>
        /// Mirror of InternalOnly: setting true clears InternalOnly, while setting false changes
        /// nothing else.
        /// </summary>
        public bool ExternalOnly
        {
            get { return m_ExternalOnly; }
            set
            {
                m_ExternalOnly = value;
                if (m_ExternalOnly == true)
                {
                    m_InternalOnly = false;
                }
            }
        }

        /// <summary>
        /// Assigns the backing fields directly, skipping the mutual-exclusion logic in the
        /// InternalOnly and ExternalOnly setters.
        /// </summary>
        private void Initialize(int ID, string Value, string Description, bool Active, bool InternalOnly, bool ExternalOnly)
        {
            m_iID = ID;
            m_sValue = Value;
            m_sDescription = Description;
            m_IsActive = Active;
            m_InternalOnly = InternalOnly;
            m_ExternalOnly = ExternalOnly;
        }

        /// <summary>
        /// Inactive fields get a suffix: for example, Value "A1" and Description "Blue" give "A1 -
        /// Blue - DEACTIVATED", or "A1 - Blue" when active.
        /// </summary>
        public override string ToString()
        {
            if (m_IsActive)
                return m_sValue + " - " + m_sDescription;
            else
                return m_sValue + " - " + m_sDescription + " - DEACTIVATED";
        }
        /// <summary>
        /// Give the byte[] that represents this object
        /// </summary>
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            // Field order after the version must match LoadBinarySerialization exactly: Active,
            // Description, ExternalOnly, ID, InternalOnly, Value.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(Active);
            writer.Write(Description);
            writer.Write(ExternalOnly);
            writer.WriteOptimized(ID);
            writer.Write(InternalOnly);
            writer.Write(this.Value);

            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Take the byte[] and populate this object
        /// </summary>
        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            // A version other than 1 throws before anything is assigned, so the object keeps its
            // previous state.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());

            // Because these assignments go through the setters, a stored record with both
            // visibility flags true loads as InternalOnly true and ExternalOnly false:
            // InternalOnly is set last and clears the other.
            this.Active = reader.ReadBoolean();
            this.Description = reader.ReadString();
            this.ExternalOnly = reader.ReadBoolean();
            this.ID = reader.ReadOptimizedInt32();
            this.InternalOnly = reader.ReadBoolean();
            this.Value = reader.ReadString();
            
            // The reader is closed only on a top-level load; with CalledFromParent true it stays
            // open for the caller.
            if (!CalledFromParent)
                reader.Close();
        }

        public string GetSerialization()
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            System.Xml.XmlWriter writer = System.Xml.XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("QuoteHeaderExpandableField");
            try
            {
                // Records the current culture's name as a CultureInfo attribute on the element;
                // any exception while writing it is swallowed, and the element is then written
                // without it.
                writer.WriteAttributeString("CultureInfo", CultureInfo.CurrentCulture.Name);
            }
            catch
            {
            }

            //Active
            writer.WriteStartElement("Active");
            // bool.ToString writes "True" or "False", which Boolean.Parse in the loader accepts.
            writer.WriteString(this.Active.ToString());
            writer.WriteEndElement();
            //Description
            writer.WriteStartElement("Description");
            writer.WriteString(this.Description);
            writer.WriteEndElement();
            //ExternalOnly
            writer.WriteStartElement("ExternalOnly");
            writer.WriteString(this.ExternalOnly.ToString());
            writer.WriteEndElement();
            //ID
            writer.WriteStartElement("ID");
            writer.WriteString(this.ID.ToString());
            writer.WriteEndElement();
            //InternalOnly
            writer.WriteStartElement("InternalOnly");
            writer.WriteString(this.InternalOnly.ToString());
            writer.WriteEndElement();
            //Value
            writer.WriteStartElement("Value");
            writer.WriteString(this.Value);
            writer.WriteEndElement();

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        /// <summary>
        /// Parses the string into a document and hands its root element to the XmlNode overload,
        /// which does the actual field assignment.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            System.IFormatProvider format = CultureInfo.CurrentCulture;

            System.Xml.XmlDocument docXML = new System.Xml.XmlDocument();
            docXML.LoadXml(serialization);
            System.Xml.XmlNode child = docXML.DocumentElement.FirstChild;
            
            //Read the CultureInfo attribute, if found
            try
            {
                for (int i = 0; i < child.Attributes.Count; i++)
                {
                    if (child.Attributes[i].Name == "CultureInfo")
                    {
                        new CultureInfo(child.Attributes[i].Value, true);
                    }
                }
            }
            catch
            {
            }

            System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();
            xmlDoc.LoadXml(serialization);
            this.LoadSerialization(xmlDoc.DocumentElement);
        }
        /// <summary>
        /// Expects node to be the QuoteHeaderExpandableField element. Each of the six children is
        /// required: a missing one makes SelectSingleNode return null, and the InnerText read then
        /// throws NullReferenceException.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            System.IFormatProvider format = CultureInfo.CurrentCulture;

            //The Root.From API does not load the document node, so the CultureInfo needs to be manually
            System.Xml.XmlNode root = null;
            try
            {
                root = node;
                while (root.ParentNode != null)
                {
                    root = root.ParentNode;
                }
                root = root.FirstChild;
            }
            catch
            {
                //Do nothing
            }

            //Global load protection in case of null
            try
            {
                for (int i = 0; i < root.Attributes.Count; i++)
                {
                    if (root.Attributes[i].Name == "CultureInfo")
                    {
                        new CultureInfo(root.Attributes[i].Value, true);
                    }
                }
            }
            catch
            {
            }

            System.Xml.XmlNode tempNode;


            //Active
            tempNode = node.SelectSingleNode("Active");
            // Fields are assigned in the same order as the binary load, so the visibility flags
            // resolve the same way in both formats.
            this.Active = Boolean.Parse(tempNode.InnerText);
            //Description
            tempNode = node.SelectSingleNode("Description");
            this.Description = tempNode.InnerText;
            //ExternalOnly
            tempNode = node.SelectSingleNode("ExternalOnly");
            this.ExternalOnly = Boolean.Parse(tempNode.InnerText);
            //ID
            tempNode = node.SelectSingleNode("ID");
            this.ID = int.Parse(tempNode.InnerText);
            //InternalOnly
            tempNode = node.SelectSingleNode("InternalOnly");
            this.InternalOnly = Boolean.Parse(tempNode.InnerText);
            //Value
            tempNode = node.SelectSingleNode("Value");
            this.Value = tempNode.InnerText;
        }
    }
}
