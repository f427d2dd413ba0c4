/*
 * Holds one client's discount percentage, a token and a list of effective dates, and converts them
 * to and from a ClientDiscount XML element. UserDiscountsList wraps many such elements under
 * ClientDiscounts and reads back each ClientDiscount child. The writer always formats the
 * percentage in the invariant culture. The loader can switch to a culture named by a CultureInfo
 * attribute on the element, so XML written elsewhere with a local decimal format can still be
 * read.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Summary description for UserDiscounts.
    /// </summary>
    /// 

    public class UserDiscounts
    {
        public Guid ClientID;
        public Guid DiscountID;
        public float DiscountPercent;

        public string Token = String.Empty;

        public ClientDiscountEffectiveDateList ClientDiscountEffectiveDates = new ClientDiscountEffectiveDateList();



        public string GetSerialization()
        {

            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            // The element name differs from the class name; UserDiscountsList selects children by
            // this same name.
            writer.WriteStartElement("ClientDiscount");

            writer.WriteStartElement("DiscountID");
            writer.WriteString(this.DiscountID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("ClientID");
            writer.WriteString(this.ClientID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("DiscountPercent");
            // Invariant format with no CultureInfo attribute, so the loader's default invariant
            // culture reads it back unchanged.
            writer.WriteString(this.DiscountPercent.ToString(CultureInfo.InvariantCulture));
            writer.WriteEndElement();

            writer.WriteStartElement("Token");
            writer.WriteString(this.Token.ToString());
            writer.WriteEndElement();


            // The date list writes its elements into this same writer, inside ClientDiscount.
            this.ClientDiscountEffectiveDates.GetSerialization(writer);

            writer.WriteEndElement();	// ClientDiscount

            writer.Flush();
            writer.Close();

            return sb.ToString();

        }

        public void LoadSerialization(string serializedData)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serializedData);
            XmlNode rootNode = doc.DocumentElement;
            this.LoadSerialization(rootNode);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            IFormatProvider culture = CultureInfo.InvariantCulture; // default culture to invariant for backwards compatibility
            if (rootNode != null)
            {
                if (rootNode.Attributes != null)
                {
                    // Optional culture attribute: e.g. CultureInfo="de-DE" makes "12,5" parse as
                    // 12.5, and without the attribute "12.5" is parsed invariantly; an unknown
                    // culture name throws from the CultureInfo constructor.
                    XmlNode cultureNode = rootNode.Attributes.GetNamedItem("CultureInfo");
                    if (cultureNode != null)
                    {
                        culture = new CultureInfo(cultureNode.Value, true);
                    }
                }
                this.ClientID = new Guid(rootNode.SelectSingleNode("ClientID").InnerText);
                this.DiscountID = new Guid(rootNode.SelectSingleNode("DiscountID").InnerText);
                this.DiscountPercent = float.Parse(rootNode.SelectSingleNode("DiscountPercent").InnerText, culture);
                this.Token = rootNode.SelectSingleNode("Token").InnerText;

                // A missing date element leaves the list with its current entries.
                if (rootNode.SelectSingleNode("ClientDiscountEffectiveDates") != null)
                {
                    ClientDiscountEffectiveDates.LoadSerialization(rootNode.SelectSingleNode("ClientDiscountEffectiveDates"));
                }
            }
        }
    }

    public class UserDiscountsList : List<UserDiscounts>
    {

        public string GetSerialization()
        {

            StringBuilder sb = new StringBuilder();

            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("ClientDiscounts");

            foreach (UserDiscounts cdData in this)
            {
                writer.WriteRaw(cdData.GetSerialization());
            }

            writer.WriteEndElement();	// ClientDiscounts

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
            if (rootNode != null)
            {
                // Only direct ClientDiscount children are read and appended; a null root leaves
                // the list unchanged.
                XmlNodeList odNodes = rootNode.SelectNodes("ClientDiscount");
                foreach (XmlNode odNode in odNodes)
                {
                    UserDiscounts clientDiscounts = new UserDiscounts();
                    clientDiscounts.LoadSerialization(odNode);
                    this.Add(clientDiscounts);
                }
            }
        }
    }


}
