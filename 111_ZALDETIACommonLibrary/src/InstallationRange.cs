/*
 * Describes one priced band: a type, a lower and an upper bound, and a dealer and a customer
 * price. The XML form always writes all five values, using invariant-culture numbers. Reading can
 * use a culture taken from an attribute on the element. A versioned binary form writes the same
 * five values in a fixed order, and the reader consumes them in that order.
 */
using System;
using System.Xml;
using System.Text;
using System.Globalization;
using WeltaRia.WebCommon;


namespace ZALDETIA.CommonLibrary
{
    public class InstallationRange : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// DealerPrice is not assigned here and keeps the decimal default of 0, so a new range has
        /// the Labor type with zero bounds and zero prices.
        /// </summary>
        public InstallationRange()
        {
            this.Type = InstallationRangeTypes.Labor;
            this.MinimumBound = 0;
            this.MaximumBound = 0;
            this.CustomerPrice = 0;
        }

        /// <summary>
        /// Copies all five values from parentRange into a separate object; parentRange must not be
        /// null.
        /// </summary>
        public InstallationRange(InstallationRange parentRange)
        {
            this.Type = parentRange.Type;
            this.MinimumBound = parentRange.MinimumBound;
            this.MaximumBound = parentRange.MaximumBound;
            this.DealerPrice = parentRange.DealerPrice;
            this.CustomerPrice = parentRange.CustomerPrice;
        }

        public InstallationRangeTypes Type { get; set; }
        public decimal MinimumBound { get; set; }
        public decimal MaximumBound { get; set; }
        public decimal DealerPrice { get; set; }
        public decimal CustomerPrice { get; set; }


        /// <summary>
        /// Every element is written even when its value is zero, and the enum is written as its
        /// integer value; a Type whose value is 2 becomes 2 in the Type element.
        /// </summary>
        public virtual string GetSerialization()
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("InstallationRange");

            IFormatProvider provider = CultureInfo.InvariantCulture;



            writer.WriteStartElement("Type");
            writer.WriteString(((int)this.Type).ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("MinimumBound");
            // InvariantCulture always uses a period as the decimal separator, so 12.5 is written
            // as 12.5 on any machine culture.
            writer.WriteString(this.MinimumBound.ToString(provider));
            writer.WriteEndElement();

            writer.WriteStartElement("MaximumBound");
            writer.WriteString(this.MaximumBound.ToString(provider));
            writer.WriteEndElement();

            writer.WriteStartElement("DealerPrice");
            writer.WriteString(this.DealerPrice.ToString(provider));
            writer.WriteEndElement();

            writer.WriteStartElement("CustomerPrice");
            writer.WriteString(this.CustomerPrice.ToString(provider));
            writer.WriteEndElement();

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        public virtual void LoadSerialization(string serialization)
        {
            XmlDocument oDocument = new XmlDocument();
            oDocument.LoadXml(serialization);
            this.LoadSerialization(oDocument.DocumentElement);
        }

        /// <summary>
        /// Reads each element that is present and leaves absent ones unchanged. Malformed numbers
        /// throw, because int.Parse, Convert.ToDecimal and decimal.Parse are used rather than
        /// TryParse.
        /// </summary>
        public virtual void LoadSerialization(XmlNode node)
        {
            IFormatProvider provider = CultureInfo.InvariantCulture;

            if (node.Attributes != null)
            {
                XmlNode x = node.Attributes.GetNamedItem("CultureInfo");

                if (x != null)
                {
                    // A CultureInfo attribute changes how the decimals are parsed; under a culture
                    // with a comma separator, 12,5 reads as 12.5. GetSerialization writes no such
                    // attribute, so its output is read with the invariant culture.
                    provider = new CultureInfo(x.Value, true);
                }
            }


            XmlNode xmlNode =node.SelectSingleNode("Type");
            if (xmlNode != null)
                this.Type = (InstallationRangeTypes)int.Parse(xmlNode.InnerText);

            xmlNode = node.SelectSingleNode("MinimumBound");
            if (xmlNode != null)
                this.MinimumBound = Convert.ToDecimal(xmlNode.InnerText, provider);

            xmlNode = node.SelectSingleNode("MaximumBound");
            if (xmlNode != null)
                this.MaximumBound = Convert.ToDecimal(xmlNode.InnerText, provider);

            xmlNode = node.SelectSingleNode("DealerPrice");
            if (xmlNode != null)
                this.DealerPrice = decimal.Parse(xmlNode.InnerText, provider);

            xmlNode = node.SelectSingleNode("CustomerPrice");
            if (xmlNode != null)
                this.CustomerPrice = decimal.Parse(xmlNode.InnerText, provider);

        }

        /// <summary>
        /// Writes the version first, then Type as an integer, then the four decimals;
        /// LoadBinarySerialization must read them in exactly this order.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.WriteOptimized(System.Convert.ToInt32(this.Type));
            writer.WriteOptimized(this.MinimumBound);
            writer.WriteOptimized(this.MaximumBound);
            writer.WriteOptimized(this.DealerPrice);
            writer.WriteOptimized(this.CustomerPrice);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short iVersion = reader.ReadOptimizedInt16();

            if (iVersion != m_iBinarySerializeVersion)
            {
                // A stream written with another version is rejected before any property changes.
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            this.Type = (InstallationRangeTypes)reader.ReadOptimizedInt32();
            this.MinimumBound = reader.ReadOptimizedDecimal();
            this.MaximumBound = reader.ReadOptimizedDecimal();
            this.DealerPrice = reader.ReadOptimizedDecimal();
            this.CustomerPrice = reader.ReadOptimizedDecimal();

            // Closes the reader only for a top-level load, leaving it open when a parent is
            // reading a larger stream.
            if (CalledFromParent == false)
            {
                reader.Close();
            }

        }


    }
}
