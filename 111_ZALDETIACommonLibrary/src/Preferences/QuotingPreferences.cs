/*
 * Holds a quote's pricing and preference settings and moves them between objects, XML text and a
 * binary stream. The settings are tax rates, margin, markup, freight and labor figures, a
 * disclaimer, a pricing profile ID, and four lists: configurator preferences, discount codes,
 * customer list price codes and touch times. A freshly constructed instance is the baseline:
 * Merge, HasData and the XML writer each build one, and they treat any scalar equal to it as
 * unset, so default values are neither merged nor written. Static translation methods walk two
 * shared XML strings, PrefsTranslationXml first and GCsTranslationXml as fallback, to rename
 * preference questions and answers in either direction. The binary writer and reader must keep
 * their field order in step.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using WeltaRia.WebCommon;
using System.Globalization;

namespace ZALDETIA.CommonLibrary.Preferences
{
    /// <summary>
    /// Summary description for clsQuotingPreferences
    /// </summary>
    public class QuotingPreferences : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written first into the binary stream and compared by LoadBinarySerialization, so
        /// changing it makes binary data written under the old value throw on load.
        /// </summary>
        private const int m_iBinarySerializeVersion = 1;
        private const int SerializationVersion = 1;
        /// <summary>
        /// Static, so it is shared by every instance and thread. While it is null or empty,
        /// TranslatePreferenceList returns its input unchanged and the grille lookup goes straight
        /// to GCsTranslationXml. Its root element is expected to be Preferences.
        /// </summary>
        public static string PrefsTranslationXml;
        /// <summary>
        /// Fallback translation source with a GlobalChange root. It is consulted only after a
        /// lookup in PrefsTranslationXml finds no match, and TranslatePreferenceList does not
        /// consult it at all while PrefsTranslationXml is empty.
        /// </summary>
        public static string GCsTranslationXml;

        #region Properties
        /// <summary>
        /// Merge matches these entries by Name together with GroupName. A non-empty list alone is
        /// enough for HasData to report data even when every scalar is at its default.
        /// </summary>
        public clsPreferencesList ConfiguratorPreferences { get; set; }
        /// <summary>
        /// Merge matches discount codes by ID alone. HasData counts them only when asked about
        /// serialization.
        /// </summary>
        public DiscountCodeList DiscountCodes { get; set; }
        /// <summary>
        /// Uses the same ID matching as DiscountCodes but is merged independently of that list.
        /// </summary>
        public DiscountCodeList CustomerListPriceCodes { get; set; }
        /// <summary>
        /// Merge identifies touch times by ComponentID, ProblemID and ServiceID together.
        /// </summary>
        public LineItemTouchTimeList TouchTimes { get; set; }

        /// <summary>
        /// Tax1 and Tax2 are double while the other amounts and percentages are float. This decides
        /// which TryParse overload and which ReadDouble or ReadSingle call loads each field back.
        /// </summary>
        public double Tax1 { get; set; }
        public double Tax2 { get; set; }
        public float MarginAmt { get; set; }
        public float MarginPct { get; set; }
        public float CPCMarkupAmt { get; set; }
        public float CPCMarkupPct { get; set; }
        public float TwoStepMarkupAmt { get; set; }
        public float TwoStepMarkupPct { get; set; }
        public float FreightAmt { get; set; }
        public float FreightPct { get; set; }
        public bool FreightTaxable { get; set; }
        public float LaborAmt { get; set; }
        public float LaborPct { get; set; }
        public bool LaborTaxable { get; set; }
        /// <summary>
        /// Stored as its integer value in both the XML and binary forms.
        /// </summary>
        public MarkupTypes MarkupType { get; set; }
        public string Disclaimer { get; set; }
        public MarkupTypes MarkupTypeFromDealerPoint { get; set; }
        /// <summary>
        /// Null is the default. HasData, Merge and the XML writer therefore treat a null ID as
        /// unset, and an incoming null in Merge cannot clear an ID already held.
        /// </summary>
        public int? PricingProfileID { get; set; }

        /// <summary>
        /// Static backing field, so the flag is shared by all instances rather than stored per
        /// object.
        /// </summary>
        private static bool m_bCheckForTranslation = false;
        public static bool CheckForTranslation
        {
            get { return m_bCheckForTranslation; }
            set { m_bCheckForTranslation = value; }
        }
        #endregion

        #region Constructor
        /// <summary>
        /// These values define "unset". Merge, HasData and GetSerialization(XmlWriter) each create
        /// a new instance and compare against it, so changing a default here changes which values
        /// are merged, reported as data and written to XML. The lists start empty rather than null,
        /// and Merge and the XML writer read their Count directly.
        /// </summary>
        public QuotingPreferences()
        {
            ConfiguratorPreferences = new clsPreferencesList();
            DiscountCodes = new DiscountCodeList();
            CustomerListPriceCodes = new DiscountCodeList();

            Tax1 = Tax2 = 0;
            MarginAmt = MarginPct = 0.0f;
            CPCMarkupAmt = CPCMarkupPct = 0.0f;
            TwoStepMarkupAmt = TwoStepMarkupPct = 0.0f;
            FreightAmt = FreightPct = 0.0f;
            LaborAmt = LaborPct = 0.0f;
            FreightTaxable = LaborTaxable = false;
            MarkupType = MarkupTypes.Neither;
            Disclaimer = string.Empty;
            TouchTimes = new LineItemTouchTimeList();
            MarkupTypeFromDealerPoint = MarkupTypes.Neither;
            PricingProfileID = null;
        }
        #endregion

        #region Functions

        #region Public Functions
        /// <summary>
        /// Merge preferences from the given one to this one, updating only fields that have changed from the default.
        /// NOTE: This assumes no translation needs to take place.
        /// </summary>
        /// <param name="preferences"></param>
        public void Merge(QuotingPreferences preferences)
        {
            // A null source leaves this instance unchanged instead of throwing.
            if (preferences == null)
            {
                return;
            }

            bool bFound;
            // Only the first iCount entries, the ones present before the merge, are searched.
            // Entries appended during the loop are not matched against later incoming items, so
            // two new incoming entries with the same Name and GroupName are both appended.
            int iCount = this.ConfiguratorPreferences.Count;

            //EO variable shared for checking if preferences differ from default
            QuotingPreferences oDefault = new QuotingPreferences();

            //preferences
            foreach (clsPreferences oPref in preferences.ConfiguratorPreferences)
            {
                bFound = false;
                // Linear search, so merging a list costs roughly the product of the two list
                // lengths.
                for (int i = 0; i < iCount; i++)
                {
                    // A match replaces the whole element at that index and keeps its position in
                    // the list.
                    if (this.ConfiguratorPreferences[i].Name == oPref.Name && this.ConfiguratorPreferences[i].GroupName == oPref.GroupName)
                    {
                        this.ConfiguratorPreferences[i] = oPref;
                        bFound = true;
                        break;
                    }
                }//--for

                // An incoming preference with no existing match goes to the end of the list.
                if (!bFound)
                {
                    this.ConfiguratorPreferences.Add(oPref);
                }
            }//--foreach oPref

            //Discount Codes
            iCount = this.DiscountCodes.Count;
            // Same replace-or-append pattern keyed on ID, again searching only the codes that were
            // present before the merge began.
            foreach (DiscountCode oCode in preferences.DiscountCodes)
            {
                bFound = false;
                for (int i = 0; i < iCount; i++)
                {
                    if (this.DiscountCodes[i].ID == oCode.ID)
                    {
                        this.DiscountCodes[i] = oCode;
                        bFound = true;
                        break;
                    }
                }//--for

                if (!bFound)
                {
                    this.DiscountCodes.Add(oCode);
                }
            }//--foreach oCode

            //List Price Codes
            iCount = this.CustomerListPriceCodes.Count;
            // Customer list price codes get the same ID-keyed treatment, searched only within this
            // list.
            foreach (DiscountCode oCode in preferences.CustomerListPriceCodes)
            {
                bFound = false;
                for (int i = 0; i < iCount; i++)
                {
                    if (this.CustomerListPriceCodes[i].ID == oCode.ID)
                    {
                        this.CustomerListPriceCodes[i] = oCode;
                        bFound = true;
                        break;
                    }
                }//--for

                if (!bFound)
                {
                    this.CustomerListPriceCodes.Add(oCode);
                }
            }//--foreach oCode

            //Touch Times
            iCount = this.TouchTimes.Count;
            // For touch times, all three of ComponentID, ProblemID and ServiceID must be equal
            // before an existing entry is replaced.
            foreach (LineItemTouchTime oItem in preferences.TouchTimes)
            {
                bFound = false;
                for (int i = 0; i < iCount; i++)
                {
                    LineItemTouchTime oFromCache = TouchTimes[i];
                    if (oFromCache.ComponentID == oItem.ComponentID &&
                        oFromCache.ProblemID == oItem.ProblemID &&
                        oFromCache.ServiceID == oItem.ServiceID)
                    {
                        this.TouchTimes[i] = oItem;
                        bFound = true;
                        break;
                    }
                }//--for

                if (!bFound)
                {
                    this.TouchTimes.Add(oItem);
                }
            }//--foreach oItem

            //preset preferences
            if (preferences.Disclaimer != oDefault.Disclaimer)
            {
                // An incoming empty Disclaimer equals the default, so the current text stays in
                // place.
                this.Disclaimer = preferences.Disclaimer;
            }
            if (preferences.MarginAmt != oDefault.MarginAmt)
            {
                this.MarginAmt = preferences.MarginAmt;
            }
            // Each scalar is copied only when the incoming value differs from the constructor
            // default. For example, with this.MarginPct at 10 and preferences.MarginPct at 0, the
            // check 0 != 0 fails and MarginPct stays 10.
            if (preferences.MarginPct != oDefault.MarginPct)
            {
                this.MarginPct = preferences.MarginPct;
            }
            // Float and double fields are compared with exact equality, so any nonzero value,
            // however small, counts as changed and is copied.
            if (preferences.Tax1 != oDefault.Tax1)
            {
                this.Tax1 = preferences.Tax1;
            }
            if (preferences.Tax2 != oDefault.Tax2)
            {
                this.Tax2 = preferences.Tax2;
            }
            if (preferences.FreightAmt != oDefault.FreightAmt)
            {
                this.FreightAmt = preferences.FreightAmt;
            }
            if (preferences.FreightPct != oDefault.FreightPct)
            {
                this.FreightPct = preferences.FreightPct;
            }
            if (preferences.LaborAmt != oDefault.LaborAmt)
            {
                this.LaborAmt = preferences.LaborAmt;
            }
            if (preferences.LaborPct != oDefault.LaborPct)
            {
                this.LaborPct = preferences.LaborPct;
            }
            // Booleans default to false, so only true is carried over; a source holding false
            // cannot turn off a true flag here.
            if (preferences.LaborTaxable != oDefault.LaborTaxable)
            {
                this.LaborTaxable = preferences.LaborTaxable;
            }
            if (preferences.FreightTaxable != oDefault.FreightTaxable)
            {
                this.FreightTaxable = preferences.FreightTaxable;
            }
            // MarkupType is copied unless the source holds Neither, the default.
            if (preferences.MarkupType != oDefault.MarkupType)
            {
                this.MarkupType = preferences.MarkupType;
            }
            if (preferences.CPCMarkupAmt != oDefault.CPCMarkupAmt)
            {
                this.CPCMarkupAmt = preferences.CPCMarkupAmt;
            }
            if (preferences.CPCMarkupPct != oDefault.CPCMarkupPct)
            {
                this.CPCMarkupPct = preferences.CPCMarkupPct;
            }
            if (preferences.MarkupTypeFromDealerPoint != oDefault.MarkupTypeFromDealerPoint)
            {
                this.MarkupTypeFromDealerPoint = preferences.MarkupTypeFromDealerPoint;
            }
            if (preferences.TwoStepMarkupAmt != oDefault.TwoStepMarkupAmt)
            {
                this.TwoStepMarkupAmt = preferences.TwoStepMarkupAmt;
            }
            if (preferences.TwoStepMarkupPct != oDefault.TwoStepMarkupPct)
            {
                this.TwoStepMarkupPct = preferences.TwoStepMarkupPct;
            }
            // Comparing int? values with != treats null as equal only to null. Any non-null ID,
            // including 0, is therefore copied, while a null source keeps the current ID.
            if (preferences.PricingProfileID != oDefault.PricingProfileID)
            {
                this.PricingProfileID = preferences.PricingProfileID;
            }
        }

        /// <summary>
        /// Check to see that we have something to export for the 
        /// serialized data of these preferences
        /// </summary>
        /// <param name="ForSerialization">
        /// This parameter is used to help when serializing just the preferences
        /// these are not setup to serialze the ListPriceCodes so if they have
        /// quote specific values that should be saved, they will not get saved
        /// if we don't do a check for them, so we perform that check here
        /// </param>
        /// <returns></returns>
        public bool HasData(bool ForSerialization)
        {
            // A new instance supplies the default values that the checks below compare against.
            QuotingPreferences oDefault = new QuotingPreferences();
            
            // With ForSerialization set, the quote-level fields also count as data: discount
            // codes, list price codes, CPC and two-step markups, touch times and
            // MarkupTypeFromDealerPoint. Without it they are ignored, so an instance holding only
            // discount codes reports false.
            if (ForSerialization)//CustomerListPriceCodes no supposed to care about
            {
                //discount codes is spacific to quote
                if ((this.DiscountCodes != null) && this.DiscountCodes.Count > 0) { return true; }

                // Null lists count as empty in these checks.
                if (CustomerListPriceCodes != null && CustomerListPriceCodes.Count > 0)
                {
                    return true;
                }
                if (this.CPCMarkupAmt != oDefault.CPCMarkupAmt) { return true; }
                if (this.CPCMarkupPct != oDefault.CPCMarkupPct) { return true; }
                if (this.TwoStepMarkupAmt != oDefault.TwoStepMarkupAmt) { return true; }
                if (this.TwoStepMarkupPct != oDefault.TwoStepMarkupPct) { return true; }
                if ((this.TouchTimes != null) && this.TouchTimes.Count > 0) { return true; }
                if (this.MarkupTypeFromDealerPoint != oDefault.MarkupTypeFromDealerPoint) { return true; }
            }

            // From here on the checks apply in both modes. The first difference returns true, so
            // the order of checks only affects how soon the method exits.
            if ((this.ConfiguratorPreferences != null) && this.ConfiguratorPreferences.Count > 0) { return true; }
            if (this.Tax1 != oDefault.Tax1) { return true; }
            if (this.Tax2 != oDefault.Tax2) { return true; }
            if (this.MarginAmt != oDefault.MarginAmt) { return true; }
            if (this.MarginPct != oDefault.MarginPct) { return true; }
            if (this.FreightAmt != oDefault.FreightAmt) { return true; }
            if (this.FreightPct != oDefault.FreightPct) { return true; }
            if (this.LaborAmt != oDefault.LaborAmt) { return true; }
            if (this.LaborPct != oDefault.LaborPct) { return true; }
            if (this.FreightTaxable != oDefault.FreightTaxable) { return true; }
            if (this.LaborTaxable != oDefault.LaborTaxable) { return true; }
            if (this.MarkupType != oDefault.MarkupType) { return true; }
            if (this.Disclaimer != oDefault.Disclaimer) { return true; }
            if (this.PricingProfileID != oDefault.PricingProfileID) { return true; }
            // Reached only when every checked list is null or empty and every checked scalar
            // equals its default. GetSerialization() relies on this to return an empty string.
            return false;
        }

        /// <summary>
        /// There is an XML file that was created that contains the name of the group question 
        /// (older version Paradigm) translations (the default is the language that Paradigm was designed in) 
        /// This function returns the translate value for this using the translation xml string that was provided 
        /// during the creation of this object.
        /// </summary>
        /// <returns></returns>
        public static string TryGetTranslatedGrilleTypeOrPatternName(bool isGrillType)
        {
            // The pattern question is the default; isGrillType switches the lookup to the type
            // question.
            string untranslatedName = "Grille Pattern";
            if (isGrillType)
            {
                untranslatedName = "Grille Type";
            }

            string name = untranslatedName;

            XmlNode selectedXmlNode = null;
            // The preferences translation is tried first. When it is null or empty, nothing is
            // parsed and selectedXmlNode stays null, which sends control to the GlobalChange
            // fallback.
            string xml = PrefsTranslationXml;
            if (string.IsNullOrEmpty(xml) == false)
            {
                XmlDocument oXmlDoc1 = new XmlDocument();
                // LoadXml throws on malformed text, and the document is parsed again on every
                // call.
                oXmlDoc1.LoadXml(xml);

                // Selects the first Question whose UntranslatedName equals the chosen literal,
                // inside a Header whose UntranslatedName is Grilles, in any group.
                // untranslatedName is one of two fixed literals, so it cannot break the quoted
                // XPath string.
                selectedXmlNode = oXmlDoc1.SelectSingleNode("/Preferences/Groups/Group/Headers/Header[UntranslatedName='Grilles']/Questions/Question[UntranslatedName='" + untranslatedName + "']");
            }

            if (selectedXmlNode != null)
            {
                // The result is the text of the question's first child, so the translation XML
                // must put the wanted name first under Question.
                name = selectedXmlNode.FirstChild.InnerText;
            }
            else
            {
                // Fallback lookup along the same path under a GlobalChange root.
                xml = GCsTranslationXml;
                if (string.IsNullOrEmpty(xml) == false)
                {
                    XmlDocument oXmlDoc2 = new XmlDocument();
                    oXmlDoc2.LoadXml(xml);

                    selectedXmlNode = oXmlDoc2.SelectSingleNode("/GlobalChange/Groups/Group/Headers/Header[UntranslatedName='Grilles']/Questions/Question[UntranslatedName='" + untranslatedName + "']");

                    if (selectedXmlNode != null)
                    {
                        name = selectedXmlNode.FirstChild.InnerText;
                    }
                }
            }

            // If neither document yields a node, the untranslated literal itself is returned.
            return name;
        }

        /// <summary>
        /// Used by the Local DataManger to transate preference list in the Defaults Data Load File
        /// </summary>
        /// <param name="oUserPrefList"></param>
        /// <returns></returns>
        public static string TranslatePreferenceList(string oUserPrefList, bool translateToAppCulture)
        {
            // Round-trips through clsPreferencesList: parse the serialized list, translate it,
            // then serialize the result. Even when nothing is translated, the output is the
            // reserialized parsed list rather than the original string.
            clsPreferencesList oCustomerPrefsList = new clsPreferencesList();
            oCustomerPrefsList.LoadSerialization(oUserPrefList);
            return TranslatePreferenceList(oCustomerPrefsList, translateToAppCulture).GetSerialization();
        }

        /// <summary>
        /// Builds a new list in the original order. Each preference is replaced by a translated
        /// copy when PrefsTranslationXml, or failing that GCsTranslationXml, has a matching entry,
        /// and the original object is kept otherwise. translateToAppCulture picks the direction and
        /// is passed to both the matcher and CreateTranslatedUserPref.
        /// </summary>
        public static clsPreferencesList TranslatePreferenceList(clsPreferencesList oUserPrefList, bool translateToAppCulture)
        {
            string xml = PrefsTranslationXml;

            clsPreferencesList oRtnList = null;

            // Do nothing if empty
            if ((oUserPrefList == null) || (oUserPrefList.Count == 0) || string.IsNullOrEmpty(xml))
            {
                // With nothing to translate, or nothing to translate with, the input object itself
                // is returned. A null input therefore yields null, and callers get back the same
                // list, not a copy.
                oRtnList = oUserPrefList;
            }
            else
            {
                // The GlobalChange document object is created once here but loaded separately for
                // each preference below.
                XmlDocument oXmlDoc = new XmlDocument();
                XmlDocument oGCXmlDoc = new XmlDocument();
                oXmlDoc.LoadXml(xml);
                oRtnList = new clsPreferencesList();

                // The document's FirstChild must be the Preferences or GlobalChange element. Any
                // other first node, such as an XML declaration, falls to the matcher's default
                // case and matches nothing.
                foreach (clsPreferences pref in oUserPrefList)
                {
                    clsPreferences oNewPref = null;

                    // Try to translate from the preferences xml.
                    XmlNode oXmlNode = PrefListMatchXML(pref, oXmlDoc.FirstChild, translateToAppCulture);

                    // If we didn't find it in the preferences we need to check the Global Change
                    if (oXmlNode != null)
                    {
                        // The matcher returns the Header node holding the match, and
                        // CreateTranslatedUserPref starts its descent from that Header.
                        oNewPref = CreateTranslatedUserPref(pref, oXmlNode, translateToAppCulture);
                    }
                    else if (!string.IsNullOrEmpty(GCsTranslationXml))
                    {
                        // The GlobalChange XML is parsed again for every preference the
                        // preferences XML did not match; LoadXml replaces the document's previous
                        // content.
                        oGCXmlDoc.LoadXml(GCsTranslationXml);
                        oXmlNode = PrefListMatchXML(pref, oGCXmlDoc.FirstChild, translateToAppCulture);
                        if (oXmlNode != null)
                        {
                            oNewPref = CreateTranslatedUserPref(pref, oXmlNode, translateToAppCulture);
                        }
                    }

                    // Exactly one entry is added per input preference, so the result keeps the
                    // input's count and order.
                    if (oNewPref != null)
                    {
                        oRtnList.Add(oNewPref);
                    }
                    else
                    {
                        oRtnList.Add(pref);
                    }
                }
            }

            return oRtnList;
        }

        /// <summary>
        /// Clone the Quoting Prefences
        /// </summary>
        /// <returns></returns>
        public QuotingPreferences Clone()
        {
            // Starting from a fresh instance means a list that is null here stays as the new empty
            // list in the clone rather than becoming null.
            QuotingPreferences clone = new QuotingPreferences();
            clone.Tax1 = this.Tax1;
            clone.Tax2 = this.Tax2;
            clone.MarkupType = this.MarkupType;
            clone.MarkupTypeFromDealerPoint = this.MarkupTypeFromDealerPoint;
            clone.CPCMarkupAmt = this.CPCMarkupAmt;
            clone.CPCMarkupPct = this.CPCMarkupPct;
            clone.FreightAmt = this.FreightAmt;
            clone.FreightPct = this.FreightPct;
            clone.LaborAmt = this.LaborAmt;
            clone.LaborPct = this.LaborPct;
            clone.MarginAmt = this.MarginAmt;
            clone.MarginPct = this.MarginPct;
            clone.TwoStepMarkupAmt = this.TwoStepMarkupAmt;
            clone.TwoStepMarkupPct = this.TwoStepMarkupPct;
            clone.LaborTaxable = this.LaborTaxable;
            clone.FreightTaxable = this.FreightTaxable;
            clone.Disclaimer = this.Disclaimer;
            clone.PricingProfileID = this.PricingProfileID;
            
            //fields we check for changes
            if (this.DiscountCodes != null)
            {
                // The two code lists are rebuilt through the DiscountCodeList constructor that
                // takes the source list, so the clone gets its own list objects.
                clone.DiscountCodes = new DiscountCodeList(this.DiscountCodes);
            }
            if (this.CustomerListPriceCodes != null)
            {
                clone.CustomerListPriceCodes = new DiscountCodeList(this.CustomerListPriceCodes);
            }
            if (this.TouchTimes != null)
            {
                clone.TouchTimes = this.TouchTimes.Clone();
            }
            if (this.ConfiguratorPreferences != null)
            {
                // The configurator list is cloned with this list's own UseOverrideName setting
                // passed through.
                clone.ConfiguratorPreferences = this.ConfiguratorPreferences.CloneMe(this.ConfiguratorPreferences.UseOverrideName);
            }

            return clone;
        }
        #endregion

        #region Private Functions
        #region Translation methods
        /// <summary>
        /// Recursive matcher that dispatches on the element name. It walks Preferences or
        /// GlobalChange, then Groups, Group, Headers and Header, down to Name or UntranslatedName
        /// elements, and returns the Header that holds the match, or null. translatingXml false
        /// lets only Name elements match, and true lets only UntranslatedName elements match. The
        /// roots and each Group descend only into their first child, so Groups and Headers must
        /// come first there.
        /// </summary>
        private static XmlNode PrefListMatchXML(clsPreferences oUserPref, XmlNode oXmlNode, bool translatingXml) 
        {
            XmlNode oMatch = null;

            switch (oXmlNode.Name)
            {
                case "Preferences":
                    oMatch = PrefListMatchXML(oUserPref, oXmlNode.FirstChild, translatingXml);
                    break;
                case "GlobalChange":
                    oMatch = PrefListMatchXML(oUserPref, oXmlNode.FirstChild, translatingXml);
                    break;
                // A Group is entered only when its first attribute equals the preference's
                // GroupName and its second equals BrandID as text. Attributes are read by
                // position, so their order in the XML matters.
                case "Group":
                    // Look for the Group name and Brand ID
                    if (oXmlNode.Attributes[0].Value != oUserPref.GroupName)
                        break;
                    else if (oXmlNode.Attributes[1].Value != oUserPref.BrandID.ToString())
                        break;
                    oMatch = PrefListMatchXML(oUserPref, oXmlNode.FirstChild, translatingXml);
                    break;
                // Children are tried in document order and the first non-null match ends the
                // search, so an earlier Group or Header wins over later duplicates.
                case "Groups":
                case "Headers":
                    foreach(XmlNode oChildNode in oXmlNode.ChildNodes)
                    {
                        oMatch = PrefListMatchXML(oUserPref, oChildNode, translatingXml);
                        if (oMatch != null)
                            break;
                    }
                    break;
                // Four mutually exclusive routes, chosen by direction and by whether the
                // preference has a HeaderName. Each one returns the Header node itself, not the
                // inner element that matched.
                case "Header":
                    // Not translating, with a header name: the Header's first child is tested, and
                    // it matches through the Name case when HeaderName equals its text.
                    if (!translatingXml && !string.IsNullOrEmpty(oUserPref.HeaderName) && PrefListMatchXML(oUserPref, oXmlNode.FirstChild, translatingXml) != null)
                    {
                        oMatch = oXmlNode;
                    }
                    else if (!translatingXml && string.IsNullOrEmpty(oUserPref.HeaderName) 
                        && oXmlNode.SelectSingleNode("Questions") != null)
                    {
                        // look for match in any "Question" nodes not in a header (Miscellaneous questions headers only)
                        foreach (XmlNode oXmlQuestionNode in oXmlNode.SelectNodes("Questions/Question"))
                        {
                            // Not translating, with no header name: each question's first child is
                            // tested, so a plain question matches when its leading element is a
                            // Name whose text equals the preference Name.
                            if (PrefListMatchXML(oUserPref, oXmlQuestionNode.FirstChild, translatingXml) != null)
                            {
                                oMatch = oXmlNode;
                                break;
                            }
                        }
                    }
                    else if (translatingXml && !string.IsNullOrEmpty(oUserPref.HeaderName) 
                        && oXmlNode.ChildNodes.Count > 1 
                        && PrefListMatchXML(oUserPref, oXmlNode.ChildNodes[1], translatingXml) != null)
                    {
                        // Translating, with a header name: the Header's second child is tested
                        // instead, matching through the UntranslatedName case. A Header with a
                        // single child cannot match this way.
                        oMatch = oXmlNode;
                    }
                    else if (translatingXml && string.IsNullOrEmpty(oUserPref.HeaderName) 
                        && oXmlNode.SelectSingleNode("Questions/Question") != null)
                    {
                        // look for misc headers
                        foreach (XmlNode oXmlQuestionNode in oXmlNode.SelectNodes("Questions/Question"))
                        {
                            // Translating, with no header name: only questions that have an
                            // UntranslatedName child are checked, and that child's text is
                            // compared with the preference Name.
                            if (oXmlQuestionNode.SelectSingleNode("UntranslatedName") != null && 
                                PrefListMatchXML(oUserPref, oXmlQuestionNode.SelectSingleNode("UntranslatedName"), translatingXml) != null)
                            {
                                oMatch = oXmlNode;
                                break;
                            }
                        }
                    }
                    break;
                case "Name":
                    // With a HeaderName the element text is compared with the header name,
                    // otherwise with the question Name. This case can match only when
                    // translatingXml is false.
                    if (!string.IsNullOrEmpty(oUserPref.HeaderName))
                    {
                        // New Class, Check the HeaderName
                        if (oUserPref.HeaderName == oXmlNode.InnerText && !translatingXml)
                        {
                            oMatch = oXmlNode;
                        }
                    }
                    else
                    {
                        // Old Group Questions, check the name
                        if (!translatingXml && oUserPref.Name == oXmlNode.InnerText)
                        {
                            oMatch = oXmlNode;
                        }
                    }
                    break;
                case "UntranslatedName":
                    // Mirror of the Name case, matching only when translatingXml is true.
                    if (!string.IsNullOrEmpty(oUserPref.HeaderName))
                    {
                        // New Class, Check the HeaderName
                        if (oUserPref.HeaderName == oXmlNode.InnerText && translatingXml)
                        {
                            oMatch = oXmlNode;
                        }
                    }
                    else
                    {
                        // Old Group Questions, check the name
                        if (translatingXml && oUserPref.Name == oXmlNode.InnerText)
                        {
                            oMatch = oXmlNode;
                        }
                    }
                    break;
                // Answers, Questions and any other element names produce no match at this level.
                default:
                    break;
            }//--switch
            return oMatch;
        }//--PrefListMatchXML

        /// <summary>
        /// Recursively builds a translated preference from the Header node found by
        /// PrefListMatchXML, descending through Header, Questions, Question, Answers and Answer. It
        /// returns null when nothing below matched, except at Header level, which substitutes the
        /// input preference. For question names, bTranslateUserPrefs true maps the second child's
        /// text to the first child's, and false maps the first to the second.
        /// </summary>
        public static clsPreferences CreateTranslatedUserPref(clsPreferences oUserPref, XmlNode oXmlNode, bool bTranslateUserPrefs)
        {
            clsPreferences oTranlatedPref = null;

            if (oXmlNode != null)
            {
                switch (oXmlNode.Name)
                {
                    case "Header":
                        oTranlatedPref = CreateTranslatedUserPref(oUserPref, oXmlNode.SelectSingleNode("Questions"), bTranslateUserPrefs);
                        // The header name is rewritten only when a copy was produced and the
                        // preference had a header name: to the Header's second child when not
                        // translating, and to its first child when translating.
                        if (oTranlatedPref != null && !string.IsNullOrEmpty(oUserPref.HeaderName) && oTranlatedPref != oUserPref && !bTranslateUserPrefs)
                        {
                            oTranlatedPref.HeaderName = oXmlNode.ChildNodes[1].InnerText;
                        }
                        else if ((oTranlatedPref != null && !string.IsNullOrEmpty(oUserPref.HeaderName) && oTranlatedPref != oUserPref) 
                            && bTranslateUserPrefs)
                        {
                            // Set to untranslated name, so we can save the preferences in the database.
                            oTranlatedPref.HeaderName = oXmlNode.FirstChild.InnerText;
                        }

                        // Nothing under this Header matched, so the original preference comes back
                        // and TranslatePreferenceList adds it as it is.
                        if (oTranlatedPref == null)
                        {
                            oTranlatedPref = oUserPref;
                        }

                        break;
                    case "Questions":
                        // Questions are tried in order, and the first one that produces a result
                        // wins.
                        for (int i = 0; i < oXmlNode.ChildNodes.Count; i++)
                        {
                            oTranlatedPref = CreateTranslatedUserPref(oUserPref, oXmlNode.ChildNodes[i], bTranslateUserPrefs);
                            if (oTranlatedPref != null)
                                break;
                        }
                        break;
                    case "Question":
                        // A Question needs at least two children, read by position: first the
                        // untranslated name, then the translated name. A single-child Question is
                        // skipped.
                        if (oXmlNode.ChildNodes.Count > 1)
                        {
                            string untranslatedName = oXmlNode.FirstChild.InnerText;
                            string translatedName = oXmlNode.ChildNodes[1].InnerText;
                            string checkName;
                            string newName;
                            // The direction picks which name must equal the preference Name and
                            // which name replaces it. For example, with children Width and Breite
                            // and bTranslateUserPrefs false, a preference named Width becomes
                            // Breite; with it true, a preference named Breite becomes Width.
                            if (bTranslateUserPrefs)
                            {
                                checkName = translatedName;
                                newName = untranslatedName;
                            }
                            else
                            {
                                checkName = untranslatedName;
                                newName = translatedName;
                            }
                            if (checkName == oUserPref.Name)
                            {
                                string questionType = "";
                                // A missing QuestionType element leaves the type empty, which
                                // selects the answer-translating branch below.
                                if (oXmlNode.SelectSingleNode("QuestionType") != null)
                                {
                                    questionType = oXmlNode.SelectSingleNode("QuestionType").InnerText;
                                }
                                bool isMisc = ("1".Equals(questionType));
                                bool isNumeric = ("2".Equals(questionType));
                                if (isNumeric)
                                {
                                    // Numeric question, so no translation is needed for the answer
                                    oTranlatedPref = CloneForTranslation(oUserPref);
                                    // Only the name changes; AnswerName and AnswerValue keep the
                                    // user's text.
                                    oTranlatedPref.Name = newName;
                                }
                                else if (isMisc)
                                {
                                    // No Answer Nodes since this is a miscellaneous question
                                    oTranlatedPref = CloneForTranslation(oUserPref);
                                    oTranlatedPref.Name = newName;

                                    // Since it is numeric we need to format the number correctly
                                    if (!bTranslateUserPrefs)
                                    {
                                        // Format the number using the format code 'R' as we are writing the quotes xml
                                        float value = 0;
                                        // Not translating: the answer is parsed with the current
                                        // culture and written back in the round-trip R format with
                                        // invariant culture, into both AnswerName and AnswerValue.
                                        // For example, 2.50 under a culture using a decimal point
                                        // parses to 2.5 and is stored as 2.5. Text that does not
                                        // parse is left as it is.
                                        bool success = float.TryParse(oTranlatedPref.AnswerName, out value);
                                        if (success == true)
                                        {
                                            string formatted = value.ToString("R",  CultureInfo.InvariantCulture);
                                            oTranlatedPref.AnswerName = formatted;
                                            oTranlatedPref.AnswerValue = formatted;
                                        }// if float
                                    }
                                    else
                                    {
                                        // Format the number using the format code 'R' as we are running the xpath
                                        float value = 0;
                                        // Translating: parsing uses invariant culture with
                                        // NumberStyles.Any, but the R output uses the current
                                        // culture. So 2.50 becomes 2.5, or 2,5 under a culture
                                        // with a comma decimal separator.
                                        bool success = float.TryParse(oTranlatedPref.AnswerName,
                                                                        System.Globalization.NumberStyles.Any,
                                                                        System.Globalization.CultureInfo.InvariantCulture,
                                                                        out value);
                                        if (success == true)
                                        {
                                            string formatted = value.ToString("R");
                                            oTranlatedPref.AnswerName = formatted;
                                            oTranlatedPref.AnswerValue = formatted;
                                        }// if float
                                    }
                                }
                                else
                                {
                                    // Other question types translate through their answers. A
                                    // matching question whose answer is not found yields null
                                    // here, so the search continues and the preference may end up
                                    // untranslated, name included.
                                    oTranlatedPref = CreateTranslatedUserPref(oUserPref, oXmlNode.SelectSingleNode("Answers"), bTranslateUserPrefs);
                                    if (oTranlatedPref != null)
                                    {
                                        // The new name is applied to the copy created at answer
                                        // level.
                                        oTranlatedPref.Name = newName;
                                    }
                                }
                            }
                        }
                        break;
                    case "Answers":
                        // The first answer that produces a copy wins.
                        for (int i = 0; i < oXmlNode.ChildNodes.Count; i++)
                        {
                            oTranlatedPref = CreateTranslatedUserPref(oUserPref, oXmlNode.ChildNodes[i], bTranslateUserPrefs);
                            if (oTranlatedPref != null)
                                break;
                        }
                        break;
                    case "Answer":
                        // Not translating: the answer's first child must equal AnswerName, and
                        // AnswerValue and AnswerName are then both taken from its UntranslatedName
                        // child. An answer without that child yields no copy.
                        if (!bTranslateUserPrefs && oXmlNode.FirstChild.InnerText == oUserPref.AnswerName)
                        {
                            if (oXmlNode.SelectSingleNode("UntranslatedName") != null)
                            {
                                oTranlatedPref = CloneForTranslation(oUserPref);
                                oTranlatedPref.AnswerValue = oXmlNode.SelectSingleNode("UntranslatedName").InnerText;
                                oTranlatedPref.AnswerName = oXmlNode.SelectSingleNode("UntranslatedName").InnerText;
                            }
                        }
                        else if (bTranslateUserPrefs)
                        {
                            // Translating: the answer's second child is compared with AnswerName.
                            // On a match, AnswerName takes the first child's text while
                            // AnswerValue keeps the user's original AnswerName.
                            if (oXmlNode.ChildNodes.Count > 1)
                            {
                                if (oXmlNode.ChildNodes[1].InnerText == oUserPref.AnswerName)
                                {
                                    oTranlatedPref = CloneForTranslation(oUserPref);
                                    oTranlatedPref.AnswerName = oXmlNode.FirstChild.InnerText;
                                    
                                    // To be consistent with unit tests 
                                    oTranlatedPref.AnswerValue = oUserPref.AnswerName;//do not translate value 
                                }
                            }
                        }
                        break;
                    default:
                        break;
                } // switch
            }

            // Null tells the caller that nothing below this node matched.
            return oTranlatedPref;
        }

        /// <summary>
        /// Only clone if we really need to
        /// </summary>
        /// <param name="original"></param>
        /// <returns></returns>
        private static clsPreferences CloneForTranslation(clsPreferences original)
        {
            // Both override names are cleared on the object CloneMe returns, so it carries no
            // override text into the translated result.
            clsPreferences clonedPref = original.CloneMe(false);
            clonedPref.OverrideName = "";
            clonedPref.OverrideQuestionAnswerName = "";
            return clonedPref;
        }
        #endregion

        #region Serialization Area
        /// <summary>
        /// Serialize the preferences
        /// </summary>
        public string GetSerialization()
        {
            // With no non-default content, the result is an empty string rather than an empty
            // QuotingPreferences element. LoadSerialization(string) treats an empty string as
            // nothing to load, so a round trip keeps the defaults.
            if (this.HasData(true) == false) { return string.Empty; }

            System.Text.StringBuilder oSB = new System.Text.StringBuilder();
            // XmlSettingHelper supplies the writer settings. The writer is flushed and disposed
            // before the builder is read, so all buffered output is already in oSB.
            using (XmlWriter myXmlWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings()))
            {
                this.GetSerialization(myXmlWriter);
                myXmlWriter.Flush();
            }

            return oSB.ToString();
        }

        /// <summary>
        /// Serializes using the given XML writer
        /// </summary>
        /// <param name="myXmlTextWriter"></param>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            //EO variable shared for checking if preferences differ from default
            QuotingPreferences oDefault = new QuotingPreferences();

            //Beginning of serialization
            myXmlTextWriter.WriteStartElement("QuotingPreferences");

            //Preferences
            if (this.ConfiguratorPreferences.Count > 0)
            {
                myXmlTextWriter.WriteStartElement("ConfiguratorPreferences");
                // Nested lists are inserted with WriteRaw, so their serializations go into the
                // output unescaped and must already be well-formed XML fragments.
                // LoadSerialization reads them back through InnerXml.
                myXmlTextWriter.WriteRaw(this.ConfiguratorPreferences.GetSerialization());
                myXmlTextWriter.WriteEndElement();
            }

            //Discount Codes
            if (this.DiscountCodes.Count > 0)
            {
                myXmlTextWriter.WriteStartElement("DiscountCodes");
                myXmlTextWriter.WriteRaw(this.DiscountCodes.GetSerialization());
                myXmlTextWriter.WriteEndElement();
            }

            //Customer List Price Codes
            if (this.CustomerListPriceCodes.Count > 0)
            {
                myXmlTextWriter.WriteStartElement("CustomerListPriceCodes");
                myXmlTextWriter.WriteRaw(this.CustomerListPriceCodes.GetSerialization());
                myXmlTextWriter.WriteEndElement();
            }

            //preset preferences
            if (this.Tax1 != oDefault.Tax1)
            {
                // Scalars are written only when they differ from the default, and invariant
                // culture keeps a decimal point whatever the current culture. For example, a Tax1
                // of 0.075 is written as 0.075.
                myXmlTextWriter.WriteStartElement("Tax1");
                myXmlTextWriter.WriteString(this.Tax1.ToString(CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }
            if (this.Tax2 != oDefault.Tax2)
            {
                myXmlTextWriter.WriteStartElement("Tax2");
                myXmlTextWriter.WriteString(this.Tax2.ToString(CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }
            if (this.MarginAmt != oDefault.MarginAmt)
            {
                myXmlTextWriter.WriteStartElement("MarginAmt");
                myXmlTextWriter.WriteString(this.MarginAmt.ToString(CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }
            if (this.MarginPct != oDefault.MarginPct)
            {
                myXmlTextWriter.WriteStartElement("MarginPct");
                myXmlTextWriter.WriteString(this.MarginPct.ToString(CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }
            if (this.CPCMarkupAmt != oDefault.CPCMarkupAmt)
            {
                myXmlTextWriter.WriteStartElement("CPCMarkupAmt");
                myXmlTextWriter.WriteString(this.CPCMarkupAmt.ToString(CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }
            if (this.CPCMarkupPct != oDefault.CPCMarkupPct)
            {
                myXmlTextWriter.WriteStartElement("CPCMarkupPct");
                myXmlTextWriter.WriteString(this.CPCMarkupPct.ToString(CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }
            if (this.TwoStepMarkupAmt != oDefault.TwoStepMarkupAmt)
            {
                myXmlTextWriter.WriteStartElement("TwoStepMarkupAmt");
                myXmlTextWriter.WriteString(this.TwoStepMarkupAmt.ToString(CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }
            if (this.TwoStepMarkupPct != oDefault.TwoStepMarkupPct)
            {
                myXmlTextWriter.WriteStartElement("TwoStepMarkupPct");
                myXmlTextWriter.WriteString(this.TwoStepMarkupPct.ToString(CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }
            if (this.FreightAmt != oDefault.FreightAmt)
            {
                myXmlTextWriter.WriteStartElement("FreightAmt");
                myXmlTextWriter.WriteString(this.FreightAmt.ToString(CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }
            if (this.FreightPct != oDefault.FreightPct)
            {
                myXmlTextWriter.WriteStartElement("FreightPct");
                myXmlTextWriter.WriteString(this.FreightPct.ToString(CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }
            if (this.FreightTaxable != oDefault.FreightTaxable)
            {
                myXmlTextWriter.WriteStartElement("FreightTaxable");
                // Booleans are written as True or False, which bool.TryParse in LoadSerialization
                // accepts.
                myXmlTextWriter.WriteString(this.FreightTaxable.ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (this.LaborAmt != oDefault.LaborAmt)
            {
                myXmlTextWriter.WriteStartElement("LaborAmt");
                myXmlTextWriter.WriteString(this.LaborAmt.ToString(CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }
            if (this.LaborPct != oDefault.LaborPct)
            {
                myXmlTextWriter.WriteStartElement("LaborPct");
                myXmlTextWriter.WriteString(this.LaborPct.ToString(CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }
            if (this.LaborTaxable != oDefault.LaborTaxable)
            {
                myXmlTextWriter.WriteStartElement("LaborTaxable");
                myXmlTextWriter.WriteString(this.LaborTaxable.ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (this.MarkupType != oDefault.MarkupType)
            {
                myXmlTextWriter.WriteStartElement("MarkupType");
                // Enums are written as their integer value.
                myXmlTextWriter.WriteString(Convert.ToInt32(this.MarkupType).ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (this.Disclaimer != oDefault.Disclaimer)
            {
                myXmlTextWriter.WriteStartElement("Disclaimer");
                myXmlTextWriter.WriteString(this.Disclaimer);
                myXmlTextWriter.WriteEndElement();
            }
            // Unlike the other lists, TouchTimes is checked for null before it is written.
            if ((this.TouchTimes != null) && (TouchTimes.Count > 0))
            {
                myXmlTextWriter.WriteStartElement("TouchTimes");
                myXmlTextWriter.WriteRaw(this.TouchTimes.GetSerialization());
                myXmlTextWriter.WriteEndElement();
            }

            if (this.MarkupTypeFromDealerPoint != oDefault.MarkupTypeFromDealerPoint)
            {
                myXmlTextWriter.WriteStartElement("MarkupTypeFromDealerPoint");
                myXmlTextWriter.WriteString(Convert.ToInt32(this.MarkupTypeFromDealerPoint).ToString());
                myXmlTextWriter.WriteEndElement();
            }
            if (this.PricingProfileID != oDefault.PricingProfileID)
            {
                myXmlTextWriter.WriteStartElement("PricingProfileID");
                // Reached only when PricingProfileID is non-null, since null is the default, so a
                // value is present when it is converted.
                myXmlTextWriter.WriteString(Convert.ToInt32(this.PricingProfileID).ToString());
                myXmlTextWriter.WriteEndElement();
            }
            //End of serialization
            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            // Null or empty text is ignored. Otherwise the root element is handed to the node
            // overload, after LoadXml, which throws on malformed text.
            if (serialization != null && serialization.Length > 0)
            {
                XmlDocument oDoc = new XmlDocument();
                oDoc.LoadXml(serialization);
                this.LoadSerialization(oDoc.DocumentElement);
            }
        }

        /// <summary>
        /// Deserializes from an XML node
        /// </summary>
        /// <param name="node"></param>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode valueNode;
            bool boolval;
            float floatval;
            double doubleval;
            int intval;

            // Each element is optional and looked up by name under the given node, so element
            // order does not matter. A missing element, or one whose text fails to parse, keeps
            // the current value, which on a fresh instance is the constructor default.
            valueNode = node.SelectSingleNode("ConfiguratorPreferences");
            if (valueNode != null)
            {
                // Lists load from the element's inner XML, which is the raw fragment the writer
                // inserted.
                this.ConfiguratorPreferences.LoadSerialization(valueNode.InnerXml);
            }

            valueNode = node.SelectSingleNode("DiscountCodes");
            if (valueNode != null)
            {
                this.DiscountCodes.LoadSerialization(valueNode.InnerXml);
            }
            valueNode = node.SelectSingleNode("CustomerListPriceCodes");
            if (valueNode != null)
            {
                this.CustomerListPriceCodes.LoadSerialization(valueNode.InnerXml);
            }
            valueNode = node.SelectSingleNode("Tax1");
            // Numbers are parsed with NumberStyles.Any and invariant culture, matching the
            // invariant text the writer produces.
            if (valueNode != null && double.TryParse(valueNode.InnerText, System.Globalization.NumberStyles.Any, CultureInfo.InvariantCulture, out doubleval))
            {
                this.Tax1 = doubleval;
            }
            valueNode = node.SelectSingleNode("Tax2");
            if (valueNode != null && double.TryParse(valueNode.InnerText, System.Globalization.NumberStyles.Any, CultureInfo.InvariantCulture, out doubleval))
            {
                this.Tax2 = doubleval;
            }
            valueNode = node.SelectSingleNode("MarginAmt");
            if (valueNode != null && float.TryParse(valueNode.InnerText, System.Globalization.NumberStyles.Any, CultureInfo.InvariantCulture, out floatval))
            {
                this.MarginAmt = floatval;
            }
            valueNode = node.SelectSingleNode("MarginPct");
            if (valueNode != null && float.TryParse(valueNode.InnerText, System.Globalization.NumberStyles.Any, CultureInfo.InvariantCulture, out floatval))
            {
                this.MarginPct = floatval;
            }
            valueNode = node.SelectSingleNode("CPCMarkupAmt");
            if (valueNode != null && float.TryParse(valueNode.InnerText, System.Globalization.NumberStyles.Any, CultureInfo.InvariantCulture, out floatval))
            {
                this.CPCMarkupAmt = floatval;
            }
            valueNode = node.SelectSingleNode("CPCMarkupPct");
            if (valueNode != null && float.TryParse(valueNode.InnerText, System.Globalization.NumberStyles.Any, CultureInfo.InvariantCulture, out floatval))
            {
                this.CPCMarkupPct = floatval;
            }
            valueNode = node.SelectSingleNode("TwoStepMarkupAmt");
            if (valueNode != null && float.TryParse(valueNode.InnerText, System.Globalization.NumberStyles.Any, CultureInfo.InvariantCulture, out floatval))
            {
                this.TwoStepMarkupAmt = floatval;
            }
            valueNode = node.SelectSingleNode("TwoStepMarkupPct");
            if (valueNode != null && float.TryParse(valueNode.InnerText, System.Globalization.NumberStyles.Any, CultureInfo.InvariantCulture, out floatval))
            {
                this.TwoStepMarkupPct = floatval;
            }
            valueNode = node.SelectSingleNode("FreightAmt");
            if (valueNode != null && float.TryParse(valueNode.InnerText, System.Globalization.NumberStyles.Any, CultureInfo.InvariantCulture, out floatval))
            {
                this.FreightAmt = floatval;
            }
            valueNode = node.SelectSingleNode("FreightPct");
            if (valueNode != null && float.TryParse(valueNode.InnerText, System.Globalization.NumberStyles.Any, CultureInfo.InvariantCulture, out floatval))
            {
                this.FreightPct = floatval;
            }
            valueNode = node.SelectSingleNode("FreightTaxable");
            if (valueNode != null && bool.TryParse(valueNode.InnerText, out boolval))
            {
                this.FreightTaxable = boolval;
            }
            valueNode = node.SelectSingleNode("LaborAmt");
            if (valueNode != null && float.TryParse(valueNode.InnerText, System.Globalization.NumberStyles.Any, CultureInfo.InvariantCulture, out floatval))
            {
                this.LaborAmt = floatval;
            }
            valueNode = node.SelectSingleNode("LaborPct");
            if (valueNode != null && float.TryParse(valueNode.InnerText, System.Globalization.NumberStyles.Any, CultureInfo.InvariantCulture, out floatval))
            {
                this.LaborPct = floatval;
            }
            valueNode = node.SelectSingleNode("LaborTaxable");
            if (valueNode != null && bool.TryParse(valueNode.InnerText, out boolval))
            {
                this.LaborTaxable = boolval;
            }
            valueNode = node.SelectSingleNode("MarkupType");
            if (valueNode != null && int.TryParse(valueNode.InnerText, out intval))
            {
                // The integer is cast without a range check, so an undefined number still loads as
                // a MarkupTypes value.
                this.MarkupType = (MarkupTypes)intval;
            }
            valueNode = node.SelectSingleNode("TouchTimes");
            if (valueNode != null)
            {
                this.TouchTimes.LoadSerialization(valueNode.InnerXml);
            }
            valueNode = node.SelectSingleNode("Disclaimer");
            if (valueNode != null)
            {
                // Disclaimer is taken verbatim, and an empty element gives an empty string.
                this.Disclaimer = valueNode.InnerText;
            }
            valueNode = node.SelectSingleNode("MarkupTypeFromDealerPoint");
            if (valueNode != null && int.TryParse(valueNode.InnerText, out intval))
            {
                this.MarkupTypeFromDealerPoint = (MarkupTypes)intval;
            }
            valueNode = node.SelectSingleNode("PricingProfileID");
            if (valueNode != null && int.TryParse(valueNode.InnerText, out intval))
            {
                // A present, parseable element sets the ID. An absent one leaves the ID as it was,
                // which is null on a fresh instance.
                this.PricingProfileID = intval;
            }
        }
        #endregion

        #region Binary Serialize

        /// <summary>
        /// Writes the version and then every field in a fixed order that LoadBinarySerialization
        /// reads back one for one. Lists write themselves into the same writer, so adding, removing
        /// or reordering a field here needs the same change in the reader and a new version number.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            ConfiguratorPreferences.GetBinarySerialization(writer);
            writer.Write(CPCMarkupAmt);
            writer.Write(CPCMarkupPct);
            CustomerListPriceCodes.GetBinarySerialization(writer);
            writer.Write(Disclaimer);
            DiscountCodes.GetBinarySerialization(writer);
            writer.Write(FreightAmt);
            writer.Write(FreightPct);
            writer.Write(FreightTaxable);
            writer.Write(LaborAmt);
            writer.Write(LaborPct);
            writer.Write(LaborTaxable);
            writer.Write(MarginAmt);
            writer.Write(MarginPct);
            writer.WriteOptimized((Int32)this.MarkupType);
            writer.Write(Tax1);
            writer.Write(Tax2);
            writer.Write(TwoStepMarkupAmt);
            writer.Write(TwoStepMarkupPct);
            TouchTimes.GetBinarySerialization(writer);
            // Written with the nullable form so that a null ID survives the round trip through
            // ReadNullableInt32.
            writer.WriteNullable(PricingProfileID);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Reads fields in exactly the order GetBinarySerialization wrote them, assigning them
        /// straight onto this instance and its existing lists.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // A version other than the one this class writes throws before any field is read.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw (new Exception(SerializationReader.GetVersionMismatchMessage()));
            }
            ConfiguratorPreferences.LoadBinarySerialization(reader);
            CPCMarkupAmt = reader.ReadSingle();
            CPCMarkupPct = reader.ReadSingle();
            CustomerListPriceCodes.LoadBinarySerialization(reader);
            Disclaimer = reader.ReadString();
            DiscountCodes.LoadBinarySerialization(reader);
            FreightAmt = reader.ReadSingle();
            FreightPct = reader.ReadSingle();
            FreightTaxable = reader.ReadBoolean();
            LaborAmt = reader.ReadSingle();
            LaborPct = reader.ReadSingle();
            LaborTaxable = reader.ReadBoolean();
            MarginAmt = reader.ReadSingle();
            MarginPct = reader.ReadSingle();
            MarkupType = (ZALDETIA.CommonLibrary.Quotation.MarkupTypes)reader.ReadOptimizedInt32();
            Tax1 = reader.ReadDouble();
            Tax2 = reader.ReadDouble();
            TwoStepMarkupAmt = reader.ReadSingle();
            TwoStepMarkupPct = reader.ReadSingle();
            TouchTimes.LoadBinarySerialization(reader);
            PricingProfileID = reader.ReadNullableInt32();
            // When a parent drives the load, the parent owns the shared reader, so the reader is
            // closed only for a standalone load.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
        #endregion
        #endregion
        #endregion
    }//--QuotingPreferences
}
