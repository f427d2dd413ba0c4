/*
 * Holds the discounts for a TwoStepCompanyData. Its XML form is a TwoStepCompanyDiscountList
 * element wrapping each discount's XML; loading turns each child element back into a discount. For
 * the binary form, it gives its base list class the element type and the version number.
 */
using System;
using System.Linq;
using System.Text;
using System.Xml;
using CultureInfo = System.Globalization.CultureInfo;

namespace WeltaRia.WebCommon
{
    public class TwoStepCompanyDiscountList : WELLERIAWebServicesCommonBinarySerializationList<TwoStepCompanyDiscount>
    {
        #region Constructors
        #endregion
        #region Static Fields
        /// <summary>
        /// The base list class receives this through the BinarySerializeVersion override.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        #endregion

        #region Methods
        #region Xml Serialization Methods
        /// <summary>
        /// Serializes the whole class (that inherits from this) to an XML string
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder xmlStringBuilder = new StringBuilder();
            IFormatProvider culture = CultureInfo.InvariantCulture;

            XmlWriterSettings info = new XmlWriterSettings() { Indent = true, OmitXmlDeclaration = true };
            XmlWriter elementWriter = XmlWriter.Create(xmlStringBuilder, info);

            // TwoStepCompanyData.LoadSerialization finds the discounts by this element name, so
            // renaming it would make that loader skip them.
            elementWriter.WriteStartElement("TwoStepCompanyDiscountList");
            #region Write discount data
            foreach (TwoStepCompanyDiscount disount in this)
            {
                // Each discount's XML is inserted raw, in list order.
                elementWriter.WriteRaw(disount.GetSerialization());
            }
            #endregion
            elementWriter.WriteEndElement();
            elementWriter.Flush();
            elementWriter.Close();

            return xmlStringBuilder.ToString();
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="serialization">The serialization.</param>
        public void LoadSerialization(String serialization)
        {
            // Null or empty text leaves the list unchanged instead of making LoadXml throw.
            if (!String.IsNullOrEmpty(serialization))
            {
                XmlDocument xmlDocument = new XmlDocument();
                xmlDocument.LoadXml(serialization);
                LoadSerialization(xmlDocument.DocumentElement);
            }
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="node">The node.</param>
        public void LoadSerialization(XmlNode node)
        {
            // Every child node becomes a discount and is appended without clearing the list, so a
            // node with three children adds three entries to whatever is already there.
            foreach (XmlNode child in node.ChildNodes)
            {
                TwoStepCompanyDiscount discount = new TwoStepCompanyDiscount();
                discount.LoadSerialization(child);
                this.Add(discount);
            }
        }
        #endregion
        #endregion

        #region Properties
        /// <summary>
        /// the type definition of this class
        /// </summary>
        protected override Type ChildObjectType
        {
            get
            {
                // This tells the base list class which element type to create.
                return typeof(TwoStepCompanyDiscount);
            }
        }

        /// <summary>
        /// protect access to the serialization version
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get 
            { 
                return m_iBinarySerializeVersion; 
            }
        }

        #endregion
    }
}
