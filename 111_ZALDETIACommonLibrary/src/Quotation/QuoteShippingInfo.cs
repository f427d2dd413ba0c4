/*
 * Extends the address record with shipping data: two GUID identifiers, an override flag, a tag, a
 * lot, three custom fields, an integration identifier, a float adjustment factor and an integer
 * status. Its XML puts the base's bare address elements directly inside a QuoteShippingInfo
 * element, and loading reads both the base fields and its own from that same node. Equality and
 * hashing depend only on ClientShippingRecordID. The binary form writes this class's version, then
 * the base's version and fields, then eleven values of its own, and the reader must follow that
 * order.
 */
using System;

namespace ZALDETIA.CommonLibrary.Quotation
{
    ///<summary> 
    ///The QuoteShippingInfo class is a functional class that inherits from the AddressInfo class.  
    ///The QuoteShippingInfo class's primarily service is to hold quote shipping information. While the AddressInfo class contains 
    ///basic address information. 
    ///</summary>
    public class QuoteShippingInfo : AddressInfo
    {
        private const short m_iBinarySerializeVersion = 1;
        public QuoteShippingInfo()
        {
            // These values are also the defaults the XML writer compares against. An
            // AdjustmentFactor of 1, a Status of 0 and empty GUIDs are therefore never written.
            m_gClientShippingRecordID = Guid.Empty;
            m_bAddressOverride = false;
            m_sTag = "";
            m_fAdjustmentFactor = 1;
            m_sIntegrationID = "";
            m_sCustomField1 = "";
            m_sCustomField2 = "";
            m_sCustomField3 = "";
            m_sLot = string.Empty;
            m_gClientChangeShippingID = Guid.Empty;
            Status = 0;
        }


        #region Properties
        private Guid m_gClientShippingRecordID;
        /// <summary>
        /// This is many-to-many between the order billing and shipping
        /// </summary>
        public Guid ClientShippingRecordID
        {
            get { return m_gClientShippingRecordID; }
            set { m_gClientShippingRecordID = value; }
        }
        private bool m_bAddressOverride;
        public bool AddressOverride
        {
            get { return m_bAddressOverride; }
            set { m_bAddressOverride = value; }
        }

        private string m_sCustomField1 = "";
        public string CustomField1
        {
            get { return m_sCustomField1; }
            set { m_sCustomField1 = value; }
        }
        private string m_sCustomField2 = "";
        public string CustomField2
        {
            get { return m_sCustomField2; }
            set { m_sCustomField2 = value; }
        }
        private string m_sCustomField3 = "";
        public string CustomField3
        {
            get { return m_sCustomField3; }
            set { m_sCustomField3 = value; }
        }
        private string m_sLot;
        public string Lot
        {
            get { return m_sLot; }
            set { m_sLot = value; }
        }
        private string m_sTag;
        public string Tag
        {
            get { return m_sTag; }
            set { m_sTag = value; }
        }
        private float m_fAdjustmentFactor;
        public float AdjustmentFactor
        {
            get { return m_fAdjustmentFactor; }
            set { m_fAdjustmentFactor = value; }
        }
        private string m_sIntegrationID = "";
        public string IntegrationID
        {
            get { return m_sIntegrationID; }
            set { m_sIntegrationID = value; }
        }
        public int Status { get; set; }
        public string IntegrationIDName
        {
            get
            {
                // When IntegrationID is empty, a fixed prefix is used in its place. For example,
                // IntegrationID "A7" and Name "N" give "A7 - N", and an empty IntegrationID gives
                // "xxxxx - N". A null IntegrationID is not equal to String.Empty, so it takes the
                // first branch and gives " - N".
                if (m_sIntegrationID != string.Empty)
                    return (m_sIntegrationID + " - " + Name);
                else
                    return "xxxxx" + " - " + Name;
            }
        }

