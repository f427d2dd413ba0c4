using System;
using System.Text;
using System.Xml;
using System.IO;
using System.Globalization;
using System.Collections.Generic;


namespace ZALDETIA.CommonLibrary
{

    /// <summary>
    /// This class contains a list of dealer call back info.
    /// </summary>
    public class DealerCallBackDataList : List<DealerCallBackData>
    {
        /// <summary>
        /// This is the list's own header data. The XML carries it as CompanyName and CreateDate.
        /// </summary>
        private string m_sDealerName;
        private DateTime m_dCreateDate;

        /// <summary>
        /// Gets or sets the Dealer Name.
        /// </summary>
        public string DealerName
        {
            get { return m_sDealerName; }
            set { m_sDealerName = value; }
        }

        /// <summary>
        /// Gets or sets the XML create date
        /// </summary>
        public DateTime CreateDate
        {
            get { return m_dCreateDate; }
            set { m_dCreateDate = value; }
        }

        /// <summary>
        /// Gets the XML serialization of the object.
        /// </summary>
        /// <returns>The XML serialization of the object.</returns>
        public string GetSerialization()
        {
            IFormatProvider culture = CultureInfo.InvariantCulture;
            StringBuilder xmlBuilder = new StringBuilder();
            XmlWriter xml = XmlWriter.Create(xmlBuilder, XmlSettingHelper.GetSettings());

            xml.WriteStartElement("DealerCallBackDataList");

            xml.WriteStartElement("CompanyName");
            xml.WriteString(this.DealerName);
            xml.WriteEndElement();

            xml.WriteStartElement("CreateDate");
            // CreateDate is always written, so a default instance writes 0001-01-01 00:00:00.
            xml.WriteString(this.CreateDate.ToString("yyyy-MM-dd HH:mm:ss", culture));
            xml.WriteEndElement();

            // An empty list writes no DealerVendorData element, and loading then adds no items.
            if (this.Count > 0)
            {
                xml.WriteStartElement("DealerVendorData");
                foreach (DealerCallBackData dealerCBData in this)
                {
                    // WriteRaw adds each item's XML unchecked. That XML must be a single
                    // well-formed element.
                    xml.WriteRaw(dealerCBData.GetSerialization());
                }
                xml.WriteEndElement();
            }

            xml.WriteEndElement();
            xml.Flush();
            xml.Close();
            return xmlBuilder.ToString();
        }
        /// <summary>
        /// Uses a string containing XML to reset the values of the properties of
        /// this instance.
        /// </summary>
        /// <param name="sXML">XMl of the dealer call back info.</param>
        public void LoadSerialization(string sXML)
        {
            IFormatProvider culture = CultureInfo.InvariantCulture;
            XmlDocument xmlDoc = new XmlDocument();
            // Items are appended to the existing contents, so loading twice into the same list
            // duplicates them.
            xmlDoc.LoadXml(sXML);

            XmlElement rootNode = xmlDoc.DocumentElement;

            XmlNode currentNode = rootNode.SelectSingleNode("CompanyName");
            if (currentNode != null)
            {
                this.DealerName = currentNode.InnerText;
            }

            currentNode = rootNode.SelectSingleNode("CreateDate");
            if (currentNode != null)
            {
                this.CreateDate = DateTime.ParseExact(currentNode.InnerText, "yyyy-MM-dd HH:mm:ss", culture);
            }

            currentNode = rootNode.SelectSingleNode("DealerVendorData");
            if (currentNode != null)
            {
                // Every child node becomes an item, including comments or whitespace nodes if any
                // are present.
                foreach (XmlNode dealerNode in currentNode.ChildNodes)
                {
                    DealerCallBackData dealerCBData = new DealerCallBackData();
                    dealerCBData.LoadSerialization(dealerNode);
                    this.Add(dealerCBData);
                }
            }
        }
    }

}
