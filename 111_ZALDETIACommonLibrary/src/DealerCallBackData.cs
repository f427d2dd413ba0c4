using System.Text;
using System.Xml;
using System.IO;

using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Per-vendor call-back statistics, with XML only. Zero-valued counts are left out when
    /// writing.
    /// </summary>
    public class DealerCallBackData
    {
        private int m_iDealerVendorID;
        private string m_sDealerVendorName;
        private int m_iNumQuotes;
        private int m_iNumOrders;
        private int m_iNumYesClicks;
        private int m_iNumNoClicks;

        /// <summary>
        /// Gets or sets the dealer vendor ID
        /// </summary>
        public int DealerVendorID
        {
            get { return m_iDealerVendorID; }
            set { m_iDealerVendorID = value; }
        }

        /// <summary>
        /// Gets or sets the dealer vendor name
        /// </summary>
        public string DealerVendorName
        {
            get { return m_sDealerVendorName; }
            set { m_sDealerVendorName = value; }
        }

        /// <summary>
        /// Gets or sets the NumQuotes
        /// </summary>
        public int NumQuotes
        {
            get { return m_iNumQuotes; }
            set { m_iNumQuotes = value; }
        }

        /// <summary>
        /// Gets or sets the NumOrders
        /// </summary>
        public int NumOrders
        {
            get { return m_iNumOrders; }
            set { m_iNumOrders = value; }
        }

        /// <summary>
        /// Gets or sets the NumYesClicks
        /// </summary>
        public int NumYesClicks
        {
            get { return m_iNumYesClicks; }
            set{ m_iNumYesClicks = value;}
        }

        /// <summary>
        /// Gets or sets the NumNoClicks
        /// </summary>
        public int NumNoClicks
        {
            get { return m_iNumNoClicks; }
            set { m_iNumNoClicks = value; }
        }

         /// <summary>
        /// Gets the xml serialization
        /// </summary>
        /// <returns>XML serialization</returns>
        public string GetSerialization()
        {
            StringBuilder xmlBuilder = new StringBuilder();
            XmlWriter xml = XmlWriter.Create(xmlBuilder, XmlSettingHelper.GetSettings());

            xml.WriteStartElement("DealerCallBackData");

            if (this.DealerVendorID != 0)
            {
                xml.WriteStartElement("DealerVendorID");
                xml.WriteString(this.DealerVendorID.ToString());
                xml.WriteEndElement();
            }
            // A null name is not equal to string.Empty, so it passes this check. WriteString then
            // writes an empty element, which loads back as an empty string, not null.
            if (this.DealerVendorName != string.Empty)
            {
                xml.WriteStartElement("DealerVendorName");
                xml.WriteString(this.DealerVendorName);
                xml.WriteEndElement();
            }
            if (this.NumQuotes != 0)
            {
                xml.WriteStartElement("NumQuotes");
                xml.WriteString(this.NumQuotes.ToString());
                xml.WriteEndElement();
            }
            if (this.NumOrders != 0)
            {
                xml.WriteStartElement("NumOrders");
                xml.WriteString(this.NumOrders.ToString());
                xml.WriteEndElement();
            }
            if (this.NumYesClicks != 0)
            {
                xml.WriteStartElement("NumYesClicks");
                xml.WriteString(this.NumYesClicks.ToString());
                xml.WriteEndElement();
            }
            if (this.NumNoClicks != 0)
            {
                xml.WriteStartElement("NumNoClicks");
                xml.WriteString(this.NumNoClicks.ToString());
                xml.WriteEndElement();
            }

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
            XmlNode currentNode;

            currentNode = node.SelectSingleNode("DealerVendorID");
            if (currentNode != null)
            {
                // An unparsable value sets the field to 0, because TryParse assigns its out
                // argument on failure.
                int.TryParse(currentNode.InnerText, out this.m_iDealerVendorID);
            }
            currentNode = node.SelectSingleNode("DealerVendorName");
            if (currentNode != null)
            {
                // An empty element loads as an empty string. An absent element keeps the current
                // value.
                this.m_sDealerVendorName = currentNode.InnerText;
            }
            currentNode = node.SelectSingleNode("NumQuotes");
            if (currentNode != null)
            {
                int.TryParse(currentNode.InnerText, out this.m_iNumQuotes);
            }
            currentNode = node.SelectSingleNode("NumOrders");
            if (currentNode != null)
            {
                int.TryParse(currentNode.InnerText, out this.m_iNumOrders);
            }
            currentNode = node.SelectSingleNode("NumYesClicks");
            if (currentNode != null)
            {
                int.TryParse(currentNode.InnerText, out this.m_iNumYesClicks);
            }
            currentNode = node.SelectSingleNode("NumNoClicks");
            if (currentNode != null)
            {
                int.TryParse(currentNode.InnerText, out this.m_iNumNoClicks);
            }
        }

    }
}
