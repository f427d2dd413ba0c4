/*
 * Holds one discount: an identifier, a percentage, a name and altered/deleted flags. It converts
 * to XML made of child elements with text values and back again. It also has a versioned binary
 * form that writes and reads the same five values in a fixed order. TwoStepCompanyDiscountList
 * uses the XmlNode overload of LoadSerialization to load each of its children.
 */
using System;
using System.Text;
using System.Xml;
using CultureInfo = System.Globalization.CultureInfo;
using SerializationReader = WeltaRia.WebCommon.SerializationReader;
using SerializationWriter = WeltaRia.WebCommon.SerializationWriter;

namespace WeltaRia.WebCommon
{
    ///<summary>
    ///WeltaRia.WebCommon.TwoStepCompanyDiscount Object
    ///purpose: This object is used as a container class for data applied to an entity through the TwoStepCompanyDiscount Object
    ///</summary>
    public class TwoStepCompanyDiscount : WELLERIAWebServicesCommonBinarySerialization
    {
        #region Constants and Fields
        
        /// <summary>
        /// LoadBinarySerialization throws unless the stored version equals this constant.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        
        #endregion

        #region Constructors

        /// <summary>
        /// Creates an instance of the <see cref="TwoStepCompanyDiscount"/> class.
        /// </summary>
        public TwoStepCompanyDiscount()
        {
            // The string overload of LoadSerialization parses its text and hands the root element
            // to the XmlNode overload.
            this.DiscountID = Guid.Empty;
            this.DiscountPercentage = Decimal.Zero;
            this.DiscountName = String.Empty;
        }
        #endregion

        #region Properties
        /// <summary>
        /// This value represents the companies disount id      
        /// </summary>
        public Guid DiscountID { get; set; }
        /// <summary>
        /// This value represents the percentage of the discount     
        /// </summary>
        public Decimal DiscountPercentage { get; set; }
        /// <summary>
        /// This value represents the company's name of the disount       
        /// </summary>
        public String DiscountName { get; set; }
        /// <summary>
        /// This value represents if the discount was altered in any way.       
        /// </summary>
        public Boolean WasAltered { get; set; }
        /// <summary>
        /// This value represents if the discount was deleted.       
        /// </summary>
        public Boolean WasDeleted { get; set; }
        #endregion

        #region Methods

        #region Xml Serialization Methods
        /// <summary>
        /// Gets the serialization.
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            StringBuilder xmlStringBuilder = new StringBuilder();
            IFormatProvider culture = CultureInfo.InvariantCulture;
            XmlWriterSettings writerSettings = new XmlWriterSettings() { Indent = true, OmitXmlDeclaration = true };

            XmlWriter elementWriter = XmlWriter.Create(xmlStringBuilder, writerSettings);
            // Unlike the company XML, each value here is the text of its own child element, not a
            // Value attribute.
            elementWriter.WriteStartElement("TwoStepCompanyDiscount");

            elementWriter.WriteElementString("DiscountID", this.DiscountID.ToString());
            // With the invariant culture, 7.5 is written as "7.5", and the loader reads it back
            // with the same culture.
            elementWriter.WriteElementString("DiscountPercentage", this.DiscountPercentage.ToString(culture));
            elementWriter.WriteElementString("DiscountName", this.DiscountName.ToString());
            elementWriter.WriteElementString("WasAltered", this.WasAltered.ToString());
            elementWriter.WriteElementString("WasDeleted", this.WasDeleted.ToString());

            elementWriter.WriteEndElement();
            elementWriter.Flush();
            elementWriter.Close();

            return xmlStringBuilder.ToString();
        }
        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="node">The node.</param>
        public void LoadSerialization(XmlNode node)
        {
            // Each element is optional. A missing one leaves the current value, which on a new
            // object is the constructor default or false for the two flags.
            var format = CultureInfo.InvariantCulture;
            XmlNode selectedNode = null;
            selectedNode = node.SelectSingleNode("DiscountID");
            // The Guid constructor throws on malformed text.
            if (selectedNode != null) { this.DiscountID = new Guid(selectedNode.InnerText); }
            selectedNode = node.SelectSingleNode("DiscountPercentage");
            // Convert.ToDecimal throws on text that is not a number, rather than skipping it.
            if (selectedNode != null) { this.DiscountPercentage = Convert.ToDecimal(selectedNode.InnerText, format); }
            selectedNode = node.SelectSingleNode("DiscountName");
            if (selectedNode != null) { this.DiscountName = selectedNode.InnerText; }
            selectedNode = node.SelectSingleNode("WasAltered");
            // Convert.ToBoolean accepts "True" and "False" in any letter case.
            if (selectedNode != null) { this.WasAltered = Convert.ToBoolean(selectedNode.InnerText); }
            selectedNode = node.SelectSingleNode("WasDeleted");
            if (selectedNode != null) { this.WasDeleted = Convert.ToBoolean(selectedNode.InnerText); }
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="serialization">The serialization.</param>
        public void LoadSerialization(String serialization)
        {
            // Parses the text and delegates to the node overload. Empty or malformed text makes
            // LoadXml throw.
            var xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(serialization);
            LoadSerialization(xmlDocument.DocumentElement);
        }

        #endregion Xml Serialization Methods

        #region Binary Serialization Methods

        
        /// <summary>
        /// The binary order is ID, name, percentage, altered, deleted. This differs from the XML
        /// order, and LoadBinarySerialization must read the values in this exact sequence.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer,
            bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.Write(this.DiscountID);
            writer.Write(this.DiscountName);
            writer.WriteOptimized(this.DiscountPercentage);
            writer.Write(this.WasAltered);
            writer.Write(this.WasDeleted);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            int iVersionNumber = reader.ReadOptimizedInt16();

            // A stored version that differs from the constant stops the load before any field is
            // read.
            if (iVersionNumber != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            this.DiscountID = reader.ReadGuid();
            this.DiscountName = reader.ReadString();
            this.DiscountPercentage = reader.ReadOptimizedDecimal();
            this.WasAltered = reader.ReadBoolean();
            this.WasDeleted = reader.ReadBoolean();
            
            // The reader is closed only for a standalone load. A parent that is loading keeps it
            // open to read the data that follows.
            if (!CalledFromParent)
            {
                reader.Close();
            }

        }

        #endregion

        #endregion
    }
}
