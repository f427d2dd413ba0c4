/*
 * Holds one payment term (code, description, due and discount rules, prepaid and standard flags)
 * and converts it to and from two formats: an XML element and the binary stream of the
 * WELLERIABinarySerialization base class. The XML path writes every property unconditionally and
 * the loader reads every one back, so the two methods must keep the same element names. The binary
 * path writes a version number followed by the fields in fixed order, and the loader reads them in
 * that same order after checking the version.
 */
using System;
using System.IO;
using System.Text;
using System.Globalization;
using System.Xml;

using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary {
    public class DealerCustomerPaymentTerm : WELLERIABinarySerialization
    {
        private int m_iPaymentTermsID;
        private string m_sPaymentTermCode;
        private string m_sPaymentTermDesc;
        private bool m_bStdFlag;
        /// <summary>
        /// DueType, DiscountType and DiscountAmtType are stored as their integer values in both
        /// formats, so renumbering an enum member changes how existing data loads.
        /// </summary>
        private DueTypes m_eDueType;
        private string m_sDueValue;
        private DiscountTypes m_eDiscountType;
        private string m_sDiscountValue;
        private DiscountAmountTypes m_eDiscountAmtType;
        private double m_dDiscountAmtValue;
        private bool m_bPrePaid;

        /// <summary>
        /// Version stamp written first in the binary form; loading data with any other number
        /// throws, so change it together with the field order below.
        /// </summary>
        private short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Starts with no due or discount rule and a percent-based discount amount; the remaining
        /// fields keep their type defaults (0, false, null).
        /// </summary>
        public DealerCustomerPaymentTerm()
        {
            this.m_eDueType = DueTypes.None;
            this.m_eDiscountType = DiscountTypes.None;
            this.m_eDiscountAmtType = DiscountAmountTypes.Percent;
        }

        public int PaymentTermsID
        {
            get { return m_iPaymentTermsID; }
            set { m_iPaymentTermsID = value; }
        }

        public string PaymentTermCode
        {
            get { return m_sPaymentTermCode; }
            set { m_sPaymentTermCode = value; }
        }

        public string PaymentTermDesc
        {
            get { return m_sPaymentTermDesc; }
            set { m_sPaymentTermDesc = value; }
        }

        public bool StdFlag
        {
            get { return m_bStdFlag; }
            set { m_bStdFlag = value; }
        }

        public DueTypes DueType
        {
            get { return m_eDueType; }
            set { m_eDueType = value; }
        }

        public string DueValue
        {
            get { return m_sDueValue; }
            set { m_sDueValue = value; }
        }

        public DiscountTypes DiscountType
        {
            get { return m_eDiscountType; }
            set { m_eDiscountType = value; }
        }

        public string DiscountValue
        {
            get { return m_sDiscountValue; }
            set { m_sDiscountValue = value; }
        }

        public DiscountAmountTypes DiscountAmtType
        {
            get { return m_eDiscountAmtType; }
            set { m_eDiscountAmtType = value; }
        }

        public double DiscountAmtValue
        {
            get { return m_dDiscountAmtValue; }
            set { m_dDiscountAmtValue = value; }
        }

        public bool PrePaid
        {
            get { return m_bPrePaid; }
            set { m_bPrePaid = value; }
        }


        /// <summary>
        /// Writes each property as a child element in alphabetical order, enums as integers and
        /// DiscountAmtValue with the invariant culture, so 2.5 becomes "2.5" with a period whatever
        /// the machine's culture. No CultureInfo attribute is written, so the loader reads this
        /// output back with the invariant culture.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder xmlBuilder = new StringBuilder();
            XmlWriter xml = XmlWriter.Create(xmlBuilder, XmlSettingHelper.GetSettings());
            xml.WriteStartElement("DealerCustomerPaymentTerm");

            xml.WriteStartElement("DiscountAmtType");
            xml.WriteString(Convert.ToInt32(this.DiscountAmtType).ToString());
            xml.WriteEndElement();

            xml.WriteStartElement("DiscountAmtValue");
            xml.WriteString(this.DiscountAmtValue.ToString(CultureInfo.InvariantCulture));
            xml.WriteEndElement();

            xml.WriteStartElement("DiscountType");
            xml.WriteString(Convert.ToInt32(this.DiscountType).ToString());
            xml.WriteEndElement();

            xml.WriteStartElement("DiscountValue");
            // XmlWriter.WriteString writes nothing for null, so a null DiscountValue, DueValue,
            // PaymentTermCode or PaymentTermDesc becomes an empty element and comes back as an
            // empty string after a round trip.
            xml.WriteString(this.DiscountValue);
            xml.WriteEndElement();

            xml.WriteStartElement("DueType");
            xml.WriteString(Convert.ToInt32(this.DueType).ToString());
            xml.WriteEndElement();

            xml.WriteStartElement("DueValue");
            xml.WriteString(this.DueValue);
            xml.WriteEndElement();

            xml.WriteStartElement("PaymentTermCode");
            xml.WriteString(this.PaymentTermCode);
            xml.WriteEndElement();

            xml.WriteStartElement("PaymentTermDesc");
            xml.WriteString(this.PaymentTermDesc);
            xml.WriteEndElement();

            xml.WriteStartElement("PaymentTermsID");
            xml.WriteString(this.PaymentTermsID.ToString());
            xml.WriteEndElement();

            xml.WriteStartElement("PrePaid");
            // bool.ToString yields "True" or "False", which bool.Parse in the loader accepts.
            xml.WriteString(this.PrePaid.ToString());
            xml.WriteEndElement();

            xml.WriteStartElement("StdFlag");
            xml.WriteString(this.StdFlag.ToString());
            xml.WriteEndElement();

            xml.WriteEndElement();
            xml.Flush();
            xml.Close();
            return xmlBuilder.ToString();
        }

        /// <summary>
        /// Uses a string containing valid xml to reset the values of the properties of this instance.
        /// </summary>
        /// <param name="serialization">Xml string containing the serialization to use.</param>
        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDrawing = new XmlDocument();
            xmlDrawing.LoadXml(serialization);
            this.LoadSerialization((XmlNode)xmlDrawing.DocumentElement);
        }

        /// <summary>
        /// Uses an XmlNode to reset the values of the properties of this
        /// instance to the values contained within the node.
        /// </summary>
        /// <param name="node">XmlNode containing the serialization to use.</param>
        public void LoadSerialization(XmlNode node)
        {
            // Numbers default to the invariant culture, matching what GetSerialization writes; a
            // CultureInfo attribute on the node overrides that for DiscountAmtValue only.
            IFormatProvider culture = CultureInfo.InvariantCulture;

            if (node.Attributes != null)
            {
                XmlNode currentXmlNode = node.Attributes.GetNamedItem("CultureInfo");
                // The attribute value is a culture name, and an unknown name throws; the second
                // argument lets the current user's customized settings apply when that name
                // matches the user's culture.
                if (currentXmlNode != null)
                    culture = new CultureInfo(currentXmlNode.Value, true);
            }

            XmlNode currentNode;

            // Every element is required: a missing one makes SelectSingleNode return null and the
            // following InnerText access throws, and text that is not numeric or boolean makes the
            // Parse call throw, leaving earlier properties already overwritten.
            currentNode = node.SelectSingleNode("DiscountAmtType");
            // The integer is cast straight to the enum, so a number with no matching member is
            // accepted as is.
            this.DiscountAmtType = (DiscountAmountTypes)int.Parse(currentNode.InnerText);
            currentNode = node.SelectSingleNode("DiscountAmtValue");
            this.DiscountAmtValue = double.Parse(currentNode.InnerText, culture);
            currentNode = node.SelectSingleNode("DiscountType");
            this.DiscountType = (DiscountTypes)int.Parse(currentNode.InnerText);
            currentNode = node.SelectSingleNode("DiscountValue");
            this.DiscountValue = currentNode.InnerText;
            currentNode = node.SelectSingleNode("DueType");
            this.DueType = (DueTypes)int.Parse(currentNode.InnerText);
            currentNode = node.SelectSingleNode("DueValue");
            this.DueValue = currentNode.InnerText;
            currentNode = node.SelectSingleNode("PaymentTermCode");
            this.PaymentTermCode = currentNode.InnerText;
            currentNode = node.SelectSingleNode("PaymentTermDesc");
            this.PaymentTermDesc = currentNode.InnerText;
            currentNode = node.SelectSingleNode("PaymentTermsID");
            this.PaymentTermsID = int.Parse(currentNode.InnerText);
            currentNode = node.SelectSingleNode("PrePaid");
            this.PrePaid = bool.Parse(currentNode.InnerText);
            currentNode = node.SelectSingleNode("StdFlag");
            this.StdFlag = bool.Parse(currentNode.InnerText);
        }
        /// <summary>
        /// Implementation of base abstract method to produce an array of
        /// binary bytes serializing the properties of this object instance.
        /// </summary>
        /// <param name="writer">SerializationWriter instance to use</param>
        /// <param name="CalledFromParent">Indicates if this is a partial or complete serialization</param>
        /// <returns>Array of byte containing the serialization</returns>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Field order here is the stream format: LoadBinarySerialization reads the same eleven
            // values in the same order, so any change must be made in both methods and the version
            // raised.
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.Write(this.m_iPaymentTermsID);
            writer.Write(this.m_sPaymentTermCode);
            writer.Write(this.m_sPaymentTermDesc);
            writer.Write(this.m_bStdFlag);
            // Enums go out as Int32 and are cast back on load.
            writer.Write(Convert.ToInt32(this.m_eDueType));
            writer.Write(this.m_sDueValue);
            writer.Write(Convert.ToInt32(this.m_eDiscountType));
            writer.Write(this.m_sDiscountValue);
            writer.Write(Convert.ToInt32(this.m_eDiscountAmtType));
            writer.Write(this.m_dDiscountAmtValue);
            writer.Write(this.m_bPrePaid);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Implemention of base abstract method to load the properties of this
        /// object instance with values from the provided reader.
        /// </summary>
        /// <param name="reader">SerializationReader instance to use.</param>
        /// <param name="CalledFromParent">Indicates if this is a partial or complete serialization</param>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // Rejects data whose leading version differs from this class's before any field is
            // touched.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            this.m_iPaymentTermsID = reader.ReadInt32();
            this.m_sPaymentTermCode = reader.ReadString();
            this.m_sPaymentTermDesc = reader.ReadString();
            this.m_bStdFlag = reader.ReadBoolean();
            this.m_eDueType = (DueTypes)reader.ReadInt32();
            this.m_sDueValue = reader.ReadString();
            this.m_eDiscountType = (DiscountTypes)reader.ReadInt32();
            this.m_sDiscountValue = reader.ReadString();
            this.m_eDiscountAmtType = (DiscountAmountTypes)reader.ReadInt32();
            this.m_dDiscountAmtValue = reader.ReadDouble();
            this.m_bPrePaid = reader.ReadBoolean();

            // When this object is read as part of a parent's stream, the reader stays open for the
            // parent's remaining fields; a standalone read closes it here.
            if (!CalledFromParent) reader.Close();
        }
    }
}
