/*
 * Captures one line item master's ID, unit configuration hash string and hash check digit, and
 * moves them to and from a small XML element. Initialize copies the three values from a
 * Quotation.clsLineItemMaster. GetSerialization writes LineItemMasterID, HashCode and
 * HashCodeCheckDigit inside a LineItemMasterUnitConifgurationComparison element, and
 * LoadSerialization reads the same child names back. The XmlWriter overload lets a parent write
 * many of these into one shared stream, as QuoteUnitConfigurationComparison does.
 */
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class LineItemMasterUnitConifgurationComparison
    {
        #region Private Fields

        private Guid m_gLineItemMasterID;
        private string m_sUnitConfigurationHashCode;
        private int m_iUnitConfigurationHashCheckDigit;

        #endregion

        #region Constructor

        /// <summary>
        /// The defaults are an empty Guid, an empty hash and -1 as the check digit.
        /// LoadSerialization falls back to the same -1 when the digit text cannot be parsed.
        /// </summary>
        public LineItemMasterUnitConifgurationComparison()
        {
            m_gLineItemMasterID = Guid.Empty;
            m_sUnitConfigurationHashCode = "";
            m_iUnitConfigurationHashCheckDigit = -1;
        }

        #endregion

        #region Initialization

        public void Initialize(Quotation.clsLineItemMaster Master)
        {
            // A null master leaves the current values untouched, so a fresh object keeps its
            // constructor defaults.
            if (Master == null) 
                return;

            this.m_gLineItemMasterID = Master.LineItemMasterID;
            this.m_sUnitConfigurationHashCode = Master.UnitConfigurationHashCode;
            this.m_iUnitConfigurationHashCheckDigit = Master.UnitConfigurationHashCheckDigit;
        }
        
        #endregion

        #region Properties

        public Guid LineItemMasterID
        {
            get { return m_gLineItemMasterID; }
            set { m_gLineItemMasterID = value; }
        }

        public string UnitConfigurationHashCode
        {
            get { return m_sUnitConfigurationHashCode; }
            set { m_sUnitConfigurationHashCode = value; }
        }

        public int HashCodeCheckDigit
        {
            get { return m_iUnitConfigurationHashCheckDigit; }
            set { m_iUnitConfigurationHashCheckDigit = value; }
        }

        #endregion

        #region Serialization

        public String GetSerialization()
        {
            //Create Serialization
            StringBuilder sbOutput = new StringBuilder();
            XmlWriter myWriter = XmlWriter.Create(sbOutput, XmlSettingHelper.GetSettings());

            GetSerialization(myWriter);

            // Flush and Close push the buffered output into the StringBuilder before it is read.
            myWriter.Flush();
            myWriter.Close();

            return sbOutput.ToString();
        }

        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            // A null writer writes nothing. The child element names here must match the names
            // LoadSerialization looks up, because the reader finds each value by name.
            if (myXmlTextWriter == null) 
                return;
            myXmlTextWriter.WriteStartElement("LineItemMasterUnitConifgurationComparison", null);            
            //m_gLineItemMasterID
            myXmlTextWriter.WriteStartElement("LineItemMasterID", null);
            myXmlTextWriter.WriteString(m_gLineItemMasterID.ToString());
            myXmlTextWriter.WriteEndElement();
            //m_sUnitConfigurationHashCode
            myXmlTextWriter.WriteStartElement("HashCode", null);
            myXmlTextWriter.WriteString(m_sUnitConfigurationHashCode);
            myXmlTextWriter.WriteEndElement();
            //m_iUnitConfigurationHashCheckDigit
            myXmlTextWriter.WriteStartElement("HashCodeCheckDigit", null);
            myXmlTextWriter.WriteString(m_iUnitConfigurationHashCheckDigit.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(String serialization)
        {
            // Null or empty text is ignored, and malformed XML throws from LoadXml. Parsing starts
            // at the document's first child node, and the lookups below only find their values if
            // that node is the comparison element.
            if (String.IsNullOrEmpty(serialization))
                return;
            
            // Create an Xml *Document* object and load the Xml snippet into it
            XmlDocument XmlDoc = new XmlDocument();
            XmlDoc.LoadXml(serialization);
            // Start at the first node of the Xml Document and continue with LoadSerialization
            LoadSerialization(XmlDoc.FirstChild);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            // Each child element is optional: a missing one keeps the current field value.
            // LineItemMasterID text that is not a Guid throws from the Guid constructor.
            if (rootNode == null)
                return;

            System.Xml.XmlNode xmlNode;
            //LOAD m_gLineItemMasterID
            xmlNode = rootNode.SelectSingleNode("LineItemMasterID");
            if (xmlNode != null)
                m_gLineItemMasterID = new Guid(xmlNode.InnerText);
            //LOAD m_sUnitConfigurationHashCode;
            xmlNode = rootNode.SelectSingleNode("HashCode");
            if (xmlNode != null)
                m_sUnitConfigurationHashCode = xmlNode.InnerText;
            //LOAD m_iUnitConfigurationHashCheckDigit;
            xmlNode = rootNode.SelectSingleNode("HashCodeCheckDigit");
            // TryParse writes 0 on failure, so the fallback resets the digit to -1. For example,
            // "x" gives -1 and "7" gives 7; if the element is missing, the previous value stays.
            if ((xmlNode != null) && (!System.Int32.TryParse(xmlNode.InnerText, out m_iUnitConfigurationHashCheckDigit)))
                m_iUnitConfigurationHashCheckDigit = -1;
        }

        #endregion
    }
}
