// ConfiguratorInfoByPKVendor: a vendor's client, discounts and promotions, as XML like ClientInformationPassedToConfigurator
// (092 CallConfigurator builds it per PK vendor, 176 hands its serialization to 099's SetPKVendorConfiguratorData,
// 264/271 PartsConfigurator.Data read ClientInfo and Discounts from it).
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class ConfiguratorInfoByPKVendor
    {
        public ClientInfo ClientInfo { get; set; }
        public DiscountInfoList Discounts { get; set; }
        public PromotionList Promotions { get; set; }
        public AppliedPromotionList AppliedPromotions { get; set; }

        /// <summary>
        /// Leaves all four members null; LoadSerialization fills in whichever the XML carries.
        /// </summary>
        public ConfiguratorInfoByPKVendor() { }

        public ConfiguratorInfoByPKVendor(ClientInfo clientInfo, DiscountInfoList discounts, PromotionList promotions, AppliedPromotionList appliedPromotions)
        {
            ClientInfo = clientInfo;
            Discounts = discounts;
            Promotions = promotions;
            AppliedPromotions = appliedPromotions;
        }

        /// <summary>
        /// One wrapper element per member; a null member is left out and stays null on load.
        /// </summary>
        public string GetSerialization()
        {
            var result = new StringBuilder();
            // The writer writes into the StringBuilder, with the settings XmlSettingHelper
            // supplies.
            var xmlWriter = XmlWriter.Create(result, XmlSettingHelper.GetSettings());
            xmlWriter.WriteStartElement("ConfiguratorInfoByPKVendor");
            // WriteRaw puts the member's own XML into its wrapper as given, unescaped, so it must
            // be a well-formed element; LoadSerialization reads it back as the wrapper's first
            // child element.
            if (ClientInfo != null) { xmlWriter.WriteStartElement("ClientInfo"); xmlWriter.WriteRaw(ClientInfo.GetSerialization()); xmlWriter.WriteEndElement(); }
            if (Discounts != null) { xmlWriter.WriteStartElement("Discounts"); xmlWriter.WriteRaw(Discounts.GetSerialization()); xmlWriter.WriteEndElement(); }
            if (Promotions != null) { xmlWriter.WriteStartElement("Promotions"); xmlWriter.WriteRaw(Promotions.GetSerialization()); xmlWriter.WriteEndElement(); }
            if (AppliedPromotions != null) { xmlWriter.WriteStartElement("AppliedPromotions"); xmlWriter.WriteRaw(AppliedPromotions.GetSerialization()); xmlWriter.WriteEndElement(); }
            xmlWriter.WriteEndElement();
            // Flush and Close push any buffered output into the builder; reading result before
            // them could return incomplete XML.
            xmlWriter.Flush();
            xmlWriter.Close();
            return result.ToString();
        }

        public void LoadSerialization(string xml)
        {
            XmlDocument doc = new XmlDocument();
            // LoadXml throws on malformed or empty input, before any member is touched, so a
            // failed load leaves the old values in place.
            doc.LoadXml(xml);
            XmlNode root = doc.DocumentElement;
            XmlNode node = root.SelectSingleNode("ClientInfo/*");
            // Each member is reset before its test, so an instance loaded twice doesn't keep a
            // member that the newer XML leaves out.
            ClientInfo = null;
            if (node != null) { ClientInfo = new ClientInfo(); ClientInfo.LoadSerialization(node); }
            node = root.SelectSingleNode("Discounts/*");
            Discounts = null;
            // Unlike the other three, which take the node itself, Discounts is loaded from the
            // element's OuterXml string.
            if (node != null) { Discounts = new DiscountInfoList(); Discounts.LoadSerialization(node.OuterXml); }
            node = root.SelectSingleNode("Promotions/*");
            Promotions = null;
            if (node != null) { Promotions = new PromotionList(); Promotions.LoadSerialization(node); }
            node = root.SelectSingleNode("AppliedPromotions/*");
            AppliedPromotions = null;
            if (node != null) { AppliedPromotions = new AppliedPromotionList(); AppliedPromotions.LoadSerialization(node); }
        }
    }
}
