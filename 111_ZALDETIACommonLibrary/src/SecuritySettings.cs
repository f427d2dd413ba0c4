/*
 * Models one named security setting belonging to an application: identifiers, name, descriptions,
 * a checked flag, a string value, a numbering and the version it was added in. GetSerialization
 * writes an XML fragment with one child element per property under a SecuritySettings root. Of the
 * two LoadSerialization overloads, the string form parses such a fragment and hands its root
 * element to the node form, which reads it back. GetBinarySerialization and
 * LoadBinarySerialization write and read the same nine values through the shared binary base,
 * after a version number. Instances sort by SecurityName through IComparable.
 */
using WeltaRia.WebCommon;
using System;
using System.IO;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class SecuritySettings : WELLERIABinarySerialization, IComparable
    {

        #region Constructors

        /// <summary>
        /// ShortDescription and LongDescription are not set here and stay null; every other field
        /// gets an empty or zero value.
        /// </summary>
        public SecuritySettings()
        {
            m_SecuritySettingID = Guid.Empty;
            m_ApplicationID = Guid.Empty;
            m_sSecurityName = String.Empty;
            m_bChecked = false;
            m_sValue = "";
            m_Numbering = 0;
            m_sVersionAdded = "";
        }

        /// <summary>
        /// This explicit interface implementation is reached only through IComparable, for example
        /// when an ArrayList is sorted. It compares by SecurityName with culture-sensitive
        /// String.Compare, where a null name sorts before any string. An argument that is not a
        /// SecuritySettings throws InvalidCastException, and a null argument throws
        /// NullReferenceException.
        /// </summary>
        int IComparable.CompareTo(object compare)
        {
            SecuritySettings comparee = (SecuritySettings)compare;

            return String.Compare(this.SecurityName, comparee.SecurityName);
        }
        #endregion Constructors

        #region Declarations
        private Guid m_SecuritySettingID;
        private Guid m_ApplicationID;
        private String m_sSecurityName;
        private String m_sShortDescription;
        private String m_sLongDescription;
        private Boolean m_bChecked;
        private String m_sValue;
        private Int32 m_Numbering;
        private String m_sVersionAdded;
        /// <summary>
        /// Version 1 is written ahead of the binary fields and required on load.
        /// </summary>
        private Int16 m_iBinarySerializeVersion = 1;
        #endregion Declarations

        #region Properties
        public Guid SecuritySettingID
        {
            get { return m_SecuritySettingID; }
            set { m_SecuritySettingID = value; }
        }

        public Guid ApplicationID
        {
            get { return m_ApplicationID; }
            set { m_ApplicationID = value; }
        }

        public String SecurityName
        {
            get { return m_sSecurityName; }
            set { m_sSecurityName = value; }
        }

        public String ShortDescription
        {
            get { return m_sShortDescription; }
            set { m_sShortDescription = value; }
        }

        public String LongDescription
        {
            get { return m_sLongDescription; }
            set { m_sLongDescription = value; }
        }

        public Boolean Checked
        {
            get { return m_bChecked; }
            set { m_bChecked = value; }
        }

        public String Value
        {
            get { return m_sValue; }
            set { m_sValue = value; }
        }

        public Int32 Numbering
        {
            get { return m_Numbering; }
            set { m_Numbering = value; }
        }

        public String VersionAdded
        {
            get { return m_sVersionAdded; }
            set { m_sVersionAdded = value; }
        }
        #endregion Properties

        #region Methods

        /// <summary>
        /// Builds the fragment in memory with writer settings from XmlSettingHelper. Guids use
        /// their default ToString form, and Checked writes "True" or "False", which
        /// Boolean.TryParse in LoadSerialization reads back.
        /// </summary>
        public String GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            // wrapper, to allow big xml chunk
            writer.WriteStartElement("SecuritySettings");


            writer.WriteStartElement("SecuritySettingID");
            writer.WriteString(SecuritySettingID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("ApplicationID");
            writer.WriteString(ApplicationID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("SecurityName");
            writer.WriteString(SecurityName);
            writer.WriteEndElement();

            writer.WriteStartElement("ShortDescription");
            writer.WriteString(ShortDescription);
            writer.WriteEndElement();

            writer.WriteStartElement("LongDescription");
            writer.WriteString(LongDescription);
            writer.WriteEndElement();

            writer.WriteStartElement("Checked");
            writer.WriteString(Checked.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("Value");
            writer.WriteString(Value);
            writer.WriteEndElement();

            writer.WriteStartElement("Numbering");
            writer.WriteString(Numbering.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("VersionAdded");
            writer.WriteString(VersionAdded);
            writer.WriteEndElement();


            // Closes the SecuritySettings wrapper. Flush and Close must run before sb is read, or
            // buffered output could be missing from the returned string.
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Throws XmlException if the text is not well-formed XML; otherwise all property loading
        /// happens in the XmlNode overload.
        /// </summary>
        public void LoadSerialization(String serialization)
        {
            XmlDocument x = new System.Xml.XmlDocument();
            x.LoadXml(serialization);
            this.LoadSerialization(x.DocumentElement);
        }

        /// <summary>
        /// Looks up each property as a direct child element by name. A missing element leaves that
        /// property unchanged, so loading into an existing instance merges rather than resets. Text
        /// values are trimmed of surrounding whitespace.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {

            XmlNode prop = node.SelectSingleNode("SecuritySettingID");
            if (prop != null)
            {
                // new Guid throws FormatException on text that is not a valid Guid, which stops
                // the load part way, with the properties read before it already assigned.
                SecuritySettingID = new Guid(prop.InnerText.ToString().Trim());
            }

            prop = node.SelectSingleNode("ApplicationID");
            if (prop != null)
            {
                ApplicationID = new Guid(prop.InnerText.ToString().Trim());
            }

            prop = node.SelectSingleNode("SecurityName");
            if (prop != null)
            {
                SecurityName = prop.InnerText.ToString().Trim();
            }

            prop = node.SelectSingleNode("ShortDescription");
            if (prop != null)
            {
                ShortDescription = prop.InnerText.ToString().Trim();
            }

            prop = node.SelectSingleNode("LongDescription");
            if (prop != null)
            {
                LongDescription = prop.InnerText.ToString().Trim();
            }

            prop = node.SelectSingleNode("SecurityName");
            if (prop != null)
            {
                SecurityName = prop.InnerText.ToString().Trim();
            }

            prop = node.SelectSingleNode("Checked");
            Boolean tmpBool;
            // Checked changes only when the text parses as a Boolean, which TryParse does
            // case-insensitively (for example "true" or "False"). Unparseable text keeps the
            // current value.
            if (prop != null && Boolean.TryParse(prop.InnerText, out tmpBool))
            {
                Checked = tmpBool;
            }

            prop = node.SelectSingleNode("Value");
            if (prop != null)
            {
                Value = prop.InnerText.ToString().Trim();
            }

            prop = node.SelectSingleNode("Numbering");
            int tmpInt;
            // Int32.TryParse accepts surrounding whitespace by default. Text such as "abc", or a
            // value outside the Int32 range, leaves Numbering unchanged.
            if (prop != null && Int32.TryParse(prop.InnerText, out tmpInt))
            {
                Numbering = tmpInt;
            }

            prop = node.SelectSingleNode("VersionAdded");
            if (prop != null)
            {
                VersionAdded = prop.InnerText.ToString().Trim();
            }
        }
        #endregion Methods

        #region NewBinary

        /// <summary>
        /// Writes the version, then the nine properties in a fixed order. Checked uses plain Write
        /// and everything else uses WriteOptimized; LoadBinarySerialization mirrors each choice.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent)
        {
            // binary serialization
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.WriteOptimized(SecuritySettingID);
            writer.WriteOptimized(ApplicationID);
            writer.WriteOptimized(SecurityName);
            writer.WriteOptimized(ShortDescription);
            writer.WriteOptimized(LongDescription);
            writer.Write(Checked);
            writer.WriteOptimized(Value);
            writer.WriteOptimized(Numbering);
            writer.WriteOptimized(VersionAdded);
            // call this at the end of all serialization
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, Boolean CalledFromParent)
        {
            // Any version other than 1 throws before a property is assigned.
            Int16 iBinarySerializeVersion = reader.ReadOptimizedInt16();
            if (iBinarySerializeVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            SecuritySettingID = reader.ReadOptimizedGuid();
            ApplicationID = reader.ReadOptimizedGuid();
            SecurityName = reader.ReadOptimizedString();
            ShortDescription = reader.ReadOptimizedString();
            LongDescription = reader.ReadOptimizedString();
            // ReadBoolean pairs with the plain Write used for Checked.
            Checked = reader.ReadBoolean();
            Value = reader.ReadOptimizedString();
            Numbering = reader.ReadOptimizedInt32();
            VersionAdded = reader.ReadOptimizedString();

            if (!CalledFromParent)
            {
                // close this instance, otherwise wait for parent to close it (except for root level objects)
                reader.Close();
            }

        }

        #endregion

    }
}
