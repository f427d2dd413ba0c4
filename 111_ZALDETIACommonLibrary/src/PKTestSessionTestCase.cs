/*
 * Holds the prices recorded for one test case in one test session, Price, CustomerListPrice and
 * DealerPrice, each with a ...2 variant, and moves them through two formats. GetSerialization and
 * LoadSerialization handle an XML element named by SerializationName with one child per property.
 * The binary overrides follow WELLERIABinarySerialization. The XML loader matches children by
 * name, so their order does not matter; the binary reader depends on the exact write order.
 */
using System;

using System.Text;
using System.IO;
using WeltaRia.WebCommon;
using System.Xml;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// PKTestSessionTestCase is a class used for passing PKTestSessionTestCase information to SavePKTestSessionTestCases() method in PKTestingManager.
    /// </summary>
    public class PKTestSessionTestCase : WELLERIABinarySerialization
    {
        public const string SerializationName = "PKTestSessionTestCase";
        public const int SerializationVersion = 1;

        private const Int16 m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Used where an empty instance is filled afterwards by a loader, as
        /// SavePKTestSessionTestCaseInputParam does.
        /// </summary>
        public PKTestSessionTestCase()
        {

        }

        /// <summary>
        /// Note the argument order: the three first-variant prices come before the three
        /// second-variant ones, not paired by kind.
        /// </summary>
        public PKTestSessionTestCase(int pkTestSessionID, int pkTestCaseID, double price, double customerListPrice, double dealerPrice,
            double price2, double customerListPrice2, double dealerPrice2)
        {
            this.PKTestSessionID = pkTestSessionID;
            this.PKTestCaseID = pkTestCaseID;
            this.Price = price;
            this.CustomerListPrice = customerListPrice;
            this.DealerPrice = dealerPrice;

            this.Price2 = price2;
            this.CustomerListPrice2 = customerListPrice2;
            this.DealerPrice2 = dealerPrice2;
        }


        public int PKTestSessionID { get; set; }

        public int PKTestCaseID { get; set; }

        public double Price { get; set; }

        public double Price2 { get; set; }

        public double CustomerListPrice { get; set; }

        public double CustomerListPrice2 { get; set; }

        public double DealerPrice { get; set; }

        public double DealerPrice2 { get; set; }

        public string GetSerialization()
        {
            System.Xml.XmlWriterSettings windowSettings = XmlSettingHelper.GetSettings();
            StringBuilder sb = new StringBuilder();
            // Writing into a StringBuilder keeps the XML in memory; the using block disposes the
            // writer, which flushes pending output, so sb is read only after the block ends.
            using (XmlWriter textWriter = XmlWriter.Create(sb, windowSettings))
            {
                // Prices use the invariant culture, so 1234.5 is always written as "1234.5" and
                // never with a comma, whatever the thread culture; the two IDs use plain
                // ToString().
                IFormatProvider iFormatProvider = System.Globalization.CultureInfo.InvariantCulture;
                textWriter.WriteStartElement(SerializationName);

                textWriter.WriteStartElement("PKTestSessionID");
                textWriter.WriteString(PKTestSessionID.ToString());
                textWriter.WriteEndElement();

                textWriter.WriteStartElement("PKTestCaseID");
                textWriter.WriteString(PKTestCaseID.ToString());
                textWriter.WriteEndElement();

                textWriter.WriteStartElement("Price");
                textWriter.WriteString(Price.ToString(iFormatProvider));
                textWriter.WriteEndElement();

                textWriter.WriteStartElement("Price2");
                textWriter.WriteString(Price2.ToString(iFormatProvider));
                textWriter.WriteEndElement();

                textWriter.WriteStartElement("CustomerListPrice");
                textWriter.WriteString(CustomerListPrice.ToString(iFormatProvider));
                textWriter.WriteEndElement();

                textWriter.WriteStartElement("CustomerListPrice2");
                textWriter.WriteString(CustomerListPrice2.ToString(iFormatProvider));
                textWriter.WriteEndElement();

                textWriter.WriteStartElement("DealerPrice");
                textWriter.WriteString(DealerPrice.ToString(iFormatProvider));
                textWriter.WriteEndElement();

                textWriter.WriteStartElement("DealerPrice2");
                textWriter.WriteString(DealerPrice2.ToString(iFormatProvider));
                textWriter.WriteEndElement();

                textWriter.WriteEndElement();
            }
            return sb.ToString();
        }

        public void LoadSerialization(string xml)
        {
            // Null or empty input leaves all properties unchanged; text that is not well-formed
            // XML makes LoadXml throw.
            if (String.IsNullOrEmpty(xml))
                return;

            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.LoadXml(xml);

            LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            // A null node is ignored like empty text, so the object keeps its current values.
            if (rootNode  == null) return;
            IFormatProvider iFormatProvider = System.Globalization.CultureInfo.InvariantCulture;
            int tryParseValue;

            foreach (XmlNode childNode in rootNode.ChildNodes)
            {
                // Whitespace, comments and other non-element children are skipped; unknown element
                // names fall through the switch and are ignored too.
                if (childNode.NodeType != XmlNodeType.Element)
                    continue;
                switch (childNode.Name)
                {
                    case "PKTestSessionID":
                        // This continue moves to the next child node, so an ID that is not a valid
                        // integer, such as "abc", leaves the previous ID in place instead of
                        // failing.
                        if (!int.TryParse(childNode.InnerText, out tryParseValue))
                            continue;
                        this.PKTestSessionID = tryParseValue;
                        break;

                    case "PKTestCaseID":
                        if (!int.TryParse(childNode.InnerText, out tryParseValue))
                            continue;
                        this.PKTestCaseID = tryParseValue;
                        break;

                    case "Price":
                        // Unlike the IDs, prices are not checked first. Text that is not a number
                        // under the invariant culture, including an empty element, throws
                        // FormatException and stops the load with earlier fields already set.
                        this.Price = Convert.ToDouble(childNode.InnerText, iFormatProvider);
                        break;

                    case "Price2":
                        this.Price2 = Convert.ToDouble(childNode.InnerText, iFormatProvider);
                        break;

                    case "CustomerListPrice":
                        this.CustomerListPrice = Convert.ToDouble(childNode.InnerText, iFormatProvider);
                        break;

                    case "CustomerListPrice2":
                        this.CustomerListPrice2 = Convert.ToDouble(childNode.InnerText, iFormatProvider);
                        break;

                    case "DealerPrice":
                        this.DealerPrice = Convert.ToDouble(childNode.InnerText, iFormatProvider);
                        break;

                    case "DealerPrice2":
                        this.DealerPrice2 = Convert.ToDouble(childNode.InnerText, iFormatProvider);
                        break;
                }

            }
        }

        /// <summary>
        /// Writes the version, the IDs, then Price, CustomerListPrice and DealerPrice, and only
        /// then the three second variants. This differs from the XML order, and
        /// LoadBinarySerialization must read exactly this sequence.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(this.PKTestSessionID);
            writer.WriteOptimized(this.PKTestCaseID);
            writer.Write(this.Price);
            writer.Write(this.CustomerListPrice);
            writer.Write(this.DealerPrice);

            writer.Write(this.Price2);
            writer.Write(this.CustomerListPrice2);
            writer.Write(this.DealerPrice2);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // A stored version other than 1 throws before any property is changed.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            this.PKTestSessionID = reader.ReadOptimizedInt32();
            this.PKTestCaseID = reader.ReadOptimizedInt32();
            this.Price = reader.ReadDouble();
            this.CustomerListPrice = reader.ReadDouble();
            this.DealerPrice = reader.ReadDouble();

            this.Price2 = reader.ReadDouble();
            this.CustomerListPrice2 = reader.ReadDouble();
            this.DealerPrice2 = reader.ReadDouble();

            // The reader is closed only when this object is loaded on its own, not as part of a
            // parent object.
            if (!CalledFromParent)
                reader.Close();
        }
    }
}
