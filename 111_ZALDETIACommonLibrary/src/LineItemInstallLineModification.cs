/*
 * Holds a change to a line item's install line (comment, installer, optional quantity and charge,
 * appointment and its display name, line item and quote) and converts it to and from an XML
 * string. GetSerialization writes each value as a child element under one root, embedding the
 * installer's own serialized XML as escaped text. LoadSerialization(string) parses the text and
 * hands the root to the XmlNode overload. That overload reads children by name, so element order
 * does not matter, and rebuilds the installer from the embedded text.
 */
using System;
using System.Text;
using System.Xml;
using System.IO;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Object representation of LineItemInstallLineModification.
    /// </summary>
    public class LineItemInstallLineModification
    {
        #region Member Variables
        private string m_sComment = "";
        /// <summary>
        /// No default instance. GetSerialization calls Installer.GetSerialization, so serializing
        /// with a null Installer throws NullReferenceException. Loading creates an Installer only
        /// when none is set.
        /// </summary>
        private Installer m_oInstaller;
        /// <summary>
        /// Quantity and Charge are nullable: null is written as an empty element and read back as
        /// null.
        /// </summary>
        private decimal? m_dQuantity;
        private decimal? m_dCharge;
        private int m_iAppointmentID;
        /// <summary>
        /// Starts empty, like Comment, so both elements carry a string even when never set.
        /// </summary>
        private string m_sAppointmentDisplayName = "";
        private Guid m_gLineItemID = System.Guid.Empty;
        private Guid m_gQuoteID = System.Guid.Empty;

        #endregion

        #region Constructor

        /// <summary>
        /// Class Constructor
        /// </summary>
        public LineItemInstallLineModification()
        {
        }
        #endregion Constructor

        #region Public Properties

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
        /// LineItemID associated with the current InstallLineModification.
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
        /// QuoteID associted with the current InstallLineModification.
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
        public string Comment 
        {
            get
            {
                return m_sComment;
            }
            set
            {
                m_sComment = value;
            }
        }
        public Installer Installer
        {
            get
            {
                return m_oInstaller;
            }
            set
            {
                m_oInstaller = value;
            }
        }
        public decimal? Quantity
        {
            get
            {
                return m_dQuantity;
            }
            set
            {
                m_dQuantity = value;
            }
        }
        public decimal? Charge
        {
            get
            {
                return m_dCharge;
            }
            set
            {
                m_dCharge = value;
            }
        }

        /// <summary>
        /// Get/Set the Appointment Display Name
        /// </summary>
        public string AppointmentDisplayName
        {
            get
            {
                return m_sAppointmentDisplayName;
            }
            set
            {
                m_sAppointmentDisplayName = value;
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

            // The writer outputs into sb; Flush and Close below must run before sb is read.
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            //<LineItemInstallLineModification>
            writer.WriteStartElement("LineItemInstallLineModification");

            //<Charge>
            writer.WriteStartElement("Charge");
            // A null decimal? gives an empty string from ToString(), so the element is empty. A
            // value is written in the current culture's number format, which the loader's
            // Convert.ToDecimal reads in its own culture.
            writer.WriteString(this.Charge.ToString());
            writer.WriteEndElement();
            //</Charge>

            //<Comment>
            writer.WriteStartElement("Comment");
            writer.WriteString(this.Comment);
            writer.WriteEndElement();
            //</Comment>

            //<Installer>
            writer.WriteStartElement("Installer");
            // WriteString escapes the installer's XML, so it is stored as text rather than as
            // child elements. The loader's InnerText unescapes it back into the same XML string.
            writer.WriteString(this.Installer.GetSerialization());
            writer.WriteEndElement();
            //</Installer>

            //<Quantity>
            writer.WriteStartElement("Quantity");
            writer.WriteString(this.Quantity.ToString());
            writer.WriteEndElement();
            //</Quantity>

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
            // Guids use the default hyphenated format, which new Guid(string) accepts in the
            // loader.
            writer.WriteString(this.QuoteID.ToString());
            writer.WriteEndElement();
            //</QuoteID>

            //<AppointmentDisplayName>
            writer.WriteStartElement("AppointmentDisplayName");
            writer.WriteString(this.AppointmentDisplayName);
            writer.WriteEndElement();
            //</AppointmentDisplayName>
            
            //</LineItemInstallLineModification>
            writer.WriteEndElement();

            // Flush moves buffered output into sb and Close ends the writer; reading sb before
            // both could return incomplete XML.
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
            XmlDocument doc = new XmlDocument();
            // Malformed text makes LoadXml throw XmlException before any property is changed.
            doc.LoadXml(serializedData);
            XmlNode root = doc.DocumentElement;
            // In the node overload, a missing child makes SelectSingleNode return null and the
            // InnerText read throw. Properties are assigned one by one, so a failure partway
            // leaves the earlier ones updated.
            this.LoadSerialization(root);
        }

        /// <summary>
        /// Loads the serialized.
        /// </summary>
        /// <param name="rootNode">The root node.</param>
        public void LoadSerialization(XmlNode rootNode)
        {
            //<LineItemInstallLineModification>
            // <Charge>
            string sCharge = rootNode.SelectSingleNode("Charge").InnerText;
            // Empty text maps to null instead of reaching Convert.ToDecimal, which would throw.
            // This matches how a null Charge is written: an empty Charge element gives null, and
            // text 3 gives 3.
            this.Charge = string.IsNullOrEmpty(sCharge) ? (decimal?)null : Convert.ToDecimal(sCharge);
            // </Charge>

            // <Comment>
            this.Comment = rootNode.SelectSingleNode("Comment").InnerText;
            // </Comment>

            // <Installer>
            if (this.Installer == null)
                this.Installer = new Installer();
            // An existing Installer is reused and overwritten in place, so any other reference to
            // that object sees the loaded values. A new one is created only when none is set.
            this.Installer.LoadSerialization(rootNode.SelectSingleNode("Installer").InnerText);
            // </Installer>

            // <Quantity>
            string sQuantity = rootNode.SelectSingleNode("Quantity").InnerText;
            // Same empty-to-null rule as Charge, so a missing quantity reloads as null rather than
            // zero.
            this.Quantity = string.IsNullOrEmpty(sQuantity) ? (decimal?)null : Convert.ToDecimal(sQuantity);
            // </Quantity>

            // <AppointmentID>
            this.AppointmentID = Convert.ToInt32( rootNode.SelectSingleNode("AppointmentID").InnerText );
            // </AppointmentID>

            // <LineItemID>
            this.LineItemID = new Guid( rootNode.SelectSingleNode("LineItemID").InnerText );
            // </LineItemID>

            // <QuoteID>
            this.QuoteID = new Guid( rootNode.SelectSingleNode("QuoteID").InnerText );
            // </QuoteID>

            // <AppointmentDisplayName>
            this.AppointmentDisplayName = rootNode.SelectSingleNode("AppointmentDisplayName").InnerText;
            // </AppointmentDisplayName>
            
            //</LineItemInstallLineModification>
        }
        #endregion Public Methods
    }
}
