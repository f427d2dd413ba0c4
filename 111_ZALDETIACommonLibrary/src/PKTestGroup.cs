/*
 * Holds a named group record made of an ID, a client Guid, a manufacturer/dealer flag, segment
 * IDs, a configurator type and class, and a group type. It converts that record to and from two
 * formats: a versioned binary stream through the WELLERIABinarySerialization overrides, and an XML
 * element through WriteSerialization and LoadSerialization. GetSerialization wraps
 * WriteSerialization into a string. The string overload of LoadSerialization parses that text and
 * passes the root element to the node overload. Binary loading must read fields in exactly the
 * order they were written, while XML loading matches child elements by name, so their order does
 * not matter there.
 */
namespace ZALDETIA.CommonLibrary
{
    using System;
    using System.Xml;
    using System.Text;
    using System.IO;
    using WeltaRia.WebCommon;

    /// <summary>
    /// Contains all of the information needed to manipulate and display a Price group.  This is 
    /// essentially a group name and a set of options attached to it.
    /// </summary>
    public class PKTestGroup : WELLERIABinarySerialization
    {
        #region member variables
        /// <summary>
        /// The maximum allowed length of a PKTestGroup name.
        /// </summary>
        public const int MAX_LEN_NAME = 100;
        private int m_iPKTestGroupID;	// the websql primary key for this mapping
        private ConfiguratorTypes m_eConfiguratorType;
        private string m_sName;
        private Guid m_gClientID;
        private bool m_bManufacturer = true;// if true, the manufacturer of the product this mapping is
        // attached to, if false, the dealer of the product this mapping is 
        // attached to.
        private int m_iBusSegID;
        private string m_sMarketSegID;
        private ConfiguratorClasses m_oConfiguratorClass;
        /// <summary>
        /// Different types of PKTestGroups.
        /// </summary>
        public PKTestGroupTypes PKTestGroupType { get; set; }
        #endregion

        #region Serialization
        /// <summary>
        /// Written first into every binary stream and compared on load, so any change to the field
        /// layout needs this number raised and both methods below changed together.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Fields are written in a fixed order that LoadBinarySerialization reads back one for one,
        /// with each enum stored as its Int32 value.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(m_bManufacturer);
            writer.Write(((int)m_eConfiguratorType));
            writer.Write(m_gClientID);
            writer.Write(m_iBusSegID);
            writer.Write(m_iPKTestGroupID);
            writer.Write(((int)m_oConfiguratorClass));
            writer.Write(m_sMarketSegID);
            writer.Write(m_sName);
            // new in version #1
            writer.Write(((int)this.PKTestGroupType));

            return SerializationWriter.ReturnData(writer, CalledFromParent);

        }

        protected override void LoadBinarySerialization(
        SerializationReader reader,
         bool CalledFromParent)
        {
            // Read as an optimized Int16 to match the WriteOptimized call that stored the short
            // constant.
            short shVersion = reader.ReadOptimizedInt16();

            // A stream of any other version, older or newer, throws here before any field is read.
            if (shVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            // These reads must mirror the writer's order exactly; swapping two Int32 reads would
            // silently exchange values instead of failing.
            m_bManufacturer = reader.ReadBoolean();
            m_eConfiguratorType = (ConfiguratorTypes)reader.ReadInt32();
            m_gClientID = reader.ReadGuid();
            m_iBusSegID = reader.ReadInt32();
            m_iPKTestGroupID = reader.ReadInt32();
            m_oConfiguratorClass = (ConfiguratorClasses)reader.ReadInt32();
            m_sMarketSegID = reader.ReadString();
            m_sName = reader.ReadString();
            // new in version #1
            this.PKTestGroupType = (PKTestGroupTypes)reader.ReadInt32();

            // When called from a parent the reader is left open, so the caller can go on reading
            // from the same stream.
            if (!CalledFromParent)
                reader.Close();

        }
        #endregion

        // Default Constructor
        public PKTestGroup()
        {
            // These defaults match the XML loader's fallbacks: ConfiguratorClass Primary and
            // PKTestGroupType Basic.
            m_iPKTestGroupID = 0;
            m_bManufacturer = true;
            m_eConfiguratorType = ConfiguratorTypes.WindowAndDoor;
            m_sName = "";
            m_gClientID = Guid.Empty;
            m_iBusSegID = 0;
            m_oConfiguratorClass = ConfiguratorClasses.Primary;
            m_sMarketSegID = String.Empty;
            this.PKTestGroupType = PKTestGroupTypes.Basic;
        }

        #region Props
        public int PKTestGroupID
        {
            get { return m_iPKTestGroupID; }
            set { m_iPKTestGroupID = value; }
        }

        public ConfiguratorTypes ConfiguratorType
        {
            get { return m_eConfiguratorType; }
            set { m_eConfiguratorType = value; }
        }

        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }

        public bool Manufacturer
        {
            get { return m_bManufacturer; }
            set { m_bManufacturer = value; }
        }

        public int BusinessSegmentID
        {
            get { return m_iBusSegID; }
            set { m_iBusSegID = value; }
        }

        public string MarketSegmentID
        {
            get { return m_sMarketSegID; }
            set { m_sMarketSegID = value; }
        }

        public Guid ClientID
        {
            get { return m_gClientID; }
            set { m_gClientID = value; }
        }

        public ConfiguratorClasses ConfiguratorClass
        {
            get { return m_oConfiguratorClass; }
            set { m_oConfiguratorClass = value; }
        }
        #endregion

        /// <summary>
        /// Returns the bare name, which is an empty string on a newly constructed group.
        /// </summary>
        public override string ToString()
        {
            return m_sName;
        }

