/*
 * A list of PricingProfilePreference objects that clones, XML-serializes and generates customer
 * price items for all its members in list order. XML output wraps each member's own element in one
 * PricingProfilePreferences element, and loading builds one new member per child node. Price
 * generation runs the section's own preferences first and then fills gaps from a default list. It
 * uses the backend names that already produced a percentage or an amount to decide which defaults
 * to skip.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;

using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CommonLibrary.Preferences
{
    public class PricingProfilePreferences : ZALDETIA.CommonLibrary.WELLERIABinarySerializationList<ZALDETIA.CommonLibrary.Preferences.PricingProfilePreference>
    {
        private const short m_iBinarySerializeVersion = 1;

        #region Constructors
        public PricingProfilePreferences()
        {

        }
        public PricingProfilePreferences(int capacity) : base(capacity)
        {

        }
        public PricingProfilePreferences(IEnumerable<ZALDETIA.CommonLibrary.Preferences.PricingProfilePreference> list) : base(list)
        {

        }
        #endregion

        #region Protected Properties
        /// <summary>
        /// Supplies this list's binary layout version and element type to the base list class.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }
        protected override Type ChildObjectType
        {
            get
            {
                return typeof(PricingProfilePreference);
            }
        }
        #endregion

        #region Public Methods
        // Serialization Methods
        public PricingProfilePreferences Clone(bool cloneProfile)
        {
            // The capacity is preset to the current count, and each member is cloned, so the copy
            // holds new preference objects.
            PricingProfilePreferences collection = new PricingProfilePreferences(this.Count);

            foreach (PricingProfilePreference preference in this)
                collection.Add(preference.Clone(cloneProfile));

            return collection;
        }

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
            // An empty list writes no element at all, so the parent's XML has no
            // PricingProfilePreferences element and loading leaves its list untouched.
            if (this.Count == 0)
                return;

            myXmlTextWriter.WriteStartElement("PricingProfilePreferences");

            foreach (PricingProfilePreference preference in this)
                preference.GetSerialization(myXmlTextWriter);

            myXmlTextWriter.WriteEndElement();
        }
        public void LoadSerialization(XmlNode rootNode)
        {
            // Every child node becomes a new member, not only elements. A child such as a comment
            // has no element children, so it adds a preference with default values. Members are
            // appended to what the list already holds.
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                PricingProfilePreference preference = new PricingProfilePreference();
                preference.LoadSerialization(node);

                this.Add(preference);
            }
        }
        /// <summary>
        /// Null or empty text makes LoadXml throw XmlException.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument xmldoc = new XmlDocument();
            xmldoc.LoadXml(sXML);
            LoadSerialization(xmldoc.DocumentElement);
        }
        #endregion

        #region Internal Methods
        internal void GenerateCustomerPriceItems(
            MarkupTypes markupType,
            DateTime startDate,
            DateTime endDate,
            int brandID,
            string sectionCodeBackendName,
            PricingProfilePreferences defaultProfilePreferences,
            CustomerPriceItemList listToFill)
        {
            // Keep track of what preferences have been processed so defaults do not doublt up on generated price items
            HashSet<string> usedPreferencesForPercent = new HashSet<string>();
            HashSet<string> usedPreferencesForAmount = new HashSet<string>();

            // Records the backend name of each own preference that produced a percentage or an
            // amount, keeping a separate set for each price type.
            foreach(PricingProfilePreference prefering in this)
            {
                if (prefering.GenerateCustomerPriceItemForPercentage(
                    markupType,
                    startDate,
                    endDate,
                    brandID,
                    sectionCodeBackendName,
                    listToFill))
                        usedPreferencesForPercent.Add(prefering.PreferenceCodeBackendName);

                if (prefering.GenerateCustomerPriceItemForAmount(
                    markupType,
                    startDate,
                    endDate,
                    brandID,
                    sectionCodeBackendName,
                    listToFill))
                        usedPreferencesForAmount.Add(prefering.PreferenceCodeBackendName);
            }

            // Lets process the defaults
            if (defaultProfilePreferences != null)
            {
                // If an own preference named DEFAULT_PROFILE_CODE produced a given price type, no
                // default is used for that price type at all.
                bool checkPercent = !usedPreferencesForPercent.Contains("DEFAULT_PROFILE_CODE");
                bool checkAmount = !usedPreferencesForAmount.Contains("DEFAULT_PROFILE_CODE");
                if (checkPercent || checkAmount)
                {
                    // Example: the own list has A with Percentage 0.1 and no Amount, and the
                    // defaults are A (0.2, Amount 5) and B (0.3). For percentages, A is already
                    // used, so for a discount only B adds 1 - 0.3 = 0.7. For amounts, no name is
                    // used, so default A adds 5.
                    foreach (PricingProfilePreference defaultPreference in defaultProfilePreferences)
                    {
                        if (checkPercent)
                        {
                            if (!usedPreferencesForPercent.Contains(defaultPreference.PreferenceCodeBackendName))
                            {
                                // Results from defaults are not recorded, so two defaults with the
                                // same backend name both generate. When an item for the brand,
                                // section and price type already exists, the default's code is
                                // added to that item instead.
                                defaultPreference.GenerateCustomerPriceItemForPercentage(
                                    markupType,
                                    startDate,
                                    endDate,
                                    brandID,
                                    sectionCodeBackendName,
                                    listToFill);
                            }
                        }

                        if (checkAmount)
                        {
                            if (!usedPreferencesForAmount.Contains(defaultPreference.PreferenceCodeBackendName))
                            {
                                defaultPreference.GenerateCustomerPriceItemForAmount(
                                    markupType,
                                    startDate,
                                    endDate,
                                    brandID,
                                    sectionCodeBackendName,
                                    listToFill);
                            }
                        }
                    }
                }
            }
        }
        #endregion
    }
}