        private Guid m_gClientChangeShippingID;
        public Guid ClientChangeShippingID
        {
            get { return m_gClientChangeShippingID; }
            set { m_gClientChangeShippingID = value; }
        }
        #endregion Properties
        public bool HasShippingFields()
        {
            bool m = false;
            // Each text field counts only when it holds something besides whitespace, so "  " is
            // ignored here although HasAddressInfo would count it. Lot is tested with
            // IsNullOrEmpty, so a Lot of spaces still counts. A true AddressOverride alone also
            // returns true, while IntegrationID, AdjustmentFactor, Status and the GUIDs are never
            // checked.
            if (Address1 != null && Address1.Trim().Length > 0) return true;
            if (Address2 != null && Address2.Trim().Length > 0) return true;
            if (Address3 != null && Address3.Trim().Length > 0) return true;
            if (AddressOverride == true) return true;
            if (City != null && City.Trim().Length > 0) return true;
            if (Fax != null && Fax.Trim().Length > 0) return true;
            if (Name != null && Name.Trim().Length > 0) return true;
            if (Phone != null && Phone.Trim().Length > 0) return true;
            if (MobilePhone != null && MobilePhone.Trim().Length > 0) return true;
            if (Email != null && Email.Trim().Length > 0) return true;

            if (PostalCode != null && PostalCode.Trim().Length > 0) return true;
            if (State != null && State.Trim().Length > 0) return true;
            if (Country != null && Country.Trim().Length > 0) return true;
            if (Tag != null && Tag.Trim().Length > 0) return true;
            if (County != null && County.Trim().Length > 0) return true;
            if (CustomField1 != null && CustomField1.Trim().Length > 0) return true;
            if (CustomField2 != null && CustomField2.Trim().Length > 0) return true;
            if (CustomField3 != null && CustomField3.Trim().Length > 0) return true;
            if (!string.IsNullOrEmpty(Lot)) return true;
            return m;


        }
        public QuoteShippingInfo Clone()
        {
            // The base CopyTo fills the address fields on a new QuoteShippingInfo and returns it,
            // so the cast holds. This method hides AddressInfo.Clone rather than overriding it, so
            // a call through an AddressInfo reference copies only the address fields.
            QuoteShippingInfo s = (QuoteShippingInfo)base.CopyTo(new QuoteShippingInfo());
            s.AddressOverride = this.AddressOverride;
            s.ClientShippingRecordID = this.ClientShippingRecordID;
            s.Tag = this.Tag;
            s.AdjustmentFactor = this.AdjustmentFactor;
            s.IntegrationID = this.IntegrationID;
            s.CustomField1 = this.CustomField1;
            s.CustomField2 = this.CustomField2;
            s.CustomField3 = this.CustomField3;
            s.Lot = this.Lot;
            s.ClientChangeShippingID = this.ClientChangeShippingID;
            s.Status = this.Status;
            return s;
        }

        #region Serialization
        public override string GetSerialization()
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder("");
            System.Xml.XmlWriterSettings xs = XmlSettingHelper.GetSettings();
            System.Xml.XmlWriter w = System.Xml.XmlWriter.Create(sb, xs);
            // Unlike the billing class, the address elements have no AddressInfo wrapper, because
            // base.GetSerialization() produces the bare fragment. LoadSerialization therefore
            // passes its own node to the base.
            w.WriteStartElement("QuoteShippingInfo");

            // Numbers are written with the invariant culture, so a factor of 1.5 always appears as
            // "1.5" whatever the machine's settings.
            System.IFormatProvider m_culture = System.Globalization.CultureInfo.InvariantCulture;
            QuoteShippingInfo def = new QuoteShippingInfo();
            w.WriteRaw(base.GetSerialization());

            if (def.ClientShippingRecordID != ClientShippingRecordID)
            {
                w.WriteStartElement("ClientShippingRecordID");
                // Guid.ToString() gives the hyphenated form, which the Guid string constructor
                // accepts on load.
                w.WriteString(ClientShippingRecordID.ToString());
                w.WriteEndElement();
            }


            if (def.AddressOverride != AddressOverride)
            {
                w.WriteStartElement("AddressOverride");
                w.WriteString(AddressOverride.ToString());
                w.WriteEndElement();
            }




            // The comparison with the default 1 is exact, so any other value, however close, is
            // written.
            if (def.AdjustmentFactor != AdjustmentFactor)
            {
                w.WriteStartElement("AdjustmentFactor");
                w.WriteString(AdjustmentFactor.ToString(m_culture));
                w.WriteEndElement();
            }



            if (def.Tag != Tag)
            {
                w.WriteStartElement("Tag");
                w.WriteString(Tag);
                w.WriteEndElement();
            }
            if (def.IntegrationID != IntegrationID)
            {
                w.WriteStartElement("IntegrationID");
                w.WriteString(IntegrationID);
                w.WriteEndElement();
            }


