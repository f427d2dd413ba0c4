// DiscountEffectiveDate: a discount percent and the dates it holds between (Discount keeps a list of them; 121 reads
// them from the discount value periods).
using System;
using System.Globalization;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// The period can be written as XML or in binary form, and the derived kinds add their owner's
    /// ID through the WriteOwner and LoadOwner hooks.
    /// </summary>
    public class DiscountEffectiveDate : WELLERIABinarySerialization, System.ComponentModel.INotifyPropertyChanged
    {
        /// <summary>
        /// Written first in the binary form and checked first on load; a change to the binary
        /// layout needs a new number here, and older data then fails to load.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        private float m_fPercent;
        private DateTime m_dtStartDate, m_dtEndDate;
        private bool m_bIsSelected;

        /// <summary>Raised when the percent, a date or the selection changes (214's discount editor marks itself dirty).</summary>
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        private void OnPropertyChanged(string name)
        {
            // With no subscriber, PropertyChanged is null and the ?. call does nothing.
            PropertyChanged?.Invoke(this, new System.ComponentModel.PropertyChangedEventArgs(name));
        }

        public Guid DiscountID { get; set; }
        /// <summary>
        /// These setters raise PropertyChanged on every assignment, even when the value is the
        /// same; DiscountID, LastUpdated and PresetDiscountID raise nothing.
        /// </summary>
        public float Percent { get { return m_fPercent; } set { m_fPercent = value; OnPropertyChanged("Percent"); } }
        public DateTime StartDate { get { return m_dtStartDate; } set { m_dtStartDate = value; OnPropertyChanged("StartDate"); } }
        public DateTime EndDate { get { return m_dtEndDate; } set { m_dtEndDate = value; OnPropertyChanged("EndDate"); } }
        /// <summary>Whether the period is checked in an editor's list; not stored.</summary>
        public bool IsSelected { get { return m_bIsSelected; } set { m_bIsSelected = value; OnPropertyChanged("IsSelected"); } }
        public DateTime LastUpdated { get; set; }
        /// <summary>The preset the period's percent comes from (Guid.Empty, or the attached PresetDiscount's, when none is named).</summary>
        public Guid PresetDiscountID { get; set; }
        public PresetDiscount PresetDiscount { get; set; }

        /// <summary>
        /// The caller names the element (the lists pass the item's type name). IsSelected,
        /// PresetDiscountID and PresetDiscount are not written, so an XML round trip drops them.
        /// </summary>
        internal void GetSerialization(XmlWriter writer, string elementName)
        {
            writer.WriteStartElement(elementName);
            writer.WriteElementString("DiscountID", DiscountID.ToString());
            // The invariant culture and the "o" round-trip format make the text read back the same
            // under any locale; "o" keeps the DateTime Kind, which RoundtripKind restores on load.
            writer.WriteElementString("Percent", Percent.ToString(CultureInfo.InvariantCulture));
            writer.WriteElementString("StartDate", StartDate.ToString("o", CultureInfo.InvariantCulture));
            writer.WriteElementString("EndDate", EndDate.ToString("o", CultureInfo.InvariantCulture));
            writer.WriteElementString("LastUpdated", LastUpdated.ToString("o", CultureInfo.InvariantCulture));
            // The owner's ID goes after the shared fields and before the end element, so it sits
            // inside the same element.
            WriteOwner(writer);
            writer.WriteEndElement();
        }

        internal void LoadSerialization(XmlNode node)
        {
            // Every child element must be present: for a missing one SelectSingleNode returns null
            // and reading InnerText throws. The setters below raise PropertyChanged as they load.
            DiscountID = new Guid(node.SelectSingleNode("DiscountID").InnerText);
            Percent = float.Parse(node.SelectSingleNode("Percent").InnerText, CultureInfo.InvariantCulture);
            StartDate = DateTime.Parse(node.SelectSingleNode("StartDate").InnerText, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
            EndDate = DateTime.Parse(node.SelectSingleNode("EndDate").InnerText, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
            LastUpdated = DateTime.Parse(node.SelectSingleNode("LastUpdated").InnerText, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
            LoadOwner(node);
        }

        /// <summary>The client or ship-to address the period belongs to, in the derived kinds.</summary>
        protected virtual void WriteOwner(XmlWriter writer) { }
        protected virtual void LoadOwner(XmlNode node) { }
        protected virtual void WriteOwner(SerializationWriter writer) { }
        protected virtual void LoadOwner(SerializationReader reader) { }

        /// <summary>
        /// The write order here must match the read order in LoadBinarySerialization exactly:
        /// version, ID, percent, three dates, then the owner.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(DiscountID);
            writer.Write(Percent);
            // ToBinary packs each date's ticks and Kind into one Int64, which DateTime.FromBinary
            // turns back into a date on load.
            writer.Write(StartDate.ToBinary());
            writer.Write(EndDate.ToBinary());
            writer.Write(LastUpdated.ToBinary());
            WriteOwner(writer);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // ReadOptimizedInt16 pairs with WriteOptimized of the short version number.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            DiscountID = reader.ReadGuid();
            Percent = reader.ReadSingle();
            StartDate = DateTime.FromBinary(reader.ReadInt64());
            EndDate = DateTime.FromBinary(reader.ReadInt64());
            LastUpdated = DateTime.FromBinary(reader.ReadInt64());
            LoadOwner(reader);
            // The reader is closed only when this item was loaded on its own; when a parent list
            // drives the load, the parent goes on reading from the same reader.
            if (!CalledFromParent) reader.Close();
        }
    }

    /// <summary>A client's own period of a discount (ClientDiscount keeps a list of them).</summary>
    public class ClientDiscountEffectiveDate : DiscountEffectiveDate
    {
        /// <summary>
        /// Written after the shared fields in both forms, so XML and binary data from a client
        /// period carry one extra ID each.
        /// </summary>
        public Guid ClientID { get; set; }
        protected override void WriteOwner(XmlWriter writer) { writer.WriteElementString("ClientID", ClientID.ToString()); }
        protected override void LoadOwner(XmlNode node) { ClientID = new Guid(node.SelectSingleNode("ClientID").InnerText); }
        protected override void WriteOwner(SerializationWriter writer) { writer.Write(ClientID); }
        protected override void LoadOwner(SerializationReader reader) { ClientID = reader.ReadGuid(); }
    }

    /// <summary>A ship-to address's own period of a discount (ClientShipAddrDiscount keeps a list of them).</summary>
    public class ClientShipAddrDiscountEffectiveDate : DiscountEffectiveDate
    {
        /// <summary>
        /// Written after the shared fields in both forms, like ClientDiscountEffectiveDate's
        /// ClientID.
        /// </summary>
        public Guid ClientShipAddrID { get; set; }
        protected override void WriteOwner(XmlWriter writer) { writer.WriteElementString("ClientShipAddrID", ClientShipAddrID.ToString()); }
        protected override void LoadOwner(XmlNode node) { ClientShipAddrID = new Guid(node.SelectSingleNode("ClientShipAddrID").InnerText); }
        protected override void WriteOwner(SerializationWriter writer) { writer.Write(ClientShipAddrID); }
        protected override void LoadOwner(SerializationReader reader) { ClientShipAddrID = reader.ReadGuid(); }
    }
}
