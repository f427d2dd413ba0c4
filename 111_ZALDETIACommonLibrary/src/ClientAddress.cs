/*
 * Holds one client address record and converts it to and from two forms: an XML document rooted at
 * ClientShipping, and a binary stream handled through the base serialization class. The XML writer
 * emits the scalar fields, the nested shipping-methods and contacts lists, and then
 * PKVendorMappings, TwoStep, Email and MobilePhone only when they carry a value. The XML loader
 * finds values by element name, so order is free there. The binary writer puts a version number
 * first and then fields in one fixed order, and the binary reader must mirror that order exactly
 * because it reads by position.
 */
using System;
using Microsoft.VisualBasic;
using System.Xml;
using ZALDETIA.CommonLibrary.NameValue;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// ClientAddress business object.
    /// </summary>
    /// <seealso cref="ZALDETIA.CommonLibrary.ClientShippingMethodsList" />
    public class ClientAddress : WELLERIABinarySerialization
    {
        #region Fields and Properties

        /// <summary>
        /// Written first in every binary stream and compared on load, so a stream carrying any
        /// other value is rejected with a version-mismatch exception before a field is read. Any
        /// change to the binary field order or set makes old streams unreadable unless this number
        /// and the reader change together.
        /// </summary>
        private const short m_iBinarySerializeVersion = (short)1;

        public Guid ID { get; set; }
        public Guid ClientID { get; set; }
        public string ClientName { get; set; }
        public string Name { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string Address3 { get; set; }
        public string City { get; set; }
        public string County { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public string Fax { get; set; }
        public string Phone { get; set; }
        public string MobilePhone { get; set; }
        public string Tax1 { get; set; }
        public string Tax2 { get; set; }
        public string IntegrationID { get; set; }
        public string ExtraData { get; set; }
        public string Comment { get; set; }
        public string ShipZone { get; set; }
        public int ShipLeadTime { get; set; }
        public string Country { get; set; }
        public string ContactName { get; set; }
        public string ContactCustomerInfo { get; set; }
        public int Status { get; set; }
        public string RouteCode { get; set; }
        public string DropNumber { get; set; }

        public int ShipMonday { get; set; }
        public int ShipTuesday { get; set; }
        public int ShipWenesday { get; set; }
        public int ShipThursday { get; set; }
        public int ShipFriday { get; set; }
        public int ShipSaturday { get; set; }
        public int ShipSunday { get; set; }

        public Guid TerritoryID { get; set; }
        public Guid ShippingBranchID { get; set; }
        public Guid ShippingMethodID { get; set; }

        /// <summary>
        /// Created empty by the constructor and not reassigned anywhere in this class. Both the XML
        /// and binary loaders hand their data to this existing instance, so it carries whatever
        /// entries it already held.
        /// </summary>
        public ClientShippingMethodsList alClientShippingMethodsList { get; set; }

        public string TaxID { get; set; }
        public int DefaultShipAddress { get; set; }
        public string ExtraField1 { get; set; }
        public string ExtraField2 { get; set; }
        public string ExtraField3 { get; set; }
        public string ExtraField4 { get; set; }
        public string ExtraField5 { get; set; }
        public int ClientTaxCodeID { get; set; }

        public Guid PayTermsID { get; set; }

        /// <summary>
        /// Set to 1 by the constructor. Both serializers use the invariant culture for the XML
        /// text, so 0.95 is written as "0.95" and never "0,95", whatever the machine's locale.
        /// </summary>
        public float PriceAdjustmentPct { get; set; }

        /// <summary>
        /// Left null by the constructor; only an XML load that finds a PKVendorMappings element
        /// creates a list here, so code reading this property has to allow for null.
        /// </summary>
        public GuidIntList PKVendorMappings { get; set; }

        public ClientContactList ClientContacts { get; set; }

        public bool TwoStep { get; set; }

        public string Email { get; set; }

        #endregion

        /// <summary>
        /// Gives every serialized string field an empty string and every Guid Guid.Empty, so the
        /// XML writer and the binary writer get non-null values for them. It also creates the two
        /// child lists and sets PriceAdjustmentPct to 1. These are the values an optional XML
        /// element keeps when it is absent on load, which is why loading into a freshly built
        /// object gives predictable results.
        /// </summary>
        public ClientAddress()
        {
            this.alClientShippingMethodsList = new ClientShippingMethodsList();
            this.ID = Guid.Empty;
            this.ClientID = Guid.Empty;
            this.ClientName = string.Empty;
            this.Name = string.Empty;
            this.Address1 = string.Empty;
            this.Address2 = string.Empty;
            this.Address3 = string.Empty;
            this.City = string.Empty;
            this.County = string.Empty;
            this.State = string.Empty;
            this.Zip = string.Empty;
            this.Fax = string.Empty;
            this.Phone = string.Empty;
            this.MobilePhone = string.Empty;
            this.Tax1 = string.Empty;
            this.Tax2 = string.Empty;
            this.IntegrationID = string.Empty;
            this.ExtraData = string.Empty;
            this.Comment = string.Empty;
            this.ShipZone = string.Empty;
            this.ShipLeadTime = 0;
            this.Country = string.Empty;
            this.ContactName = string.Empty;
            this.Status = 0;
            this.RouteCode = string.Empty;
            this.DropNumber = string.Empty;
            this.ShipMonday = 0;
            this.ShipTuesday = 0;
            this.ShipWenesday = 0;
            this.ShipThursday = 0;
            this.ShipFriday = 0;
            this.ShipSaturday = 0;
            this.ShipSunday = 0;
            this.TerritoryID = Guid.Empty;
            this.ShippingBranchID = Guid.Empty;
            this.ShippingMethodID = Guid.Empty;
            this.TaxID = string.Empty;
            this.DefaultShipAddress = 0;
            this.ExtraField1 = string.Empty;
            this.ExtraField2 = string.Empty;
            this.ExtraField3 = string.Empty;
            this.ExtraField4 = string.Empty;
            this.ExtraField5 = string.Empty;
            this.ClientTaxCodeID = 0;
            this.PayTermsID = Guid.Empty;
            this.PriceAdjustmentPct = 1f;
            this.ClientContacts = new ClientContactList();
            this.PKVendorMappings = null;
            this.TwoStep = false;
            this.Email = string.Empty;
        }

        /// <summary>
        /// Builds the XML in memory: an XmlWriter writes into a StringBuilder, and the text is
        /// returned only after the writer is flushed and closed. Scalars go out through
        /// WriteString, so the writer escapes characters such as &lt; and &amp; in free text. Guids
        /// use their default hyphenated text, which new Guid parses back, and ints use ToString,
        /// which int.Parse or Convert.ToInt32 parse back on load. Each element name here must match
        /// the name the loader asks for.
        /// </summary>
        public string GetSerialization()
        {
            System.Text.StringBuilder xmlString = new System.Text.StringBuilder();
            System.Xml.XmlWriter xmlWriter = System.Xml.XmlWriter.Create(xmlString, XmlSettingHelper.GetSettings());
            xmlWriter.WriteStartElement("ClientShipping");

            xmlWriter.WriteStartElement("Address1");
            xmlWriter.WriteString(Address1);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Address2");
            xmlWriter.WriteString(Address2);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Address3");
            xmlWriter.WriteString(Address3);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("City");
            xmlWriter.WriteString(City);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("County");
            xmlWriter.WriteString(County);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ClientID");
            xmlWriter.WriteString(ClientID.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ClientName");
            xmlWriter.WriteString(ClientName);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Comment");
            xmlWriter.WriteString(Comment);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ContactName");
            xmlWriter.WriteString(ContactName);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Country");
            xmlWriter.WriteString(Country);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("DefaultShipAddress");
            xmlWriter.WriteString(DefaultShipAddress.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("DropNumber");
            xmlWriter.WriteString(DropNumber);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ExtraData");
            xmlWriter.WriteString(ExtraData);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ExtraField1");
            xmlWriter.WriteString(ExtraField1);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ExtraField2");
            xmlWriter.WriteString(ExtraField2);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ExtraField3");
            xmlWriter.WriteString(ExtraField3);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ExtraField4");
            xmlWriter.WriteString(ExtraField4);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ExtraField5");
            xmlWriter.WriteString(ExtraField5);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Fax");
            xmlWriter.WriteString(Fax);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ID");
            xmlWriter.WriteString(ID.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("IntegrationID");
            xmlWriter.WriteString(IntegrationID);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Name");
            xmlWriter.WriteString(Name);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Phone");
            xmlWriter.WriteString(Phone);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("RouteCode");
            xmlWriter.WriteString(RouteCode);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ShipFriday");
            xmlWriter.WriteString(ShipFriday.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ShipLeadTime");
            xmlWriter.WriteString(ShipLeadTime.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ShipMonday");
            xmlWriter.WriteString(ShipMonday.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ShippingBranchID");
            xmlWriter.WriteString(ShippingBranchID.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ShippingMethodID");
            xmlWriter.WriteString(ShippingMethodID.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ShipSaturday");
            xmlWriter.WriteString(ShipSaturday.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ShipSunday");
            xmlWriter.WriteString(ShipSunday.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ShipThursday");
            xmlWriter.WriteString(ShipThursday.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ShipTuesday");
            xmlWriter.WriteString(ShipTuesday.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ShipWenesday");
            xmlWriter.WriteString(ShipWenesday.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ShipZone");
            xmlWriter.WriteString(ShipZone);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("State");
            xmlWriter.WriteString(State);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Status");
            xmlWriter.WriteString(Status.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Tax1");
            xmlWriter.WriteString(Tax1);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Tax2");
            xmlWriter.WriteString(Tax2);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("TaxID");
            xmlWriter.WriteString(TaxID);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("TerritoryID");
            xmlWriter.WriteString(TerritoryID.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Zip");
            xmlWriter.WriteString(Zip);
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("ClientTaxCodeID");
            xmlWriter.WriteString(ClientTaxCodeID.ToString());
            xmlWriter.WriteEndElement();

            // The child list returns its own XML text, which WriteRaw inserts without escaping, so
            // this wrapper holds a ClientShippingMethodsList element. The loader depends on that
            // layout: it passes this wrapper's InnerXml, the whole inner list document, to the
            // list's own string loader.
            xmlWriter.WriteStartElement("ClientShippingMethods");
            xmlWriter.WriteRaw(alClientShippingMethodsList.GetSerialization());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("PayTermsID");
            xmlWriter.WriteString(PayTermsID.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("PriceAdjustmentPct");
            // The invariant culture keeps the decimal separator a dot; the loader parses with the
            // same culture, so the value survives a round trip between machines with different
            // locales.
            xmlWriter.WriteString(PriceAdjustmentPct.ToString(System.Globalization.CultureInfo.InvariantCulture));
            xmlWriter.WriteEndElement();

            // Same wrapping as the shipping methods: the contacts list produces its own text,
            // which is inserted unescaped here and recovered later from this element's InnerXml.
            xmlWriter.WriteStartElement("ClientContacts");
            xmlWriter.WriteRaw(ClientContacts.GetSerialization());
            xmlWriter.WriteEndElement();

            // Written only when the list exists and has at least one entry, and unlike the other
            // child lists it writes straight into this writer rather than returning text. A null
            // or empty list produces no element, and the loader then leaves PKVendorMappings as it
            // was, null on a new object.
            if (PKVendorMappings != null && PKVendorMappings.Count > 0)
            {
                xmlWriter.WriteStartElement("PKVendorMappings");
                PKVendorMappings.GetSerialization(xmlWriter, false);
                xmlWriter.WriteEndElement();
            }

            // Omitted when false. Example: a new address with TwoStep false and Email empty
            // produces neither element; loading that XML into a fresh ClientAddress leaves TwoStep
            // false and Email empty from the constructor, so both values still round-trip.
            if (TwoStep == true)
            {
                xmlWriter.WriteStartElement("TwoStep");
                // bool.ToString yields "True", which Convert.ToBoolean in the loader accepts.
                xmlWriter.WriteString(TwoStep.ToString());
                xmlWriter.WriteEndElement();
            }

            // Email and MobilePhone are skipped when null or empty; because the loader only
            // assigns them when their element exists, an absent element leaves the constructor's
            // empty string in place.
            if (!String.IsNullOrEmpty(Email))
            {
                xmlWriter.WriteStartElement("Email");
                xmlWriter.WriteString(Email);
                xmlWriter.WriteEndElement();
            }

            if (!String.IsNullOrEmpty(MobilePhone))
            {
                xmlWriter.WriteStartElement("MobilePhone");
                xmlWriter.WriteString(MobilePhone);
                xmlWriter.WriteEndElement();
            }

            // Closes the ClientShipping root; Flush and Close must run before the StringBuilder is
            // read, or buffered output could be missing from the returned string.
            xmlWriter.WriteEndElement();
            xmlWriter.Flush();
            xmlWriter.Close();
            return (xmlString.ToString());
        }

        /// <summary>
        /// Parses a whole XML string and passes its document element to the node overload.
        /// Malformed text makes LoadXml throw before any field of this object changes.
        /// </summary>
        public void LoadSerialization(string serializedData)
        {
            System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();
            xmlDoc.LoadXml(serializedData);
            System.Xml.XmlNode rootNode = xmlDoc.DocumentElement;
            LoadSerialization(rootNode);
        }
        /// <summary>
        /// Reads each value by child element name, so element order in the input does not matter.
        /// Elements the writer always emits are read without a null check: if one is missing,
        /// SelectSingleNode returns null and reading InnerText throws a NullReferenceException,
        /// leaving the fields read so far already changed. County, PayTermsID, PriceAdjustmentPct,
        /// PKVendorMappings, TwoStep, Email and MobilePhone are checked first and keep their
        /// current values when absent.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            Address1 = rootNode.SelectSingleNode("Address1").InnerText;
            Address2 = rootNode.SelectSingleNode("Address2").InnerText;
            Address3 = rootNode.SelectSingleNode("Address3").InnerText;
            // Reads the shipping methods before the remaining scalars, into the existing list.
            // Nothing here clears that list before its loader adds the parsed entries, so a load
            // is meant for a fresh ClientAddress.
            alClientShippingMethodsList.LoadSerialization(rootNode.SelectSingleNode("ClientShippingMethods").InnerXml);
            City = rootNode.SelectSingleNode("City").InnerText;
            var county = rootNode.SelectSingleNode("County");

            if (county != null)
            {
                County = county.InnerText;
            }

            var paytermsID = rootNode.SelectSingleNode("PayTermsID");

            if (paytermsID != null)
            {
                // new Guid throws a FormatException when the text is not a Guid, including when
                // the element is present but empty.
                PayTermsID = new Guid(paytermsID.InnerText);
            }

            var priceAdjPct = rootNode.SelectSingleNode("PriceAdjustmentPct");
            if (priceAdjPct != null)
            {
                // Parsed with the invariant culture to match the writer, so "0.95" reads back as
                // 0.95 even where the local decimal separator is a comma.
                PriceAdjustmentPct = Convert.ToSingle(priceAdjPct.InnerText, System.Globalization.CultureInfo.InvariantCulture);
            }

            // From here each Guid is rebuilt with new Guid and each int with int.Parse or
            // Convert.ToInt32, so non-numeric or malformed text throws a FormatException partway
            // through the load.
            ClientID = new Guid(rootNode.SelectSingleNode("ClientID").InnerText);
            ClientName = rootNode.SelectSingleNode("ClientName").InnerText;
            Comment = rootNode.SelectSingleNode("Comment").InnerText;
            ContactName = rootNode.SelectSingleNode("ContactName").InnerText;
            Country = rootNode.SelectSingleNode("Country").InnerText;
            DefaultShipAddress = System.Convert.ToInt32(rootNode.SelectSingleNode("DefaultShipAddress").InnerText);
            DropNumber = rootNode.SelectSingleNode("DropNumber").InnerText;
            ExtraData = rootNode.SelectSingleNode("ExtraData").InnerText;
            ExtraField1 = rootNode.SelectSingleNode("ExtraField1").InnerText;
            ExtraField2 = rootNode.SelectSingleNode("ExtraField2").InnerText;
            ExtraField3 = rootNode.SelectSingleNode("ExtraField3").InnerText;
            ExtraField4 = rootNode.SelectSingleNode("ExtraField4").InnerText;
            ExtraField5 = rootNode.SelectSingleNode("ExtraField5").InnerText;
            Fax = rootNode.SelectSingleNode("Fax").InnerText;
            ID = new Guid(rootNode.SelectSingleNode("ID").InnerText);
            IntegrationID = rootNode.SelectSingleNode("IntegrationID").InnerText;
            Name = rootNode.SelectSingleNode("Name").InnerText;
            ClientTaxCodeID = int.Parse(rootNode.SelectSingleNode("ClientTaxCodeID").InnerText);
            Phone = rootNode.SelectSingleNode("Phone").InnerText;
            RouteCode = rootNode.SelectSingleNode("RouteCode").InnerText;
            ShipFriday = int.Parse(rootNode.SelectSingleNode("ShipFriday").InnerText);
            ShipLeadTime = int.Parse(rootNode.SelectSingleNode("ShipLeadTime").InnerText);
            ShipMonday = int.Parse(rootNode.SelectSingleNode("ShipMonday").InnerText);
            ShippingBranchID = new Guid(rootNode.SelectSingleNode("ShippingBranchID").InnerText);
            ShippingMethodID = new Guid(rootNode.SelectSingleNode("ShippingMethodID").InnerText);
            ShipSaturday = int.Parse(rootNode.SelectSingleNode("ShipSaturday").InnerText);
            ShipSunday = int.Parse(rootNode.SelectSingleNode("ShipSunday").InnerText);
            ShipThursday = int.Parse(rootNode.SelectSingleNode("ShipThursday").InnerText);
            ShipTuesday = int.Parse(rootNode.SelectSingleNode("ShipTuesday").InnerText);
            ShipWenesday = int.Parse(rootNode.SelectSingleNode("ShipWenesday").InnerText);
            ShipZone = rootNode.SelectSingleNode("ShipZone").InnerText;
            State = rootNode.SelectSingleNode("State").InnerText;
            Status = int.Parse(rootNode.SelectSingleNode("Status").InnerText);
            Tax1 = rootNode.SelectSingleNode("Tax1").InnerText;
            Tax2 = rootNode.SelectSingleNode("Tax2").InnerText;
            TaxID = rootNode.SelectSingleNode("TaxID").InnerText;
            TerritoryID = new Guid(rootNode.SelectSingleNode("TerritoryID").InnerText);
            Zip = rootNode.SelectSingleNode("Zip").InnerText;

            // Contacts are read from the wrapper's InnerXml, mirroring how GetSerialization
            // inserted the list's own text.
            ClientContacts.LoadSerialization(rootNode.SelectSingleNode("ClientContacts").InnerXml);

            var pkVendor = rootNode.SelectSingleNode("PKVendorMappings");
            if (pkVendor != null)
            {
                // A new GuidIntList replaces any existing one, but only when the element is
                // present; the list then reads its entries from the node itself rather than from a
                // string.
                PKVendorMappings = new GuidIntList();
                PKVendorMappings.LoadSerialization(pkVendor);
            }

            var twoStep = rootNode.SelectSingleNode("TwoStep");
            if (twoStep != null)
            {
                // Convert.ToBoolean accepts "True" or "False" in any letter case, which matches
                // what the writer produces; any other text throws a FormatException.
                TwoStep = Convert.ToBoolean(twoStep.InnerText);
            }

            var email = rootNode.SelectSingleNode("Email");
            if (email != null)
            {
                Email = email.InnerText;
            }

            var mobilePhone = rootNode.SelectSingleNode("MobilePhone");
            if (mobilePhone != null)
            {
                MobilePhone = mobilePhone.InnerText;
            }
        }

        /// <summary>
        /// Writes the version and then each field with no names, so LoadBinarySerialization takes
        /// values back purely by position and must read the same types in the same sequence. Ints
        /// go through WriteOptimized and come back with ReadOptimizedInt32; strings, Guids, the
        /// float and the bool use plain Write. Adding, removing or reordering a field means
        /// changing both methods together and raising the version constant for stored data.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.Write(this.Address1);
            writer.Write(this.Address2);
            writer.Write(this.Address3);
            // The shipping methods list writes itself into the same writer here, between Address3
            // and City, and the reader loads it at exactly this position.
            this.alClientShippingMethodsList.GetBinarySerialization(writer);
            writer.Write(this.City);
            writer.Write(this.ClientID);
            writer.Write(this.ClientName);
            writer.WriteOptimized(this.ClientTaxCodeID);
            writer.Write(this.Comment);
            writer.Write(this.ContactName);
            writer.Write(this.Country);
            writer.Write(this.County);
            writer.WriteOptimized(this.DefaultShipAddress);
            writer.Write(this.DropNumber);
            writer.Write(this.ExtraData);
            writer.Write(this.ExtraField1);
            writer.Write(this.ExtraField2);
            writer.Write(this.ExtraField3);
            writer.Write(this.ExtraField4);
            writer.Write(this.ExtraField5);
            writer.Write(this.Fax);
            writer.Write(this.ID);
            writer.Write(this.IntegrationID);
            writer.Write(this.Name);
            writer.Write(this.PayTermsID);
            writer.Write(this.Phone);
            // MobilePhone sits right after Phone in the binary layout, a different place from the
            // XML form; only the position matters here.
            writer.Write(this.MobilePhone);
            writer.Write(this.PriceAdjustmentPct);
            writer.Write(this.RouteCode);
            writer.WriteOptimized(this.ShipFriday);
            writer.WriteOptimized(this.ShipLeadTime);
            writer.WriteOptimized(this.ShipMonday);
            writer.Write(this.ShippingBranchID);
            writer.Write(this.ShippingMethodID);
            writer.WriteOptimized(this.ShipSaturday);
            writer.WriteOptimized(this.ShipSunday);
            writer.WriteOptimized(this.ShipThursday);
            writer.WriteOptimized(this.ShipTuesday);
            writer.WriteOptimized(this.ShipWenesday);
            writer.Write(this.ShipZone);
            writer.Write(this.State);
            writer.WriteOptimized(this.Status);
            writer.Write(this.Tax1);
            writer.Write(this.Tax2);
            writer.Write(this.TaxID);
            writer.Write(this.TerritoryID);
            writer.Write(this.Zip);

            // TwoStep and Email are always written in binary, unlike the XML form, which leaves
            // them out when false or empty.
            writer.Write(TwoStep);
            writer.Write(Email);

            // Contacts come last in the stream, after all scalars, and the reader loads them at
            // the same point.
            ClientContacts.GetBinarySerialization(writer);

            if (PKVendorMappings != null && PKVendorMappings.Count > 0)
            {
                throw new NotImplementedException("Binary serialization has not been implemented for PKVendorMappings");
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        /// <summary>
        /// Checks the version before assigning anything, so a mismatched stream leaves this object
        /// untouched. It then reads every field in the exact order GetBinarySerialization wrote it,
        /// with the nested lists loaded from the same reader at their positions.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short iClassVersion = reader.ReadOptimizedInt16();
            if (iClassVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            Address1 = reader.ReadString();
            Address2 = reader.ReadString();
            Address3 = reader.ReadString();
            // Loads into the existing shipping methods list from the shared reader; nothing here
            // empties the list first.
            alClientShippingMethodsList.LoadBinarySerialization(reader);
            City = reader.ReadString();
            ClientID = reader.ReadGuid();
            ClientName = reader.ReadString();
            ClientTaxCodeID = reader.ReadOptimizedInt32();
            Comment = reader.ReadString();
            ContactName = reader.ReadString();
            Country = reader.ReadString();
            County = reader.ReadString();
            DefaultShipAddress = reader.ReadOptimizedInt32();
            DropNumber = reader.ReadString();
            ExtraData = reader.ReadString();
            ExtraField1 = reader.ReadString();
            ExtraField2 = reader.ReadString();
            ExtraField3 = reader.ReadString();
            ExtraField4 = reader.ReadString();
            ExtraField5 = reader.ReadString();
            Fax = reader.ReadString();
            ID = reader.ReadGuid();
            IntegrationID = reader.ReadString();
            Name = reader.ReadString();
            PayTermsID = reader.ReadGuid();
            Phone = reader.ReadString();
            MobilePhone = reader.ReadString();
            // ReadSingle mirrors the plain Write of the float PriceAdjustmentPct.
            PriceAdjustmentPct = reader.ReadSingle();
            RouteCode = reader.ReadString();
            ShipFriday = reader.ReadOptimizedInt32();
            ShipLeadTime = reader.ReadOptimizedInt32();
            ShipMonday = reader.ReadOptimizedInt32();
            ShippingBranchID = reader.ReadGuid();
            ShippingMethodID = reader.ReadGuid();
            ShipSaturday = reader.ReadOptimizedInt32();
            ShipSunday = reader.ReadOptimizedInt32();
            ShipThursday = reader.ReadOptimizedInt32();
            ShipTuesday = reader.ReadOptimizedInt32();
            ShipWenesday = reader.ReadOptimizedInt32();
            ShipZone = reader.ReadString();
            State = reader.ReadString();
            Status = reader.ReadOptimizedInt32();
            Tax1 = reader.ReadString();
            Tax2 = reader.ReadString();
            TaxID = reader.ReadString();
            TerritoryID = reader.ReadGuid();
            Zip = reader.ReadString();
            TwoStep = reader.ReadBoolean();
            Email = reader.ReadString();

            // PKVendorMappings is not read from the binary stream, so it keeps whatever value this
            // object already had.
            ClientContacts.LoadBinarySerialization(reader);

            // Only a top-level call closes the reader. When a parent is reading this address as
            // part of a larger stream, the reader has to stay open for the data that follows.
            if (CalledFromParent == false)
                reader.Close();
        }
    }
}
