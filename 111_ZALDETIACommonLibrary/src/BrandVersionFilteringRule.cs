/*
 * Holds one rule that ties a brand to a brand version for a date range and a set of clients, and
 * moves it to and from XML and a binary form. The XML writer and reader share element names and
 * the invariant yyyy-MM-dd date format, so a change on one side must be made on the other. The
 * binary pair likewise writes and reads the same fields in the same order, behind a version
 * number. IsActive compares the stored dates with today's date.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Globalization;
using System.IO;
using WeltaRia.WebCommon;
using System.Data;
using System.Data.Common;


namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Gets its binary serialization plumbing from WELLERIABinarySerialization and overrides the
    /// two binary hooks below.
    /// </summary>
    public class BrandVersionFilteringRule : WELLERIABinarySerialization
    {
        #region Constructor

        /// <summary>
        /// Both lists start empty rather than null, so the XML load can append client IDs without a
        /// null check.
        /// </summary>
        public BrandVersionFilteringRule()
        {
            m_ClientIDs = new List<Guid>();
            m_ClientGroupingIDs = new List<Guid>();
            // Both dates start at DateTime.MinValue, so a new rule is not active until EndDate is
            // set to today or later.
            m_dtStartDate = DateTime.MinValue;
            m_dtEndDate = DateTime.MinValue;
        }

        #endregion

        #region Properties

        /// <summary>
        /// The ID of the rule
        /// </summary>
        public int RuleID
        {
            get { return m_iRuleID; }
            set { m_iRuleID = value; }
        }

        /// <summary>
        /// The Assigned Version for this Rule
        /// </summary>
        public int BrandVersion
        {
            get { return m_iBrandVersion; }
            set { m_iBrandVersion = value; }
        }

        /// <summary>
        /// The Type of Rule
        /// </summary>
        public VersionType RuleType
        {
            get { return m_eRuleType; }
            set { m_eRuleType = value; }
        }

        /// <summary>
        /// The start date of the rule
        /// </summary>
        public DateTime StartDate
        {
            get { return m_dtStartDate; }
            set { m_dtStartDate = value; }
        }

        /// <summary>
        /// The end date of the rule
        /// </summary>
        public DateTime EndDate
        {
            get { return m_dtEndDate; }
            set { m_dtEndDate = value; }
        }
        
        /// <summary>
        /// The id of the brand this rule is applicable for
        /// </summary>
        public int BrandID
        {
            get { return m_iBrandID; }
            set { m_iBrandID = value; }
        }

        /// <summary>
        /// Flag to denote this rule applies to all clients
        /// </summary>
        public bool AllClients
        {
            get { return m_bAllClients; }
            set { m_bAllClients = value; }
        }

        /// <summary>
        /// List of clients this rule is applicable to
        /// </summary>
        public List<Guid> ClientIDs
        {
            get { return m_ClientIDs; }
            set { m_ClientIDs = value; }
        }

        /// <summary>
        /// List of Client Groups this rule is applicable to
        /// </summary>
        public List<Guid> ClientGroupingIDs
        {
            get { return m_ClientGroupingIDs; }
            set { m_ClientGroupingIDs = value; }
        }

        /// <summary>
        /// Compares against today's date with the time cut off, and both bounds are inclusive, so a
        /// rule whose StartDate and EndDate are both today at midnight is active. The fields are
        /// used as stored. An EndDate of today at noon is later than today's midnight and passes,
        /// but a StartDate of today at noon fails until the next day.
        /// </summary>
        public bool IsActive()
        {
            DateTime dtNow = DateTime.Now.Date;

            return m_dtStartDate <= dtNow && m_dtEndDate >= dtNow;
        }

        #endregion

        #region Serialization

        /// <summary>
        /// Writes the serialization for this object to the provided writer
        /// </summary>
        /// <param name="myXmlTextWriter"></param>
        public void GetSerialization(System.Xml.XmlWriter myXmlTextWriter)
        {
            // The dates are formatted with the invariant culture, so the text does not depend on
            // the thread's culture.
            IFormatProvider culture = System.Globalization.CultureInfo.InvariantCulture;

            // Writes one BrandVersionFilteringRule element onto the caller's writer and leaves the
            // writer open, so a list can write several rules into one document.
            myXmlTextWriter.WriteStartElement("BrandVersionFilteringRule");

            myXmlTextWriter.WriteStartElement("RuleID");
            myXmlTextWriter.WriteString(this.m_iRuleID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("BrandID");
            myXmlTextWriter.WriteString(this.m_iBrandID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("BrandVersion");
            myXmlTextWriter.WriteString(this.m_iBrandVersion.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("RuleType");
            // The enum goes out as its integer value, and the load reads it back by casting the
            // parsed int.
            myXmlTextWriter.WriteString(((int)this.m_eRuleType).ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("StartDate");
            // Only the date part is written, so any time of day in the fields is lost on an XML
            // round trip. The binary form keeps the full DateTime.
            myXmlTextWriter.WriteString(this.m_dtStartDate.ToString("yyyy-MM-dd", culture));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("EndDate");
            myXmlTextWriter.WriteString(this.m_dtEndDate.ToString("yyyy-MM-dd", culture));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("AllClients");
            // bool.ToString gives True or False, which Boolean.TryParse reads back.
            myXmlTextWriter.WriteString(this.m_bAllClients.ToString());
            myXmlTextWriter.WriteEndElement();

            // The ClientIDs element is left out when the list is empty or null, and on load the
            // existing list is then kept as it is. ClientGroupingIDs have no XML element here and
            // travel only in the binary form.
            if(ClientIDs != null && ClientIDs.Count > 0)
            {
                myXmlTextWriter.WriteStartElement("ClientIDs");
                foreach(Guid clientID in ClientIDs)
                {
                    myXmlTextWriter.WriteStartElement("ClientID");
                    myXmlTextWriter.WriteString(clientID.ToString());
                    myXmlTextWriter.WriteEndElement();
                }
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteEndElement();

        }

        /// <summary>
        /// Create an XML string containing serialized data from this object.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder objSB = new StringBuilder();
            // Creates a writer with the shared settings and writes through the overload above. The
            // writer is then flushed and closed so that all of its text reaches the StringBuilder
            // before it is read.
            System.Xml.XmlWriter myXmlTextWriter = System.Xml.XmlWriter.Create(objSB, XmlSettingHelper.GetSettings());

            GetSerialization(myXmlTextWriter);

            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return objSB.ToString();
        }

        /// <summary>
        /// Initialize this object from the serialized XML data defined in the argument.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            System.Xml.XmlDocument xDoc = new System.Xml.XmlDocument();
            // LoadXml throws on malformed text. The document element is the
            // BrandVersionFilteringRule element itself, so its children are the fields.
            xDoc.LoadXml(serialization);
            LoadSerialization(xDoc.DocumentElement);
        }
        
        /// <summary>
        /// Initialize this object from the serialized XML data defined in the XmlNode argument.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode Root)
        {
            // Walks the direct children by element name, so their order does not matter and
            // unknown names are ignored. Each field is set only when its text parses. A missing or
            // unparsable element leaves the current value; for example, a RuleID of abc keeps the
            // previous RuleID.
            DateTime dtDate;
            int iValue;
            bool bValue;
            IFormatProvider culture = System.Globalization.CultureInfo.InvariantCulture;

            foreach (System.Xml.XmlNode node in Root.ChildNodes)
            {
                iValue = 0;

                // Text, whitespace and comment nodes are skipped.
                if (node.NodeType == System.Xml.XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "RuleID":
                            if (int.TryParse(node.InnerText, out iValue))
                            {
                                m_iRuleID = iValue;
                            }
                            break;
                        case "BrandID":
                            if (int.TryParse(node.InnerText, out iValue))
                            {
                                m_iBrandID = iValue;
                            }
                            break;
                        case "BrandVersion":
                            if (int.TryParse(node.InnerText, out iValue))
                            {
                                m_iBrandVersion = iValue;
                            }
                            break;
                        case "RuleType":
                            if (int.TryParse(node.InnerText, out iValue))
                            {
                                // Any integer is accepted and cast, even one that matches no named
                                // VersionType member.
                                m_eRuleType = (VersionType)iValue;
                            }
                            break;
                        case "StartDate":
                            // The text must match the exact format that GetSerialization writes. A
                            // value with a time part fails, and the date is then left unchanged.
                            if (DateTime.TryParseExact(node.InnerText, "yyyy-MM-dd", culture,
                                System.Globalization.DateTimeStyles.None, out dtDate))
                            {
                                m_dtStartDate = dtDate;
                            }
                            break;
                        case "EndDate":
                            if (DateTime.TryParseExact(node.InnerText, "yyyy-MM-dd", culture,
                                System.Globalization.DateTimeStyles.None, out dtDate))
                            {
                                m_dtEndDate = dtDate;
                            }
                            break;
                        case "AllClients":
                            if (Boolean.TryParse(node.InnerText, out bValue))
                            {
                                m_bAllClients = bValue;
                            }
                            break;
                        case "ClientIDs":
                            // IDs are appended to the existing list, so loading into a rule that
                            // already holds IDs keeps the old ones as well. Empty entries are
                            // skipped, while other text that is not a GUID makes new Guid throw a
                            // FormatException.
                            foreach (XmlNode clientidNode in node.ChildNodes)
                            {
                                if (!string.IsNullOrEmpty(clientidNode.InnerText))
                                {
                                    m_ClientIDs.Add(new Guid(clientidNode.InnerText));
                                }
                            }
                            break;
                    }
                }
            }
        }

        #endregion

        #region Binary Serialization

        /// <summary>
        /// Writes the version number first and then the fields in a fixed order, which
        /// LoadBinarySerialization reads back one for one. Adding a field means changing both
        /// methods and the version constant.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.WriteOptimized(m_iRuleID);
            // BrandID, BrandVersion and RuleType are written with plain Write and read with
            // ReadInt32, so their encoded form must be one the reader accepts.
            writer.Write(m_iBrandID);
            writer.Write(m_iBrandVersion);
            writer.Write((int)RuleType);
            writer.Write(m_dtStartDate);
            writer.Write(m_dtEndDate);
            writer.Write(m_bAllClients);
            // Each Guid list is turned into its own byte array and written as one value, which the
            // load reads back with ReadByteArray.
            writer.Write(BaseSerializationHelper.GetBinarySerialization(m_ClientIDs));
            writer.Write(BaseSerializationHelper.GetBinarySerialization(m_ClientGroupingIDs));

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // The stored version must equal the current constant. Any other value, older or newer,
            // throws before any field is changed.
            short iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            // The reads mirror the writes: the optimized reads are used for the version and
            // RuleID, and the plain reads for the rest.
            m_iRuleID = reader.ReadOptimizedInt32();
            m_iBrandID = reader.ReadInt32();
            m_iBrandVersion = reader.ReadInt32();
            m_eRuleType = (VersionType)reader.ReadInt32();
            m_dtStartDate = reader.ReadDateTime();
            m_dtEndDate = reader.ReadDateTime();
            m_bAllClients = reader.ReadBoolean();
            m_ClientIDs = BaseSerializationHelper.LoadBinarySerialization(((SerializationReader)reader).ReadByteArray());
            m_ClientGroupingIDs =
                BaseSerializationHelper.LoadBinarySerialization(((SerializationReader)reader).ReadByteArray());

            // The reader is closed only for a top-level load. When a parent object is reading its
            // children from the same reader, the reader stays open.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }

        #endregion

        #region Class Constants

        /// <summary>
        /// Version stamp for the binary layout, written first and checked on load.
        /// </summary>
        const short m_iBinarySerializeVersion = 1;

        #endregion

        #region Class Member Declarations


        private int m_iRuleID;

        private int m_iBrandID;
        private int m_iBrandVersion;

        private VersionType m_eRuleType;

        private DateTime m_dtStartDate;
        private DateTime m_dtEndDate;

        private bool m_bAllClients;

        /// <summary>
        /// The XML load appends to m_ClientIDs. The binary load replaces both list references with
        /// whatever the helper returns.
        /// </summary>
        private List<Guid> m_ClientIDs;
        private List<Guid> m_ClientGroupingIDs;
 
        #endregion
    }
}
