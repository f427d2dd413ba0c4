// SalesRep: a sales representative of the dealer (121 reads them from the SalesRep table); QuoteSaveContainer
// (ClientInformationPassedToConfigurator for DiscountInfo) writes and reads it inside its own XML and binary forms.
using System;
using System.Globalization;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// One sales rep, with an XML form and a binary form that both carry the same five fields.
    /// </summary>
    public class SalesRep : WELLERIABinarySerialization
    {
        /// <summary>
        /// The binary form writes this version first, and LoadBinarySerialization checks it. If the
        /// binary field layout changes, this number must change with it, or data in the old layout
        /// will be misread instead of rejected.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public Guid SalesRepID { get; set; }
        public string SalesRepCode { get; set; }
        public string RepName { get; set; }
        public Guid UserID { get; set; }
        /// <summary>The rep's active code as the SalesRep table holds it (compared with the configured active code).</summary>
        public string Active { get; set; }
        public string Notes { get; set; }
        public string ExtraData { get; set; }
        public string AssociatedClientExtraField1 { get; set; }

        /// <summary>
        /// Only the ID, code, name, user ID and active code are written. A null string becomes an
        /// empty element, so after a round trip it reads back as "" rather than null.
        /// </summary>
        public string GetSerialization()
        {
            var sb = new System.Text.StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("SalesRep");
            writer.WriteElementString("SalesRepID", SalesRepID.ToString());
            writer.WriteElementString("SalesRepCode", SalesRepCode ?? string.Empty);
            writer.WriteElementString("RepName", RepName ?? string.Empty);
            writer.WriteElementString("UserID", UserID.ToString());
            writer.WriteElementString("Active", Active ?? string.Empty);
            writer.WriteEndElement();
            // Flush and Close push everything still buffered into sb; without them the returned
            // string could be cut short.
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        /// <summary>
        /// Each field is looked up by element name under node. A missing element leaves that
        /// property as it was, and Guid text that isn't valid throws from the Guid constructor.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode child;
            child = node.SelectSingleNode("SalesRepID");
            if (child != null) SalesRepID = new Guid(child.InnerText);
            child = node.SelectSingleNode("SalesRepCode");
            if (child != null) SalesRepCode = child.InnerText;
            child = node.SelectSingleNode("RepName");
            if (child != null) RepName = child.InnerText;
            child = node.SelectSingleNode("UserID");
            if (child != null) UserID = new Guid(child.InnerText);
            child = node.SelectSingleNode("Active");
            if (child != null) Active = child.InnerText;
        }

        /// <summary>
        /// The fields are written in the order version, SalesRepID, SalesRepCode, RepName, UserID,
        /// Active. LoadBinarySerialization must read them back in exactly this order.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(SalesRepID);
            writer.WriteOptimized(SalesRepCode);
            writer.WriteOptimized(RepName);
            writer.Write(UserID);
            writer.WriteOptimized(Active);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // A version other than 1 throws before any field is read, so the object is left
            // unchanged.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            SalesRepID = reader.ReadGuid();
            SalesRepCode = reader.ReadOptimizedString();
            RepName = reader.ReadOptimizedString();
            UserID = reader.ReadGuid();
            Active = reader.ReadOptimizedString();
            // The reader is closed only when this rep was loaded on its own. When a parent is
            // reading, the reader stays open for whatever comes after this rep.
            if (!CalledFromParent) reader.Close();
        }

        // Read from SalesPeople by 121's server data access (and sent on to the ERP).
        public string IntegrationID { get; set; }
        /// <summary>
        /// This property, Commission, IntegrationID, Notes, ExtraData and
        /// AssociatedClientExtraField1 are in neither serialized form. A copy loaded from XML or
        /// binary holds their defaults.
        /// </summary>
        public int SalesTerritoryID { get; set; }
        public float Commission { get; set; }
    }
}
