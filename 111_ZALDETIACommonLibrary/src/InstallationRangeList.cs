/*
 * Holds an ordered set of installation ranges and looks up the price that applies to a value. It
 * converts the set to and from XML by wrapping and unwrapping each range's own XML. Binary
 * handling comes from the base list, using the version and child type declared at the end.
 */
using System;
using System.Xml;
using System.Text;
using WeltaRia.WebCommon;


namespace ZALDETIA.CommonLibrary
{
    public class InstallationRangeList : WELLERIABinarySerializationList<InstallationRange>
    {
        private const short m_iBinarySerializeVersion = 1;

        public InstallationRangeList Clone()
        {
            InstallationRangeList oIRL = new InstallationRangeList();
            foreach (InstallationRange o in this)
            {
                // Ranges are passed to Add as they are; none is copied here.
                oIRL.Add(o);
            }

            return oIRL;
        }

        /// <summary>
        /// Returns the customer or dealer price of the first range in list order whose half-open
        /// band from MinimumBound up to but excluding MaximumBound holds lookupValue, or 0 if none
        /// does; Type is ignored. With bands 0–10 priced 5 and 10–20 priced 8, a value of 10
        /// returns 8 and a value of 20 returns 0.
        /// </summary>
        public decimal GetPriceOrPercentForRangeValue(decimal lookupValue, bool useCustomerPrice)
        {
            decimal price = 0;
            foreach (InstallationRange oRange in this)
            {
                if ((lookupValue >= oRange.MinimumBound) && (lookupValue < oRange.MaximumBound))
                {
                    price = (useCustomerPrice == true) ? oRange.CustomerPrice : oRange.DealerPrice;
                    break;
                }
            }

            return price;
        }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("InstallationRangeList");

            foreach (InstallationRange oRange in this)
            {
                writer.WriteRaw(oRange.GetSerialization());
            }

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument oDocument = new XmlDocument();
            oDocument.LoadXml(serialization);

            foreach (XmlNode node in oDocument.DocumentElement.ChildNodes)
            {
                InstallationRange oRange = new InstallationRange();
                oRange.LoadSerialization(node);
                // Parsed ranges are appended to whatever the list already holds.
                this.Add(oRange);
            }
        }

        protected override short BinarySerializeVersion => m_iBinarySerializeVersion;
        protected override Type ChildObjectType => typeof(InstallationRange);
    }
}
