/*
 * Represents one named group of history values: a display name, a backend name, a HistoryGroupType
 * and a HistoryDataList of the group's entries. In XML, the entry list's own HistoryEntries
 * element sits inside a Details element, next to DisplayName, BackendName and the type written as
 * an integer. LoadSerialization reads those children back and hands the Details content to
 * HistoryDataList for parsing. The type element is optional on load.
 */
using System;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.History
{
    /// <summary>
    /// This object represents groups of history.  measures, ship to information, etc.
    /// </summary>
    public class HistoryGroup
    {
        #region member variables
        private string m_sDisplayName;
        private string m_sBackendName;
        private HistoryDataList m_lstHistoryDataList;
        #endregion member variables

        #region Constructors
        /// <summary>
        /// Chains to the three-argument constructor with empty names and the General type.
        /// </summary>
        public HistoryGroup()
            : this(string.Empty, string.Empty)
        {
        }

        public HistoryGroup(string displayName, string backendName)
            : this(displayName, backendName, HistoryGroupTypes.General)
        {
        }

        /// <summary>
        /// Every constructor ends here, so HistoryEntries starts as an empty list and is null only
        /// if a caller assigns null through the setter.
        /// </summary>
        public HistoryGroup(string displayName, string backendName, HistoryGroupTypes type)
        {
            m_sDisplayName = displayName;
            m_sBackendName = backendName;
            this.HistoryGroupType = type;
            m_lstHistoryDataList = new HistoryDataList();
        }
        #endregion constructors

        #region member variable properties
        public string DisplayName
        {
            get
            {
                return m_sDisplayName;
            }
            set
            {
                m_sDisplayName = value;
            }
        }

        public string BackendName
        {
            get
            {
                return m_sBackendName;
            }
            set
            {
                m_sBackendName = value;
            }
        }

        public HistoryDataList HistoryEntries
        {
            get
            {
                return m_lstHistoryDataList;
            }
            set
            {
                m_lstHistoryDataList = value;
            }
        }

        /// <summary>
        /// For specialized history groups, this allows client code to quickly check what type they are.
        /// </summary>
        public HistoryGroupTypes HistoryGroupType { get; set; }

        #endregion member variable properties

        #region Xml serialization/deserialization

        public string GetSerialization()
        {
            StringBuilder serializedData = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(serializedData, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());
            this.GetSerialization(myXmlTextWriter);
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return serializedData.ToString();
        }

        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("HistoryGroup");

            myXmlTextWriter.WriteStartElement("DisplayName");
            myXmlTextWriter.WriteString(this.DisplayName);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("BackendName");
            myXmlTextWriter.WriteString(this.BackendName);
            myXmlTextWriter.WriteEndElement();

            // Details wraps the list's own root element, so the output nests as
            // Details/HistoryEntries/HistoryData.
            myXmlTextWriter.WriteStartElement("Details");
            this.HistoryEntries.GetSerialization(myXmlTextWriter);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("HistoryGroupType");
            // Written raw as the enum's integer text; LoadSerialization reads it back with
            // Int32.Parse and a cast.
            myXmlTextWriter.WriteRaw(Convert.ToInt32(this.HistoryGroupType).ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            this.LoadSerialization((XmlNode)doc.DocumentElement);
        }


        public void LoadSerialization(System.Xml.XmlNode node)
        {
            // DisplayName, BackendName and Details must be present; if one is missing, child is
            // null and the next access throws.
            XmlNode child = node.SelectSingleNode("DisplayName");
            this.DisplayName = child.InnerText;

            child = node.SelectSingleNode("BackendName");
            this.BackendName = child.InnerText;

            child = node.SelectSingleNode("Details");
            // The InnerXml of Details is the HistoryEntries element itself, which is parsed again
            // as its own document root. The entries are merged into the current list, so loading
            // the same group twice throws on duplicate keys.
            this.HistoryEntries.LoadSerialization(child.InnerXml);

            child = node.SelectSingleNode("HistoryGroupType");
            // The type element is optional; without it the group keeps its current type, General
            // for an object from the parameterless constructor.
            if (child != null)
            {
                this.HistoryGroupType = (HistoryGroupTypes)Int32.Parse(child.InnerText);
            }
        }
        #endregion Xml serialization/deserialization

        #region Display support functions

        /// <summary>
        /// Returns the backend name, which is the key HistoryGroups stores the group under.
        /// </summary>
        public override string ToString()
        {
            return m_sBackendName;
        }
        #endregion
    }
}
