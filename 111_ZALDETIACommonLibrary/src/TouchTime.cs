/*
 * Defines three serializable records for touch times, each paired with a list type. The first is a
 * time value with an ID; the second is a descriptive entry with a code, name and optional
 * description. The third is a relationship mapping a component, service and problem to a touch
 * time ID. Each record writes itself as an indented XML fragment without a declaration and reads
 * the same element names back. Each also implements the versioned binary write/read pair of
 * WELLERIABinarySerialization. Each list builds its XML by pasting its items' fragments under one
 * root, loads by creating one item per child node, and tells its generic base the version and item
 * type.
 */
using WeltaRia.WebCommon;
using System.Xml;
using System.Text;
using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Describes a touch time and allows for serialization and deserialization.
    /// </summary>

    public class TouchTime : WELLERIABinarySerialization
    {
        #region Constants

        /// <summary>
        /// Version 1 is written ahead of the fields in the binary form and must match on load.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        #endregion

        #region Properties

        #region ID

        /// <summary>
        /// Gets or sets the ID.
        /// </summary>
        /// <value>The ID.</value>

        public int ID
        {
            get { return m_iID; }
            set { m_iID = value; }
        }

        #endregion

        #region Time

        /// <summary>
        /// Gets or sets the time.
        /// </summary>
        /// <value>The time.</value>

        public int Time
        {
            get { return m_iTime; }
            set { m_iTime = value; }
        }

        #endregion

        #region DisplayTime

        /// <summary>
        /// Gets the display time.
        /// </summary>
        /// <value>The display time.</value>

        public string DisplayTime
        {
            get
            {
                // Negative times count as having no value: a Time of -1 shows as (null), while 0
                // shows as 0. ToString below does not make this distinction and would return -1.
                if (this.Time >= 0)
                    return m_iTime.ToString();
                else
                    return "(null)";
            }
        }

        #endregion
        #endregion

        #region Variables

        private int m_iID;
        private int m_iTime;

        #endregion

        #region Methods

        /// <summary>
        /// Creates a printable description of this object.
        /// </summary>
        /// <returns>The string representing this object for output.</returns>

        public override string ToString()
        {
            return m_iTime.ToString();
        }

        /// <summary>
        /// Gets the serialization.
        /// </summary>

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            // The declaration is left out because the list classes paste this output inside their
            // own root with WriteRaw, where a declaration would make the combined document
            // malformed.
            settings.OmitXmlDeclaration = true;

            XmlWriter writer = XmlWriter.Create(sb, settings);

            writer.WriteStartElement("TouchTime");

            writer.WriteStartElement("ID");
            // Values go in element text rather than attributes, and the loader reads them back
            // with InnerText.
            writer.WriteString(m_iID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("Time");
            writer.WriteString(m_iTime.ToString());
            writer.WriteEndElement();

            writer.WriteEndElement();

            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="serialization">The serialization.</param>

        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="Root">The root.</param>

        public void LoadSerialization(XmlNode Root)
        {
            // Both elements must exist; a missing one makes SelectSingleNode return null and the
            // InnerText access throw NullReferenceException. TryParse writes straight into the
            // field, so non-numeric text sets it to 0.
            int.TryParse(Root.SelectSingleNode("ID").InnerText, out m_iID);

            int.TryParse(Root.SelectSingleNode("Time").InnerText, out m_iTime);
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            // WriteOptimized stores the ints in a compact form, so the reader must use
            // ReadOptimizedInt32 for them, in the same order.
            writer.WriteOptimized(m_iID);
            writer.WriteOptimized(m_iTime);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // Any version other than 1 throws before the fields are replaced.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            m_iID = reader.ReadOptimizedInt32();
            m_iTime = reader.ReadOptimizedInt32();
            // The reader stays open when a parent, such as the list, is still reading further
            // items from it.
            if (!CalledFromParent) reader.Close();
        }

        #endregion
    }
    /// <summary>
    /// A list of TouchTime items whose binary form comes from the generic base, configured by the
    /// two overrides at the bottom.
    /// </summary>
    public class TouchTimeList : WELLERIABinarySerializationList<TouchTime>
    {
        #region Constants

        private const short m_iBinarySerializeVersion = 1;

        #endregion

        #region Methods

        /// <summary>
        /// Gets the serialization.
        /// </summary>

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;

            XmlWriter writer = XmlWriter.Create(sb, settings);

            writer.WriteStartElement("TouchTimeList");
            foreach (TouchTime bch in this)
            {
                // Each item's fragment is inserted verbatim, relying on it having no declaration
                // and being well-formed.
                writer.WriteRaw(bch.GetSerialization());
            }
            writer.WriteEndElement();

            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="sXML">The XML.</param>

        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);

            // Each child of the root becomes one TouchTime appended to the current contents; the
            // list is not cleared first. A child lacking ID or Time makes its load throw, and
            // items added before it stay in the list.
            foreach (XmlNode node in doc.DocumentElement.ChildNodes)
            {
                TouchTime bch = new TouchTime();
                bch.LoadSerialization(node);
                this.Add(bch);
            }
        }

        #endregion

        #region Overrides

        /// <summary>
        /// Reported to the generic base as the list's own version, separate from the version each
        /// TouchTime writes for itself.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        /// <summary>
        /// Tells the base which item type to create when reading, matching the generic argument.
        /// </summary>
        protected override Type ChildObjectType
        {
            get
            {
                return typeof(TouchTime);
            }
        }

        #endregion
    }
    /// <summary>
    /// A descriptive touch time entry with an integer ID, a code, a name and an optional
    /// description, serializable to XML and to the binary format.
    /// </summary>
    public class TouchTimeData : WELLERIABinarySerialization
    {
        #region Constants

        private const short m_iBinarySerializeVersion = 1;

        #endregion

        #region Properties

        #region ID

        /// <summary>
        /// Gets or sets the ID.
        /// </summary>
        /// <value>The ID.</value>

        public int ID
        {
            get { return m_iID; }
            set { m_iID = value; }
        }

        #endregion

        #region ByteID

        /// <summary>
        /// Gets the byte ID.
        /// </summary>
        /// <para>Used for sending the component id to the macro.</para>
        /// <value>The byte ID.</value>

        public byte ByteID
        {
            // Convert.ToByte throws OverflowException when ID is below 0 or above 255, so only IDs
            // in that range can be read this way. For example, ID 42 gives byte 42.
            get { return Convert.ToByte(this.ID); }
        }

        #endregion

        #region Code

        /// <summary>
        /// Gets or sets the code.
        /// </summary>
        /// <value>The code.</value>

        public string Code
        {
            get { return m_sCode; }
            set { m_sCode = value; }
        }

        #endregion

        #region Name

        /// <summary>
        /// Gets or sets the name.
        /// </summary>
        /// <value>The name.</value>

        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }

        #endregion

        #region Description

        /// <summary>
        /// Gets or sets the description.
        /// </summary>
        /// <value>The description.</value>

        public string Description
        {
            get { return m_sDescription; }
            set { m_sDescription = value; }
        }

        #endregion

        #endregion

        #region Variables

        private int m_iID;
        private string m_sCode;
        private string m_sName;
        private string m_sDescription;

        #endregion

        #region Methods

        /// <summary>
        /// Gets the serialization.
        /// </summary>

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;

            XmlWriter writer = XmlWriter.Create(sb, settings);

            writer.WriteStartElement("TouchTimeData");

            writer.WriteStartElement("ID");
            writer.WriteString(m_iID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("Code");
            // A null Code or Name is written as an empty element, so it loads back as an empty
            // string.
            writer.WriteString(m_sCode);
            writer.WriteEndElement();

            writer.WriteStartElement("Name");
            writer.WriteString(m_sName);
            writer.WriteEndElement();

            // Description is left out entirely when it is null or empty. On load, its absence
            // means the current value is kept.
            if (!string.IsNullOrEmpty(m_sDescription))
            {
                writer.WriteStartElement("Description");
                writer.WriteString(m_sDescription);
                writer.WriteEndElement();
            }

            writer.WriteEndElement();

            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="serialization">The serialization.</param>

        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="Root">The root.</param>

        public void LoadSerialization(XmlNode Root)
        {
            // ID, Code and Name are required; if any of them is missing, Node is null and the next
            // line throws.
            XmlNode Node = Root.SelectSingleNode("ID");
            int.TryParse(Node.InnerText, out m_iID);

            Node = Root.SelectSingleNode("Code");
            m_sCode = Node.InnerText;

            Node = Root.SelectSingleNode("Name");
            m_sName = Node.InnerText;

            Node = Root.SelectSingleNode("Description");
            // Without a Description element the field keeps what it held before, which for a new
            // object is null.
            if (Node != null)
                m_sDescription = Node.InnerText;
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(m_iID);
            writer.Write(m_sCode);
            writer.Write(m_sName);
            // Unlike the XML form, Description is written unconditionally here, so the binary
            // field sequence is always the same four values.
            writer.Write(m_sDescription);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // A version other than 1 throws before any field is replaced.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            m_iID = reader.ReadOptimizedInt32();
            m_sCode = reader.ReadString();
            m_sName = reader.ReadString();
            m_sDescription = reader.ReadString();
            if (!CalledFromParent) reader.Close();
        }

        #endregion
    }
    /// <summary>
    /// A list of TouchTimeData entries, with an ID lookup and the same XML layout pattern as the
    /// other touch time lists.
    /// </summary>
    public class TouchTimeDataList : WELLERIABinarySerializationList<TouchTimeData>
    {
        #region Constants

        private const short m_iBinarySerializeVersion = 1;

        #endregion

        #region Methods

        /// <summary>
        /// Determines if the list contains a specific ID.
        /// </summary>
        /// <param name="id"></param>

        public bool ContainsID(int id)
        {
            // Linear scan that stops at the first match. An empty list or an ID not present gives
            // false, and duplicate IDs are not detected.
            bool bReturn = false;
            foreach (TouchTimeData data in this)
            {
                if (data.ID == id)
                {
                    bReturn = true;
                    break;
                }
            }
            return bReturn;
        }

        /// <summary>
        /// Gets the serialization.
        /// </summary>

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;

            XmlWriter writer = XmlWriter.Create(sb, settings);

            writer.WriteStartElement("TouchTimeDataList");
            foreach (TouchTimeData bch in this)
            {
                // Each entry's fragment goes in verbatim under the TouchTimeDataList root.
                writer.WriteRaw(bch.GetSerialization());
            }
            writer.WriteEndElement();

            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="sXML">The XML.</param>

        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);

            // Appends one entry per child node without clearing the list. A child missing ID, Code
            // or Name throws partway through.
            foreach (XmlNode node in doc.DocumentElement.ChildNodes)
            {
                TouchTimeData bch = new TouchTimeData();
                bch.LoadSerialization(node);
                this.Add(bch);
            }
        }
        #endregion

        #region Overrides

        /// <summary>
        /// The list's own binary version, reported to the generic base.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        /// <summary>
        /// The item type the base creates when reading the binary form.
        /// </summary>
        protected override Type ChildObjectType
        {
            get
            {
                return typeof(TouchTimeData);
            }
        }

        #endregion
    }
    /// <summary>
    /// Links one component, service and problem combination to a touch time ID. All four values are
    /// plain integers in both the XML and binary forms.
    /// </summary>
    public class TouchTimeRelationship : WELLERIABinarySerialization
    {
        #region Constants

        private const short m_iBinarySerializeVersion = 1;

        #endregion

        #region Properties

        #region ComponentID

        /// <summary>
        /// Gets or sets the ComponentID.
        /// </summary>
        /// <value>The ComponentID.</value>

        public int ComponentID
        {
            get { return m_iComponentID; }
            set { m_iComponentID = value; }
        }

        #endregion

        #region ServiceID

        /// <summary>
        /// Gets or sets the ServiceID.
        /// </summary>
        /// <value>The ServiceID.</value>

        public int ServiceID
        {
            get { return m_iServiceID; }
            set { m_iServiceID = value; }
        }

        #endregion

        #region ProblemID

        /// <summary>
        /// Gets or sets the ProblemID.
        /// </summary>
        /// <value>The ProblemID.</value>

        public int ProblemID
        {
            get { return m_iProblemID; }
            set { m_iProblemID = value; }
        }

        #endregion

        #region TouchTimeID

        /// <summary>
        /// Gets or sets the TouchTimeID.
        /// </summary>
        /// <value>The TouchTimeID.</value>

        public int TouchTimeID
        {
            get { return m_iTouchTimeID; }
            set { m_iTouchTimeID = value; }
        }

        #endregion

        #endregion

        #region Variables

        private int m_iComponentID;
        private int m_iServiceID;
        private int m_iProblemID;
        private int m_iTouchTimeID;

        #endregion

        #region Methods

        /// <summary>
        /// Gets the serialization.
        /// </summary>

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;

            XmlWriter writer = XmlWriter.Create(sb, settings);

            writer.WriteStartElement("TouchTimeRelationship");

            writer.WriteStartElement("ComponentID");
            writer.WriteString(m_iComponentID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("ServiceID");
            writer.WriteString(m_iServiceID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("ProblemID");
            writer.WriteString(m_iProblemID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("TouchTimeID");
            writer.WriteString(m_iTouchTimeID.ToString());
            writer.WriteEndElement();

            writer.WriteEndElement();

            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="serialization">The serialization.</param>

        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="Root">The root.</param>

        public void LoadSerialization(XmlNode Root)
        {
            // All four elements must be present, or the InnerText access throws. Text that does
            // not parse stores 0 in that field.
            int.TryParse(Root.SelectSingleNode("ComponentID").InnerText, out m_iComponentID);
            int.TryParse(Root.SelectSingleNode("ServiceID").InnerText, out m_iServiceID);
            int.TryParse(Root.SelectSingleNode("ProblemID").InnerText, out m_iProblemID);
            int.TryParse(Root.SelectSingleNode("TouchTimeID").InnerText, out m_iTouchTimeID);
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Order is version, component, service, problem, then touch time.
            // LoadBinarySerialization reads them back in this exact sequence.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(m_iComponentID);
            writer.WriteOptimized(m_iServiceID);
            writer.WriteOptimized(m_iProblemID);
            writer.WriteOptimized(m_iTouchTimeID);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // Any version other than 1 throws before the fields change.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            m_iComponentID = reader.ReadOptimizedInt32();
            m_iServiceID = reader.ReadOptimizedInt32();
            m_iProblemID = reader.ReadOptimizedInt32();
            m_iTouchTimeID = reader.ReadOptimizedInt32();
            if (!CalledFromParent) reader.Close();
        }

        #endregion
    }
    /// <summary>
    /// A list of relationships that can also be turned into a sorted lookup keyed by the three IDs.
    /// </summary>
    public class TouchTimeRelationshipList : WELLERIABinarySerializationList<TouchTimeRelationship>
    {
        #region Constants

        private const short m_iBinarySerializeVersion = 1;

        #endregion

        #region Methods

        /// <summary>
        /// Builds a lookup keyed by "ComponentID-ServiceID-ProblemID", with the touch time ID as
        /// the value. For example, component 3, service 12 and problem 7 with touch time 40 adds
        /// key "3-12-7" mapped to 40. Keys are ordered as strings, not numbers, so "10-1-1" comes
        /// before "3-1-1".
        /// </summary>
        public SortedList<string, int> Sort()
        {
            // Capacity is preset to the item count, since each relationship adds one key.
            SortedList<string, int> results = new SortedList<string, int>(this.Count);

            foreach (TouchTimeRelationship relationship in this) {
                // SortedList.Add throws ArgumentException when two relationships share the same
                // three IDs, so the combination must be unique across the list.
                results.Add(relationship.ComponentID.ToString() + "-" + relationship.ServiceID.ToString() + "-" +
                            relationship.ProblemID.ToString(), relationship.TouchTimeID);
            }

            return results;
        }

        /// <summary>
        /// Gets the serialization.
        /// </summary>

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;

            XmlWriter writer = XmlWriter.Create(sb, settings);

            writer.WriteStartElement("TouchTimeRelationshipList");
            foreach (TouchTimeRelationship bch in this)
            {
                // Each relationship's fragment is pasted verbatim under the
                // TouchTimeRelationshipList root.
                writer.WriteRaw(bch.GetSerialization());
            }
            writer.WriteEndElement();

            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="sXML">The XML.</param>

        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);

            // Appends one relationship per child node to whatever the list already holds.
            foreach (XmlNode node in doc.DocumentElement.ChildNodes)
            {
                TouchTimeRelationship bch = new TouchTimeRelationship();
                bch.LoadSerialization(node);
                this.Add(bch);
            }
        }


        #endregion

        #region Overrides

        /// <summary>
        /// The list's own binary version, reported to the generic base.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        /// <summary>
        /// The item type the base creates for each entry when reading the binary form.
        /// </summary>
        protected override Type ChildObjectType
        {
            get
            {
                return typeof(TouchTimeRelationship);
            }
        }

        #endregion
    }
}
