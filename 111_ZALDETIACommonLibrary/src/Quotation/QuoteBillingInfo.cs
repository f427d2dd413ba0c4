/*
 * Extends the address record with three free-form custom fields, instructions, an integration
 * identifier and an override flag, and carries them through the same copy, XML and binary paths as
 * the base. Its XML nests the full base output inside an AddressInfo child of a QuoteBillingInfo
 * element, and loading hands that child back to the base. Its binary form writes its own version,
 * then the base's version and fields, then its six extra values, and the reader follows the same
 * order.
 */
using System;

namespace ZALDETIA.CommonLibrary.Quotation
{
    ///<summary> 
    ///The QuoteBillingInfo class is a functional class that inherits from 
    ///the AddressInfo class.  The QuoteBillingInfo class's primarily service
    ///is to hold quote billing information. While the AddressInfo class
    ///contains basic address information. 
    ///</summary>
    public class QuoteBillingInfo : AddressInfo
    {
        /// <summary>
        /// This is separate from the base version. Each class level checks its own number, so
        /// either can be raised on its own.
        /// </summary>
        const short m_iBinarySerializeVersion = 1;
        public QuoteBillingInfo()
        {
            // These assignments repeat the field initializers. The override flag stays at its
            // default of false.
            m_sCustomField1 = string.Empty;
            m_sCustomField2 = string.Empty;
            m_sCustomField3 = string.Empty;
            m_sInstructions = string.Empty;
            m_sIntegrationID = string.Empty;
        }
        #region Atttributes

        private string m_sIntegrationID = string.Empty;
        public string IntegrationID
        {
            get { return m_sIntegrationID; }
            set { m_sIntegrationID = value; }
        }

        private string m_sCustomField1 = string.Empty;
        public string CustomField1
        {
            get { return m_sCustomField1; }
            set { m_sCustomField1 = value; }
        }
        private string m_sCustomField2 = string.Empty;
        public string CustomField2
        {
            get { return m_sCustomField2; }
            set { m_sCustomField2 = value; }
        }
        private string m_sCustomField3 = string.Empty;
        public string CustomField3
        {
            get { return m_sCustomField3; }
            set { m_sCustomField3 = value; }
        }
        private string m_sInstructions = string.Empty;
        /// <summary>
        /// This is a Billing Specific Property that is BillingInstructions.
        /// </summary>
        public string Instructions
        {
            get { return m_sInstructions; }
            set { m_sInstructions = value; }
        }
        private bool m_AddressOverride;
        /// <summary>
        /// This is a Billing Specific Property that is AddressOverride.
        /// </summary>
        public bool AddressOverride
        {
            get { return m_AddressOverride; }
            set { m_AddressOverride = value; }
        }
        #endregion

        #region Methods
        /// <summary>
        /// The public Clone method creates a QuoteBillingInfo that is a copy of this QuoteBillingInfo class.
        /// </summary>
        /// <returns>The copy of this QuoteBillingInfo.</returns>
        public QuoteBillingInfo Clone()
        {
            // The base CopyTo fills the address fields on a new QuoteBillingInfo and returns that
            // same object, so the cast cannot fail; the six billing fields are then copied. This
            // method hides AddressInfo.Clone rather than overriding it, so a call made through an
            // AddressInfo reference returns a plain AddressInfo.
            QuoteBillingInfo clone = (QuoteBillingInfo)base.CopyTo(new QuoteBillingInfo());
            clone.CustomField1 = this.CustomField1;
            clone.CustomField2 = this.CustomField2;
            clone.CustomField3 = this.CustomField3;
            clone.Instructions = this.Instructions;
            clone.IntegrationID = this.IntegrationID;
            clone.AddressOverride = this.AddressOverride;
            return clone;
        }

        /// <summary>
        /// This property HasBillingInfo checks fields in the QuoteBillingInfo and determines whether it 
        /// contains information related to Billing.
        /// </summary>
        public bool HasBillingInfo
        {
            get
            {
                // Any non-empty custom field, instructions or address field makes this true.
                // IntegrationID and AddressOverride are not checked, so a record holding only
                // those returns false.
                if (!string.IsNullOrEmpty(this.CustomField1)) return true;
                if (!string.IsNullOrEmpty(this.CustomField2)) return true;
                if (!string.IsNullOrEmpty(this.CustomField3)) return true;
                if (!string.IsNullOrEmpty(this.Instructions)) return true;
                if (this.HasAddressInfo) return true; //Uses the HasAddressInfo property of AddressInfo to check the address info.
                return false;
            }
        }
        #endregion

        #region Serialization
        public override string GetSerialization()
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder("");
            System.Xml.XmlWriterSettings xs = XmlSettingHelper.GetSettings();
            System.Xml.XmlWriter writer = System.Xml.XmlWriter.Create(sb, xs);