            if (def.CustomField1 != CustomField1)
            {
                w.WriteStartElement("CustomField1");
                w.WriteString(CustomField1);
                w.WriteEndElement();
            }


            if (def.CustomField2 != CustomField2)
            {
                w.WriteStartElement("CustomField2");
                w.WriteString(CustomField2);
                w.WriteEndElement();
            }


            if (def.CustomField3 != CustomField3)
            {
                w.WriteStartElement("CustomField3");
                w.WriteString(CustomField3);
                w.WriteEndElement();
            }
            if (def.Lot != Lot)
            {
                w.WriteStartElement("Lot");
                w.WriteString(Lot);
                w.WriteEndElement();
            }
            if (def.ClientChangeShippingID != ClientChangeShippingID)
            {
                w.WriteStartElement("ClientChangeShippingID");
                w.WriteString(ClientChangeShippingID.ToString());
                w.WriteEndElement();
            }
            if (def.Status != Status)
            {
                w.WriteStartElement("Status");
                w.WriteString(Status.ToString(m_culture));
                w.WriteEndElement();
            }

            w.WriteEndElement();
            w.Flush();
            w.Close();
            return sb.ToString();
        }
        /// <summary>
        /// Parses the text and passes its root element to the node overload; the root's name is not
        /// checked.
        /// </summary>
        public override void LoadSerialization(String serialization)
        {
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);
        }
        public override void LoadSerialization(System.Xml.XmlNode node)
        {
            // AdjustmentFactor is parsed with the culture named by an optional CultureInfo
            // attribute, otherwise the invariant culture. The writer above emits no such
            // attribute, so its output always parses invariantly. An attribute naming a culture
            // that uses a comma as decimal separator would make "1.5" parse to a different value
            // or fail.
            System.IFormatProvider culture = System.Globalization.CultureInfo.InvariantCulture;

            if (node.Attributes != null)
            {
                System.Xml.XmlNode cultureNode;
                cultureNode = node.Attributes.GetNamedItem("CultureInfo");
                if (cultureNode != null)
                    culture = new System.Globalization.CultureInfo(cultureNode.Value, true);
            }

            // The base reads the address elements from this same node, matching how
            // GetSerialization placed them. Fields absent from the XML keep their current values.
            base.LoadSerialization(node);
            System.Xml.XmlNode xn;

            xn = node.SelectSingleNode("ClientShippingRecordID");
            if (xn != null)
            {
                // The Guid constructor throws on text that is not a GUID. AddressOverride below
                // uses Boolean.Parse and Status uses Int32.Parse, which also throw on bad text,
                // unlike the billing class's TryParse.
                ClientShippingRecordID = new Guid(xn.InnerText);
            }

            xn = node.SelectSingleNode("AddressOverride");
            if (xn != null)
            {
                AddressOverride = Boolean.Parse(xn.InnerText);
            }


            xn = node.SelectSingleNode("AdjustmentFactor");
            if (xn != null)
            {
                AdjustmentFactor = float.Parse(xn.InnerText, culture);
            }
            xn = node.SelectSingleNode("Tag");
            if (xn != null)
            {
                Tag = xn.InnerText;
            }
            xn = node.SelectSingleNode("IntegrationID");
            if (xn != null)
            {
                IntegrationID = xn.InnerText;
            }
            xn = node.SelectSingleNode("CustomField1");
            if (xn != null)
            {
                CustomField1 = xn.InnerText;
            }
            xn = node.SelectSingleNode("CustomField2");
            if (xn != null)
            {
                CustomField2 = xn.InnerText;
            }
            xn = node.SelectSingleNode("CustomField3");
            if (xn != null)
            {
                CustomField3 = xn.InnerText;
            }
            xn = node.SelectSingleNode("Lot");
            if (xn != null)
            {
                Lot = xn.InnerText;
            }
            xn = node.SelectSingleNode("ClientChangeShippingID");
            if (xn != null)
            {
                ClientChangeShippingID = new Guid(xn.InnerText);
            }
            xn = node.SelectSingleNode("Status");
            if (xn != null)
            {
                // Int32.Parse here uses the current culture, not the culture resolved above.
                Status = Int32.Parse(xn.InnerText);
            }
        }
        #endregion Serialization

        #region Method Override
        /// <summary>
        /// The method ToString override returns string containing the Name of the QuoteShippingInfo.
        /// </summary>
        /// <returns> A string containing the Name of the QuoteShippingInfo.</returns>
        public override string ToString()
        {
            return Name;
        }
        /// <summary>
        /// This property returns an address string built by combining the properties of QuoteShippingInfo. 
        /// </summary>
        public string AddressString
        {
            get
            {
                string str = "";

                // Builds lines joined by "\n": Name, Address1, Address2 and Address3 (each skipped
                // when empty), a city line, then Phone with no trailing newline. For example, N,
                // A, empty Address2 and Address3, C, S, P, K and T give "N\nA\nC, S  P K\nT".
                // Address2 and Address3 are read for Length, so they must not be null here.
                str = Name + "\n";
                str = str + Address1 + "\n";
                if (Address2.Length > 0) str = str + Address2 + "\n";
                if (Address3.Length > 0) str = str + Address3 + "\n";
                str = str + City + ", " + this.State + "  " + this.PostalCode + " " + Country + "\n";
                str += Phone;

                return str;
            }
        }

        /// <summary>
        /// The method Equals override determines whether two objects are equal.
        /// If the objects are not QuoteShippingInfo, the method returns false.
        /// If either of the object's ClientShippingRecordID is empty then the method returns false.
        /// The method checks whether the the ClientShippingRecordID of both objects are equal 
        /// and returns true or false. 
        /// </summary>
        /// <param name="obj"> The object to compare against this QuoteShippingInfo.</param>
        /// <returns> True if the obj parameter is a QuoteShippingInfo and is equal to this object. Otherwise, false.</returns>
        public override bool Equals(object obj)
        {
            if (!(obj is QuoteShippingInfo))
            {
                return false;
            }

            QuoteShippingInfo inCompariable = (QuoteShippingInfo)obj;
            // A record whose ID is Guid.Empty equals no record, including itself. Two records with
            // the same non-empty ID are equal even when every other field differs.
            if (inCompariable.ClientShippingRecordID == System.Guid.Empty || this.ClientShippingRecordID == System.Guid.Empty)
            {
                return false;
            }

            return inCompariable.ClientShippingRecordID == ClientShippingRecordID;
        }

        /// <summary>
        /// The GetHashCode method works as the hash function for the QuoteShippingInfo class. 
        /// </summary>
        /// <returns>A hash code for the current QuoteShippingInfo.</returns>
        public override int GetHashCode()
        {
            // The hash is derived from ClientShippingRecordID, so two records that Equals calls
            // equal always hash the same.
            return ClientShippingRecordID.GetHashCode();
        }
        #endregion Method Override
        #region Binary Serialization
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            // This class's version goes first, ahead of the base's version and fields.
            writer.WriteOptimized(m_iBinarySerializeVersion);

            base.GetBinarySerialization(writer, true);

            // After the base fields the order is AddressOverride, AdjustmentFactor,
            // ClientShippingRecordID, the string fields, then the two optimized values.
            // LoadBinarySerialization reads in exactly this sequence.
            writer.Write(AddressOverride);
            writer.Write(AdjustmentFactor);
            writer.Write(ClientShippingRecordID);
            writer.Write(IntegrationID);
            writer.Write(Tag);
            writer.Write(CustomField1);
            writer.Write(CustomField2);
            writer.Write(CustomField3);
            writer.Write(Lot);
            // These two use the optimized forms, so the reader must use ReadOptimizedGuid and
            // ReadOptimizedInt32 rather than the plain reads.
            writer.WriteOptimized(ClientChangeShippingID);
            writer.WriteOptimized(Status);

            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);

        }

        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            short iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion)
            {
                throw new System.Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());
            }

            // The base reads its version and thirteen strings from the shared reader without
            // closing it.
            base.LoadBinarySerialization(reader, true);

            AddressOverride = reader.ReadBoolean();
            AdjustmentFactor = reader.ReadSingle();
            ClientShippingRecordID = reader.ReadGuid();
            IntegrationID = reader.ReadString();
            Tag = reader.ReadString();
            CustomField1 = reader.ReadString();
            CustomField2 = reader.ReadString();
            CustomField3 = reader.ReadString();
            Lot = reader.ReadString();
            ClientChangeShippingID = reader.ReadOptimizedGuid();
            Status = reader.ReadOptimizedInt32();
            // Only the outermost call closes the reader, as in the base.
            if (CalledFromParent == false)
            {
                reader.Close();
            }

        }
        #endregion Binary Serialization
    }
}
