/*
 * Holds one named history value (a display name, a backend name, the value text and a
 * HistoryDetailHandling setting) and converts it to and from XML. GetSerialization(XmlWriter)
 * writes a HistoryData element with two children: a Name child with both names as attributes, and
 * a Data child with the handling as an integer attribute and the value as text.
 * LoadSerialization(XmlNode) reads the same shape back. The string overloads wrap these two
 * methods, so collections can embed each item in a larger document.
 */
using System;
using System.Text;
using System.Xml.Serialization;
using System.Xml;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.History
{
    public class HistoryData
    {
        #region member variables
        private string m_sDisplayName;
        private string m_sBackendName;
        private string m_sData;
        /// <summary>
        /// Kept as an enum in memory but written to XML as its integer value; see GetSerialization.
        /// </summary>
        private HistoryDetailHandling m_eHistoryDetailHandling;
        #endregion  member variables

        #region Constructors
        /// <summary>
        /// Leaves every field unset, with handling at the enum's zero value, so that
        /// LoadSerialization can fill the object in.
        /// </summary>
        public HistoryData()
        {

        }

        /// <summary>
        /// Constructs a new HistoryData Object given the following paramters
        /// </summary>
        /// <param name="displayName">the item's display name</param>
        /// <param name="backendName">the item's backend name</param>
        /// <param name="data">the item's value</param>
        /// <param name="handling">how the item's detail is handled</param>
        public HistoryData(string displayName, string backendName, string data, HistoryDetailHandling handling)
        {
            m_sDisplayName = displayName;
            m_sBackendName = backendName;
            // A null value is stored as an empty string, so Data is not null right after this
            // constructor; the Data setter does not apply this rule.
            if (data == null)
            {
                m_sData = string.Empty;
            }
            else
            {
                m_sData = data;
            }
            m_eHistoryDetailHandling = handling;
        }
        #endregion Constructors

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

        public string Data
        {
            get
            {
                return m_sData;
            }
            set
            {
                m_sData = value;
            }
        }

        public HistoryDetailHandling Handling
        {
            get
            {
                return m_eHistoryDetailHandling;
            }
            set
            {
                m_eHistoryDetailHandling = value;
            }
        }

        #endregion

        #region Xml serialization/deserialization
        public string GetSerialization()
        {
            StringBuilder serializedData = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(serializedData, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());
            this.GetSerialization(myXmlTextWriter);
            // The writer must be flushed and closed before the builder is read, or buffered output
            // can be missing from the returned string.
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return serializedData.ToString();
        }

        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("HistoryData");

            myXmlTextWriter.WriteStartElement("Name");
            myXmlTextWriter.WriteAttributeString("DisplayName", this.DisplayName);
            myXmlTextWriter.WriteAttributeString("BackendName", this.BackendName);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Data");
            // The enum is written as its number, for example a value of 2 becomes
            // HistoryDetailHandling="2", and LoadSerialization casts it back the same way.
            myXmlTextWriter.WriteAttributeString("HistoryDetailHandling", Convert.ToInt32(this.m_eHistoryDetailHandling).ToString());
            myXmlTextWriter.WriteString(this.Data);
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
            // The Name and Data children and both name attributes are required; if any is absent,
            // the lookup yields null and the following access throws.
            XmlNode child = node.SelectSingleNode("Name");
            this.BackendName = child.Attributes["BackendName"].Value;
            this.DisplayName = child.Attributes["DisplayName"].Value;


            child = node.SelectSingleNode("Data");
            this.Data = child.InnerText;
            // The handling attribute is optional; without it, Handling keeps its current value,
            // the enum's zero value for an object from the parameterless constructor. The parsed
            // number is cast with no range check, so any integer is accepted.
            if (child.Attributes["HistoryDetailHandling"] != null)
            {
                this.Handling = (HistoryDetailHandling)Int32.Parse(child.Attributes["HistoryDetailHandling"].Value);
            }
        }

        #endregion Xml serialization/deserialization
        /// <summary>
        /// Returns the backend name, which is also the key HistoryDataList stores the entry under.
        /// </summary>
        public override string ToString()
        {
            return m_sBackendName;
        }
    }
}