            QuoteBillingInfo def = new QuoteBillingInfo();
            // The QuoteBillingInfo element is always written, and base.GetSerialization(true)
            // always adds an AddressInfo child, empty when all address fields are at default. The
            // loader can therefore always find that child in output produced here.
            writer.WriteStartElement("QuoteBillingInfo");

            // WriteRaw inserts the base text without escaping, so the base's elements stay as
            // markup rather than becoming text content.
            writer.WriteRaw(base.GetSerialization(true));

            if (def.CustomField1 != CustomField1)
            {
                writer.WriteStartElement("CustomField1");
                writer.WriteString(CustomField1);
                writer.WriteEndElement();
            }

            if (def.CustomField2 != CustomField2)
            {
                writer.WriteStartElement("CustomField2");
                writer.WriteString(CustomField2);
                writer.WriteEndElement();
            }

            if (def.CustomField3 != CustomField3)
            {
                writer.WriteStartElement("CustomField3");
                writer.WriteString(CustomField3);
                writer.WriteEndElement();
            }

            if (def.Instructions != Instructions)
            {
                writer.WriteStartElement("Instructions");
                writer.WriteString(Instructions);
                writer.WriteEndElement();
            }

            if (def.IntegrationID != IntegrationID)
            {
                writer.WriteStartElement("IntegrationID");
                writer.WriteString(IntegrationID);
                writer.WriteEndElement();
            }

            // The flag is written as the bool's text, "True", and only when it differs from the
            // default false.
            if (def.AddressOverride != AddressOverride)
            {
                writer.WriteStartElement("AddressOverride");
                writer.WriteString(AddressOverride.ToString());
                writer.WriteEndElement();
            }


            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }
        public override void LoadSerialization(String Serialization)
        {
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();

            doc.LoadXml(Serialization);
            LoadSerialization(doc.DocumentElement);

        }

        public override void LoadSerialization(System.Xml.XmlNode Node)
        {
            System.Xml.XmlNode n = null;
            System.IFormatProvider culture = System.Globalization.CultureInfo.InvariantCulture;
            if (Node.Attributes != null)
            {
                n = Node.Attributes.GetNamedItem("CultureInfo");
                if (n != null)
                    culture = new System.Globalization.CultureInfo(n.Value, true);
            }

            // Address fields are read only from a direct AddressInfo child; without one, the
            // address part of this object is left unchanged. Billing fields missing from the XML
            // likewise keep their current values.
            n = Node.SelectSingleNode("AddressInfo");
            if (n != null)
            {
                base.LoadSerialization(n);
            }

            n = Node.SelectSingleNode("CustomField1");
            if (n != null)
            {
                CustomField1 = n.InnerText;
            }
            n = Node.SelectSingleNode("CustomField2");
            if (n != null)
            {
                CustomField2 = n.InnerText;
            }
            n = Node.SelectSingleNode("CustomField3");
            if (n != null)
            {
                CustomField3 = n.InnerText;
            }
            n = Node.SelectSingleNode("Instructions");
            if (n != null)
            {
                Instructions = n.InnerText;
            }
            n = Node.SelectSingleNode("IntegrationID");
            if (n != null)
            {
                IntegrationID = n.InnerText;
            }
            n = Node.SelectSingleNode("AddressOverride");
            if (n != null)
            {
                // TryParse writes straight into the backing field and sets it to false when the
                // text is not a recognised bool. Bad text therefore clears the flag instead of
                // throwing.
                Boolean.TryParse(n.InnerText, out m_AddressOverride);
            }

        }
        #endregion Serialization
        #region Binary Serialization
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            // This class's version is written before the base's version and fields, and the reader
            // checks them in the same order.
            writer.WriteOptimized(m_iBinarySerializeVersion);

            // The base writes onto the same writer with CalledFromParent true, and its returned
            // array is discarded. The billing fields follow its thirteen strings.
            base.GetBinarySerialization(writer, true);

            writer.Write(CustomField1);
            writer.Write(CustomField2);
            writer.Write(CustomField3);
            writer.Write(Instructions);
            writer.Write(IntegrationID);
            writer.Write(AddressOverride);

            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);

        }

        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            short iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion)
            {
                throw new System.Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());
            }

            // The base reads its version and thirteen strings from the shared reader without
            // closing it, leaving the position at CustomField1.
            base.LoadBinarySerialization(reader, true);

            CustomField1 = reader.ReadString();
            CustomField2 = reader.ReadString();
            CustomField3 = reader.ReadString();
            Instructions = reader.ReadString();
            IntegrationID = reader.ReadString();
            AddressOverride = reader.ReadBoolean();

            // As in the base, only the outermost call closes the reader.
            if (CalledFromParent == false)
            {
                reader.Close();
            }

        }
        #endregion Binary Serialization
    }
}
