/*
 * Carries a discount percentage for one client shipping address, together with a token and a list
 * of effective dates, and converts it to and from an XML string. GetSerialization writes the
 * scalar fields and then lets the effective-date list append its own elements inside the same
 * root. LoadSerialization reads them back by element name, so the element names on both sides must
 * stay identical.
 */
using System;
using System.Globalization;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Summary description for ClientShipAddrDiscount.
    /// </summary>
    /// 

    public class ClientShipAddrDiscount
    {
        public Guid ClientShipAddrID;
        public Guid ClientID;
        public Guid DiscountID;
        public float DiscountPercent;

        public string Token = String.Empty;

        public ClientShipAddrDiscountEffectiveDateList ClientShipAddrDiscountEffectiveDates = new ClientShipAddrDiscountEffectiveDateList();

        public string GetSerialization()
        {

            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("ClientShipAddrDiscount");

            writer.WriteStartElement("DiscountID");
            writer.WriteString(this.DiscountID.ToString());
            writer.WriteEndElement();

            // The element is named ClientShipAddressID although the field is ClientShipAddrID; the
            // loader looks up the same element name.
            writer.WriteStartElement("ClientShipAddressID");
            writer.WriteString(this.ClientShipAddrID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("DiscountPercent");
            // The invariant culture keeps a dot as the decimal separator, e.g. 12.5 is written
            // "12.5" on any machine, which matches the invariant parse on load.
            writer.WriteString(this.DiscountPercent.ToString(CultureInfo.InvariantCulture));
            writer.WriteEndElement();

            writer.WriteStartElement("ClientID");
            writer.WriteString(this.ClientID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("Token");
            writer.WriteString(this.Token.ToString());
            writer.WriteEndElement();

            // The date list writes into this writer, so its elements nest inside
            // ClientShipAddrDiscount before the root is closed.
            this.ClientShipAddrDiscountEffectiveDates.GetSerialization(writer);

            writer.WriteEndElement();	// ClientShipAddrDiscount

            writer.Flush();
            writer.Close();

            return sb.ToString();

        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);

            this.LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            // A null node leaves every field unchanged.
            if (rootNode != null)
            {
                this.ClientShipAddrID = new Guid(rootNode.SelectSingleNode("ClientShipAddressID").InnerText);
                this.DiscountID = new Guid(rootNode.SelectSingleNode("DiscountID").InnerText);
                // Parsed as a double and then narrowed to float, the type the field holds.
                this.DiscountPercent = (float)Convert.ToDouble(rootNode.SelectSingleNode("DiscountPercent").InnerText, CultureInfo.InvariantCulture);
                this.ClientID = new Guid(rootNode.SelectSingleNode("ClientID").InnerText);

                this.Token = rootNode.SelectSingleNode("Token").InnerText;

                // The date list is optional; when its element is missing, the list keeps its
                // current entries.
                if (rootNode.SelectSingleNode("ClientShipAddrDiscountEffectiveDates") != null)
                {
                    ClientShipAddrDiscountEffectiveDates.LoadSerialization(rootNode.SelectSingleNode("ClientShipAddrDiscountEffectiveDates"));
                }
            }
        }

    }
}