        /// <summary>
        /// Disposing the writer at the end of the using block flushes it into the StringBuilder, so
        /// ToString reads the complete XML only after the block closes.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder strBuilder = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(strBuilder, XmlSettingHelper.GetSettings()))
            {
                this.WriteSerialization(writer);
            }
            return strBuilder.ToString();
        }

        /// <summary>
        /// Writes one PKTestGroup element with a child element for each field. ClientID uses the
        /// Guid default text form, and Manufacturer is written as "True" or "False", which
        /// Convert.ToBoolean reads back. The caller owns the writer and closes it.
        /// </summary>
        public void WriteSerialization(XmlWriter writer)
        {
            // Open the PKTestGroup
            writer.WriteStartElement("PKTestGroup");

            writer.WriteStartElement("ConfiguratorType", null);
            // Enums are written as their integer values, so renaming an enum member leaves the XML
            // unchanged but renumbering one changes its meaning.
            writer.WriteString(Convert.ToInt32(this.ConfiguratorType).ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("Name", null);
            writer.WriteString(this.Name);
            writer.WriteEndElement();

            writer.WriteStartElement("PKTestGroupID", null);
            writer.WriteString(this.PKTestGroupID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("ClientID", null);
            writer.WriteString(this.ClientID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("Manufacturer");
            writer.WriteString(this.m_bManufacturer.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("BusinessSegmentID");
            writer.WriteString(this.m_iBusSegID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("MarketSegmentID");
            // If the market segment ID is null or empty, an empty element is written, and it
            // reloads as an empty string.
            writer.WriteString(this.m_sMarketSegID);
            writer.WriteEndElement();

            writer.WriteStartElement("ConfiguratorClass", null);
            writer.WriteString(Convert.ToInt32(this.ConfiguratorClass).ToString());
            writer.WriteEndElement();

            // Write the PKTestGroupType only if it is not Basic, leaving it out otherwise.
            if (this.PKTestGroupType!=PKTestGroupTypes.Basic)
            {
                // Omitting the element loses nothing, because LoadSerialization sets
                // PKTestGroupType to Basic whenever the element is absent.
                writer.WriteStartElement("PKTestGroupType", null);
                writer.WriteString(Convert.ToInt32(this.PKTestGroupType).ToString());
                writer.WriteEndElement();
            }

            writer.WriteEndElement();
        }

        /// <summary>
        /// LoadXml throws on malformed text. The root element's name is not checked; only its
        /// children are read.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);

            this.LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// Each SelectSingleNode call uses a relative name, so it matches only a direct child of
        /// that name. A field whose element is missing keeps its current value, except the last
        /// two, which reset to defaults.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            //Check if we should not be loading anything
            if (node.InnerXml.Length <= 0)
                return;

            // The early return above leaves every field untouched when the node has no content,
            // including the two that would otherwise be reset below.
            XmlNode childNode;

            // Get the ConfiguratorType
            childNode = node.SelectSingleNode("ConfiguratorType");
            if (childNode != null)
            {
                // int.Parse throws on non-numeric text, and the cast accepts any integer, even one
                // that no enum member defines.
                this.ConfiguratorType = (ConfiguratorTypes)int.Parse(childNode.InnerText);
            }

            // Get the Name
            childNode = node.SelectSingleNode("Name");
            if (childNode != null)
            {
                this.Name = childNode.InnerText;
            }

            // Get the PKTestGroupID
            childNode = node.SelectSingleNode("PKTestGroupID");
            if (childNode != null)
            {
                this.PKTestGroupID = Int32.Parse(childNode.InnerText);
            }

            // Get the ClientID
            childNode = node.SelectSingleNode("ClientID");
            if (childNode != null)
            {
                // The Guid constructor throws a FormatException when the text is not a
                // recognisable Guid.
                this.ClientID = new Guid(childNode.InnerText);
            }

            // Get the Manufacturer
            childNode = node.SelectSingleNode("Manufacturer");
            if (childNode != null)
            {
                // Unlike the other fields, an unreadable Manufacturer value is swallowed. For
                // example, "yes" leaves the flag at its current value, which is true on a new
                // object.
                try
                {
                    this.m_bManufacturer = Convert.ToBoolean(childNode.InnerText);
                }
                catch { }
            }

            // Get the BusinessSegmentID
            childNode = node.SelectSingleNode("BusinessSegmentID");
            if (childNode != null)
            {
                this.m_iBusSegID = Int32.Parse(childNode.InnerText);
            }

            // Get the MarketSegmentID
            childNode = node.SelectSingleNode("MarketSegmentID");
            if (childNode != null)
            {
                this.MarketSegmentID = childNode.InnerText;
            }

            // Get the ConfiguratorClass
            childNode = node.SelectSingleNode("ConfiguratorClass");
            if (childNode != null)
            {
                this.ConfiguratorClass = (ConfiguratorClasses)Int32.Parse(childNode.InnerText);
            }
            else
            {
                // A missing element resets the class to Primary rather than keeping the current
                // value, so reloading onto an existing object restores the default.
                this.ConfiguratorClass = ConfiguratorClasses.Primary;
            }

            // Get the PKTestGroupType
            childNode = node.SelectSingleNode("PKTestGroupType");
            if (childNode != null)
            {
                this.PKTestGroupType = (PKTestGroupTypes)Int32.Parse(childNode.InnerText);
            }
            else
            {
                // This pairs with WriteSerialization skipping Basic: an absent element always
                // means Basic.
                this.PKTestGroupType = PKTestGroupTypes.Basic;
            }
        }
    }
}
