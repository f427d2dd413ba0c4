/*
 * Holds one additional charge on a line item (ID, description, amount, appointment, line item and
 * quote) and converts it to and from an XML string. GetSerialization writes each property as a
 * text child of one root element into a StringBuilder. LoadSerialization(string) parses the text
 * into an XmlDocument and passes the root to the XmlNode overload, which finds each child by
 * element name. Values are parsed back with Convert or the Guid constructor, so input shaped like
 * GetSerialization's output is what loading expects.
 */
using System;
using System.Text;
using System.Xml;
using System.IO;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Object representation of LineItemAdditionalCharge.
    /// </summary>
    public class LineItemAdditionalCharge
    {
        #region Member Variables

        private int m_iLineItemAdditionalChargeID;
        /// <summary>
        /// Starts empty, so an unset Description is written as an empty element and reloads as an
        /// empty string.
        /// </summary>
        private string m_sDescription = "";
        /// <summary>
        /// Amount is written with decimal.ToString() and read with Convert.ToDecimal, both in the
        /// current culture. Writer and reader must share a decimal separator: text "12,5" read
        /// where the comma is a group separator parses as 125.
        /// </summary>
        private decimal m_dAmount;
        private int m_iAppointmentID;
        /// <summary>
        /// Both Guids are written in Guid.ToString()'s default hyphenated form, which new
        /// Guid(string) accepts back in the loader.
        /// </summary>
        private Guid m_gLineItemID = System.Guid.Empty;
        private Guid m_gQuoteID = System.Guid.Empty;

        #endregion

        #region Constructor

        /// <summary>
        /// Class Constructor
        /// </summary>
        public LineItemAdditionalCharge()
        {
            
        }
        #endregion Constructor

        #region Public Properties

        public int LineItemAdditionalChargeID 
        {
            get
            {
                return m_iLineItemAdditionalChargeID;
            }
            set
            {
                m_iLineItemAdditionalChargeID = value;
            }
        }
        public string Description 
        {
            get
            {
                return m_sDescription;
            }
            set
            {
                m_sDescription = value;
            }
        }
        public decimal Amount
        {
            get
            {
                return m_dAmount;
            }
            set
            {
                m_dAmount = value;
            }
        }
        public int AppointmentID
        {
            get
            {
                return m_iAppointmentID;
            }
            set
            {
                m_iAppointmentID = value;
            }
        }
        /// <summary>
        /// LineItemID associated with the current additional charge.
        /// </summary>
        public Guid LineItemID
        {
            get
            {
                return m_gLineItemID;
            }
            set
            {
                m_gLineItemID = value;
            }
        }
        /// <summary>
        /// QuoteID associted with the current additional charge.
        /// </summary>
        public Guid QuoteID
        {
            get
            {
                return m_gQuoteID;
            }
            set
            {
                m_gQuoteID = value;
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Serializes the object to an xml string.
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();

            // The root element is named LineItemInstallLineModification. The loader never checks
            // the root's name; it only reads its children.
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            //<LineItemInstallLineModification>
            writer.WriteStartElement("LineItemInstallLineModification");

            //<LineItemAdditionalChargeID>
            writer.WriteStartElement("LineItemAdditionalChargeID");
            writer.WriteString(this.LineItemAdditionalChargeID.ToString());
            writer.WriteEndElement();
            //</LineItemAdditionalChargeID>

            //<Description>
            writer.WriteStartElement("Description");
            writer.WriteString(this.Description);
            writer.WriteEndElement();
            //</Description>

            //<Amount>
            writer.WriteStartElement("Amount");
            writer.WriteString(this.Amount.ToString());
            writer.WriteEndElement();
            //</Amount>

            //<AppointmentID>
            writer.WriteStartElement("AppointmentID");
            writer.WriteString(this.AppointmentID.ToString());
            writer.WriteEndElement();
            //</AppointmentID>

            //<LineItemID>
            writer.WriteStartElement("LineItemID");
            writer.WriteString(this.LineItemID.ToString());
            writer.WriteEndElement();
            //</LineItemID>

            //<QuoteID>
            writer.WriteStartElement("QuoteID");
            writer.WriteString(this.QuoteID.ToString());
            writer.WriteEndElement();
            //</QuoteID>

            //</LineItemInstallLineModification>
            writer.WriteEndElement();

            // Flush moves any buffered output into sb and Close ends the writer, so both must run
            // before sb is read.
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Create new object properties from the serialized string data.
        /// </summary>
        /// <param name="serializedData"></param>
        public void LoadSerialization(string serializedData)
        {
            // Malformed text makes LoadXml throw XmlException before any property is changed.
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serializedData);
            XmlNode root = doc.DocumentElement;
            // If a child element is missing, SelectSingleNode returns null and reading its
            // InnerText throws. Empty ID or Amount text makes Convert throw FormatException.
            // Properties are assigned in order with no rollback, so values set before a failure
            // stay changed.
            this.LoadSerialization(root);
        }

        /// <summary>
        /// Loads the serialized.
        /// </summary>
        /// <param name="rootNode">The root node.</param>
        public void LoadSerialization(XmlNode rootNode)
        {
            // <LineItemAdditionalChargeID>
            this.LineItemAdditionalChargeID = Convert.ToInt32(rootNode.SelectSingleNode("LineItemAdditionalChargeID").InnerText);
            // </LineItemAdditionalChargeID>

            // <Description>
            this.Description = rootNode.SelectSingleNode("Description").InnerText;
            // </Description>

            // <Amount>
            this.Amount = Convert.ToDecimal( rootNode.SelectSingleNode("Amount").InnerText );
            // </Amount>

            // <AppointmentID>
            this.AppointmentID = Convert.ToInt32( rootNode.SelectSingleNode("AppointmentID").InnerText );
            // </AppointmentID>

            // <LineItemID>
            this.LineItemID = new Guid( rootNode.SelectSingleNode("LineItemID").InnerText );
            // </LineItemID>

            // <QuoteID>
            this.QuoteID = new Guid( rootNode.SelectSingleNode("QuoteID").InnerText );
            // </QuoteID>
        }
        #endregion Public Methods
    }
}
