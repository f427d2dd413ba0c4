/*
 * Groups the pricing preferences of one section code under a discount code ID and display name. It
 * serializes the group to XML and to a versioned binary stream by writing its own fields and then
 * delegating to its PricingProfilePreferences child. When customer prices are built, it hands its
 * section code and the default section's preferences, if any, to that child, which adds items to
 * the caller's list.
 */
using System;
using System.Text;
using System.Xml;

using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CommonLibrary.Preferences
{
    public class PricingProfilePreferenceSection : ZALDETIA.CommonLibrary.WELLERIABinarySerialization
    {
        /// <summary>
        /// Checked on binary load; change it when the binary field order changes.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        #region Constructors
        public PricingProfilePreferenceSection()
        {
            this.DiscountCodeID = Guid.Empty;
            this.SectionCodeBackendName = String.Empty;
            this.SectionCodeDisplayName = String.Empty;
            // Starts with an empty child collection, so loading appends to it and the serializers
            // can call it without creating one first.
            this.ProfilePreferences = new PricingProfilePreferences();
        }
        #endregion

        #region Public Properties
        public Guid DiscountCodeID { get; set; }
        public string SectionCodeBackendName { get; set; }
        public string SectionCodeDisplayName { get; set; }

        // Child collection
        public PricingProfilePreferences ProfilePreferences { get; set; }
        #endregion

        #region Public Methods
        /// <summary>
        /// With cloneProfile false, the copy keeps an empty ID and empty names, and its preferences
        /// are cloned without their SectionDiscountCodeID, so only the preference values carry
        /// over.
        /// </summary>
        public PricingProfilePreferenceSection Clone(bool cloneProfile)
        {
            PricingProfilePreferenceSection section = new PricingProfilePreferenceSection();

            if (cloneProfile)
            {
                section.DiscountCodeID = this.DiscountCodeID;
                section.SectionCodeBackendName = this.SectionCodeBackendName;
                section.SectionCodeDisplayName = this.SectionCodeDisplayName;
            }

            // If the list was set to null, the copy keeps the empty list from its constructor.
            if (this.ProfilePreferences != null)
                section.ProfilePreferences = this.ProfilePreferences.Clone(cloneProfile);

            return section;
        }

        /// <summary>
        /// Linear search that returns the first preference with a matching ID, or null when none
        /// matches or the list is null. Passing Guid.Empty matches any preference whose ID was
        /// never set.
        /// </summary>
        public PricingProfilePreference GetPricingProfilePreference(Guid preferenceDiscountCodeID)
        {
            if (this.ProfilePreferences == null)
                return null;

            foreach (PricingProfilePreference pricingProfilePreference in this.ProfilePreferences)
            {
                if (pricingProfilePreference.PreferenceDiscountCodeID == preferenceDiscountCodeID)
                    return pricingProfilePreference;
            }

            return null;
        }

        // Serialization Methods
        public string GetSerialization()
        {
            StringBuilder xmlSB = new StringBuilder();
            using (XmlWriter myXmlTextWriter = XmlWriter.Create(xmlSB, XmlSettingHelper.GetSettings()))
            {
                this.GetSerialization(myXmlTextWriter);
                myXmlTextWriter.Flush();
            }
            return xmlSB.ToString();
        }
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            // The child collection writes nothing when it is empty, so a section without
            // preferences serializes to just its own fields.
            myXmlTextWriter.WriteStartElement("PricingProfilePreferenceSection");

            if (this.DiscountCodeID != System.Guid.Empty)
            {
                myXmlTextWriter.WriteStartElement("DiscountCodeID");
                myXmlTextWriter.WriteString(this.DiscountCodeID.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(this.SectionCodeBackendName))
            {
                myXmlTextWriter.WriteStartElement("SectionCodeBackendName");
                myXmlTextWriter.WriteString(this.SectionCodeBackendName);
                myXmlTextWriter.WriteEndElement();
            }
            if (!string.IsNullOrEmpty(this.SectionCodeDisplayName))
            {
                myXmlTextWriter.WriteStartElement("SectionCodeDisplayName");
                myXmlTextWriter.WriteString(this.SectionCodeDisplayName);
                myXmlTextWriter.WriteEndElement();
            }

            // Child objects
            this.ProfilePreferences.GetSerialization(myXmlTextWriter);

            myXmlTextWriter.WriteEndElement();
        }
        public void LoadSerialization(XmlNode rootNode)
        {
            // Elements are matched by name. The PricingProfilePreferences element is handed to the
            // existing collection, which appends, so loading into a non-empty section adds
            // duplicates.
            foreach (XmlNode Node in rootNode.ChildNodes)
            {
                if (Node.NodeType == XmlNodeType.Element)
                {
                    switch (Node.Name)
                    {
                        case "DiscountCodeID":
                            // A malformed GUID throws FormatException and stops the load.
                            this.DiscountCodeID = new Guid(Node.InnerText);
                            break;
                        case "SectionCodeBackendName":
                            this.SectionCodeBackendName = Node.InnerText;
                            break;
                        case "SectionCodeDisplayName":
                            this.SectionCodeDisplayName = Node.InnerText;
                            break;

                        // Child objects
                        case "PricingProfilePreferences":
                            this.ProfilePreferences.LoadSerialization(Node);
                            break;
                    }
                }
            }
        }
        /// <summary>
        /// Unlike PricingProfilePreference, this overload has no empty check, so LoadXml throws
        /// XmlException on empty text.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument xmldoc = new XmlDocument();
            xmldoc.LoadXml(sXML);
            LoadSerialization(xmldoc.DocumentElement);
        }

        // Binary Serialization Methods
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            // Write order is version, ID, backend name, display name, then the child list;
            // LoadBinarySerialization reads the fields back in the same order.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(this.DiscountCodeID);
            writer.Write(this.SectionCodeBackendName);
            writer.Write(this.SectionCodeDisplayName);

            // Child objects
            this.ProfilePreferences.GetBinarySerialization(writer);

            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            // A different stored version throws before any field is read.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw (new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage()));
            }

            this.DiscountCodeID = reader.ReadOptimizedGuid();
            this.SectionCodeBackendName = reader.ReadString();
            this.SectionCodeDisplayName = reader.ReadString();

            // Child objects
            this.ProfilePreferences.LoadBinarySerialization(reader);

            // Closes the reader only when this section is the outermost object being read.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion

        #region Internal Methods
        /// <summary>
        /// Every item produced, including those from defaults, is tagged with this section's
        /// SectionCodeBackendName. A null default section means no defaults are applied.
        /// </summary>
        internal void GenerateCustomerPriceItems(
            MarkupTypes markupType,
            DateTime startDate,
            DateTime endDate,
            int brandID,
            PricingProfilePreferenceSection defaultProfilePreferenceSection,
            CustomerPriceItemList listToFill)
        {
            this.ProfilePreferences.GenerateCustomerPriceItems(
                markupType,
                startDate,
                endDate,
                brandID,
                this.SectionCodeBackendName,
                defaultProfilePreferenceSection == null ? null : defaultProfilePreferenceSection.ProfilePreferences,
                listToFill);
        }
        #endregion
    }
}
