/*
 * Holds the values passed to the configurator for opening or creating a line item master, and
 * turns them into XML and back so they can travel as a string. GetSerialization writes one child
 * element per value under a ConfiguratorLineItemMasterParams root: scalars sit in a Value
 * attribute, nested objects are inserted as their own raw XML, and several are written only when
 * set. LoadSerialization walks the root's child elements by name in any order, ignores names it
 * does not know, and at the end marks every loaded line item master as having its unit
 * configuration loaded. Reset sets the defaults, and both constructors call it first;
 * QuoteOpenProgressDialog is the only property the XML does not carry.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    /// <summary>
    /// ConfiguratorLineItemMasterFromNameValuesParams extends the XML by overriding both virtual
    /// serialization methods and calling these versions first.
    /// </summary>
    public class ConfiguratorLineItemMasterParams
    {

        /// <summary>
        /// value for a custom message to show in the constructor
        /// </summary>
        public string ErrorMessage { get; set; }
        /// <summary>
        /// value for custom options of the parts in the configurator
        /// </summary>
        public string CustomOptionsXml { get; set; }
        /// <summary>
        /// This holds NomenclaturePKTestResult data from AllUnits
        /// </summary>
        public NomenclaturePKTestResultData NomenclatureTestResults { get; set; }
        /// <summary>
        /// Value for controlling if errors should be rethen and show or not
        /// </summary>
        public bool RethrowErrors { get; set; }
        /// <summary>
        /// list of LIMs to use when generating puchased units
        /// </summary>
        public LineItemMasterList LineItemMasterList { get; set; }
        /// <summary>
        /// Line being opened
        /// </summary>
        public clsLineItemMaster LineItemMaster { get; set; }
        /// <summary>
        /// Line to be copied for the new line.
        /// </summary>
        public clsLineItemMaster BaseLIMObjectForNewLine { get; set; }
        /// <summary>
        /// value that stores the data from OpenConfigurator() to load into the Form.
        /// </summary>
        public string QuickCode { get; set; }

        /// <summary>
        /// if we need to update the preferences after the configuration process. Only true when LineItemMasterList != null
        /// </summary>
        public bool UpdatePreferences { get; set; }
        /// <summary>
        /// Use ONLY when "UpdatePreferences" is TRUE because we are using a little master list that holds a LIM for preferences COnfig changes
        /// </summary>
        public PreferenceGroupList PreferenceConfiguration { get; set; }
        /// <summary>
        /// Only used when "UdatePreferences" = TRUE
        /// </summary>
        public clsPreferencesList UpdatedPreferences { get; set; }

        /// <summary>
        /// Value used if the Purchasing Preferencse Should be switched or not. Used when PWV handles copy on mass of Lines with different NTWindowSliceID values 
        /// </summary>
        public bool ConfiguratorCalledFromPurchaseView { get; set; }

        /// <summary>
        /// Reset does not set this, so a new instance starts false; it round-trips as "True" or
        /// "False" text.
        /// </summary>
        public bool ReadOnly { get; set; }

        /// <summary>
        /// progress callback from caller
        /// </summary>
        public IASIProgressCallback4 QuoteOpenProgressDialog { get; set; } = null;

        /// <summary>
        /// holds the serialized touch quote parameter for use if the configurator caller is coming from the QTY estimate list
        /// </summary>
        public string TouchQuoteParametersSerialized { get; set; }

        /// <summary>
        /// used to transfer the window set ID needed within merged Purchase User Control
        /// </summary>
        public int WindowSetID { get; set; }

        /// <summary>
        /// Used to see if the configurator methods that called are initiated with the Assessment Tool
        /// 
        /// originally for the save association search call
        /// </summary>
        public AssessmentModes InAssessmentMode { get; set; }
        /// <summary>
        /// ID of nomenclautre being used along with the special column type of the selected section 
        /// coming from the assessment tool
        /// </summary>
        public int AssessmentNomenclatureID { get; set; }

        /// <summary>
        /// Value helps us determine which nomencalture search method to use to refresh results
        /// </summary>
        public bool TQUsesStandardCatalog { get; set; }

        #region Passing new values for selected column sections
        /// <summary>
        /// Public fields rather than properties, but they are copied, reset and serialized the same
        /// way as the properties above.
        /// </summary>
        public Guid SelectedSectionID;
        public string SelectedSectionName;
        public AssessmentTQSpecialColumnType SelectedSectionSpecialColumnType;

        public bool StartWithExistingConfiguration;
        public bool ClearDimensionsAndLocation;


        #endregion

        #region constructors
        /// <summary>
        /// Reset supplies the defaults; ReadOnly, WindowSetID and NomenclatureTestResults keep the
        /// language defaults of false, 0 and null.
        /// </summary>
        public ConfiguratorLineItemMasterParams()
        {
            this.Reset();
        }

        /// <summary>
        /// Resets first, then assigns every settable member from input one by one, including
        /// QuoteOpenProgressDialog, which the XML does not carry. A member added to the class has
        /// to be added here, to Reset and to both serialization methods, or copies and round trips
        /// lose it.
        /// </summary>
        public ConfiguratorLineItemMasterParams(ConfiguratorLineItemMasterParams input)
        {
            this.Reset();
            this.AssessmentNomenclatureID = input.AssessmentNomenclatureID;
            this.BaseLIMObjectForNewLine = input.BaseLIMObjectForNewLine;
            this.ClearDimensionsAndLocation = input.ClearDimensionsAndLocation;
            this.ConfiguratorCalledFromPurchaseView = input.ConfiguratorCalledFromPurchaseView;
            this.CustomOptionsXml = input.CustomOptionsXml;
            this.ErrorMessage = input.ErrorMessage;
            this.InAssessmentMode = input.InAssessmentMode;
            this.LineItemMaster = input.LineItemMaster;
            this.LineItemMasterList = input.LineItemMasterList;
            this.NomenclatureTestResults = input.NomenclatureTestResults;
            this.PreferenceConfiguration = input.PreferenceConfiguration;
            this.QuickCode = input.QuickCode;
            this.QuoteOpenProgressDialog = input.QuoteOpenProgressDialog;
            this.ReadOnly = input.ReadOnly;
            this.RethrowErrors = input.RethrowErrors;
            this.SelectedSectionID = input.SelectedSectionID;
            this.SelectedSectionName = input.SelectedSectionName;
            this.SelectedSectionSpecialColumnType = input.SelectedSectionSpecialColumnType;
            this.StartWithExistingConfiguration = input.StartWithExistingConfiguration;
            this.TouchQuoteParametersSerialized = input.TouchQuoteParametersSerialized;
            this.TQUsesStandardCatalog = input.TQUsesStandardCatalog;
            this.UpdatedPreferences = input.UpdatedPreferences;
            this.UpdatePreferences = input.UpdatePreferences;
            this.WindowSetID = input.WindowSetID;
        }
        #endregion constructors

        #region Load/Get Serialization

        public virtual string GetSerialization()
        {
            StringBuilder s = new StringBuilder();
            // The writer buffers into the StringBuilder, so s is read only after the final Flush
            // and Close.
            XmlWriter xslt = XmlWriter.Create(s, XmlSettingHelper.GetSettings());

            xslt.WriteStartElement("ConfiguratorLineItemMasterParams");

            #region Write Values

            // Zero is left out of the XML; loading then keeps whatever WindowSetID the instance
            // already holds, which is 0 on a fresh one.
            if (WindowSetID != 0)
            {
                xslt.WriteStartElement("WindowSetID");
                xslt.WriteAttributeString("Value", this.WindowSetID.ToString());
                xslt.WriteEndElement();
            }
            
            // The nested object writes its own element; LoadSerialization expects that element to
            // be named NomenclaturePKTestResultData.
            if (this.NomenclatureTestResults != null)
                NomenclatureTestResults.GetSerialization(xslt);

            xslt.WriteStartElement("CustomOptionsXml");
            // Strings go into an attribute, so the writer escapes any markup characters and the
            // value reads back as plain text.
            xslt.WriteAttributeString("Value", this.CustomOptionsXml);
            xslt.WriteEndElement();

            xslt.WriteStartElement("ErrorMessage");
            xslt.WriteAttributeString("Value", this.ErrorMessage);
            xslt.WriteEndElement();

            if (this.LineItemMaster != null)
            {
                xslt.WriteStartElement("LineItemMaster");
                // WriteRaw inserts the line's own serialization unescaped, so it becomes child
                // markup of LineItemMaster; loading hands that element's InnerXml back to
                // clsLineItemMaster.LoadSerialization.
                xslt.WriteRaw(this.LineItemMaster.GetSerialization());
                xslt.WriteEndElement();
            }

            if (BaseLIMObjectForNewLine != null)
            {
                xslt.WriteStartElement("BaseLIMObjectForNewLine");
                xslt.WriteRaw(BaseLIMObjectForNewLine.GetSerialization());
                xslt.WriteEndElement();
            }

            if (this.LineItemMasterList != null)
            {
                xslt.WriteStartElement("LineItemMasterList");
                // Uses the same raw nesting as LineItemMaster, read back from InnerXml on load.
                xslt.WriteRaw(this.LineItemMasterList.GetSerialization(true));
                xslt.WriteEndElement();
            }

            if (PreferenceConfiguration != null)
            {
                xslt.WriteStartElement("PreferenceConfiguration");
                xslt.WriteRaw(this.PreferenceConfiguration.GetSerialization());
                xslt.WriteEndElement();
            }

            xslt.WriteStartElement("QuickCode");
            xslt.WriteAttributeString("Value", this.QuickCode);
            xslt.WriteEndElement();

            xslt.WriteStartElement("RethrowErrors");
            // bool.ToString gives "True" or "False", which bool.Parse reads back in
            // LoadSerialization.
            xslt.WriteAttributeString("Value", this.RethrowErrors.ToString());
            xslt.WriteEndElement();

            // An empty list is treated like null and not written, so after a round trip
            // UpdatedPreferences keeps its prior value, which is null on a fresh instance.
            if (UpdatedPreferences != null && UpdatedPreferences.Count > 0)
            {
                // the preferences are translated when translation is enabled, so an exported line item master can be imported again
                xslt.WriteStartElement("UpdatedPreferences");
                if (QuotingPreferences.CheckForTranslation)
                {
                    // Writing calls TranslatePreferenceList with false and loading calls it with
                    // true, so the two directions use opposite flags.
                    xslt.WriteRaw(QuotingPreferences.TranslatePreferenceList(UpdatedPreferences, false).GetSerialization());

                }
                else
                {
                    xslt.WriteRaw(UpdatedPreferences.GetSerialization());
                }
                xslt.WriteEndElement();
            }

            xslt.WriteStartElement("UpdatePreferences");
            xslt.WriteAttributeString("Value", this.UpdatePreferences.ToString());
            xslt.WriteEndElement();

            xslt.WriteStartElement("ConfiguratorCalledFromPurchaseView");
            xslt.WriteAttributeString("Value", this.ConfiguratorCalledFromPurchaseView.ToString());
            xslt.WriteEndElement();

            xslt.WriteStartElement("ReadOnly");
            xslt.WriteAttributeString("Value", this.ReadOnly.ToString());
            xslt.WriteEndElement();

            xslt.WriteStartElement("TouchQuoteParametersSerialized");
            xslt.WriteAttributeString("Value", this.TouchQuoteParametersSerialized);
            xslt.WriteEndElement();

            xslt.WriteStartElement("InAssessmentMode");
            // Enums are written as their integer value and cast back on load, so renumbering
            // AssessmentModes members changes what stored XML means.
            xslt.WriteAttributeString("Value", Convert.ToInt32(this.InAssessmentMode).ToString());
            xslt.WriteEndElement();

            xslt.WriteStartElement("AssessmentNomenclatureID");
            xslt.WriteAttributeString("Value", this.AssessmentNomenclatureID.ToString());
            xslt.WriteEndElement();

            xslt.WriteStartElement("TQUsesStandardCatalog");
            xslt.WriteAttributeString("Value", this.TQUsesStandardCatalog.ToString());
            xslt.WriteEndElement();

            #region write column section specific values
            
            xslt.WriteStartElement("SelectedSectionID");
            // Guid.ToString and the Guid(string) constructor used on load round-trip the same text
            // form.
            xslt.WriteAttributeString("Value", this.SelectedSectionID.ToString());
            xslt.WriteEndElement();

            xslt.WriteStartElement("SelectedSectionName");
            xslt.WriteAttributeString("Value", this.SelectedSectionName);
            xslt.WriteEndElement();

            xslt.WriteStartElement("SelectedSectionSpecialColumnType");
            xslt.WriteAttributeString("Value", Convert.ToInt32(this.SelectedSectionSpecialColumnType).ToString());
            xslt.WriteEndElement();

            xslt.WriteStartElement("StartWithExistingConfiguration");
            xslt.WriteAttributeString("Value", this.StartWithExistingConfiguration.ToString());
            xslt.WriteEndElement();

            xslt.WriteStartElement("ClearDimensionsAndLocation");
            xslt.WriteAttributeString("Value", this.ClearDimensionsAndLocation.ToString());
            xslt.WriteEndElement();

            #endregion

            #endregion Write Values

            // Closes the root element opened at the start; every element above nests inside it.
            xslt.WriteEndElement();
            xslt.Flush();
            xslt.Close();

            return s.ToString();
        }

        public virtual void LoadSerialization(string XML)
        {
            // Null or empty input changes nothing. No Reset happens here, so any value whose
            // element is missing keeps its current value instead of returning to the default.
            if (string.IsNullOrEmpty(XML)) return;
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(XML);

            // Elements are matched by name, so their order in the XML does not matter; non-element
            // nodes and unknown names are skipped.
            foreach (XmlNode node in doc.DocumentElement.ChildNodes)
            {
                if (node.NodeType != XmlNodeType.Element)
                {
                    continue;
                }

                switch (node.Name)
                {

                    case "WindowSetID":
                        // int.Parse throws on a non-numeric value, which stops the load partway
                        // with the earlier elements already applied.
                        this.WindowSetID = int.Parse(GetAttrValue(node, 0));
                        break;
                    case "NomenclaturePKTestResultData":
                        this.NomenclatureTestResults = new NomenclaturePKTestResultData();
                        this.NomenclatureTestResults.LoadSerialization(node);
                        break;
                    case "CustomOptionsXml":
                        this.CustomOptionsXml = GetAttrValue(node, 0);
                        break;
                    case "ErrorMessage":
                        this.ErrorMessage = GetAttrValue(node, 0);
                        break;

                    case "LineItemMaster":
                        {
                            this.LineItemMaster = new clsLineItemMaster();
                            // InnerXml passes back the nested markup that GetSerialization wrote
                            // with WriteRaw.
                            this.LineItemMaster.LoadSerialization(node.InnerXml);
                        }
                        break;

                    case "BaseLIMObjectForNewLine":
                        {
                            this.BaseLIMObjectForNewLine = new clsLineItemMaster();
                            this.BaseLIMObjectForNewLine.LoadSerialization(node.InnerXml);
                        }
                        break;

                    case "LineItemMasterList":
                        {
                            LineItemMasterList lim = new LineItemMasterList();
                            // The list is loaded into a local and assigned only after its
                            // LoadSerialization returns.
                            lim.LoadSerialization(node.InnerXml);
                            this.LineItemMasterList = lim;
                        }
                        break;

                    case "PreferenceConfiguration":
                        {
                            PreferenceGroupList pref = new PreferenceGroupList();
                            pref.LoadSerialization(node.InnerXml);
                            this.PreferenceConfiguration = pref;
                        }
                        break;

                    case "QuickCode":
                        this.QuickCode = GetAttrValue(node, 0);
                        break;

                    case "RethrowErrors":
                        this.RethrowErrors = bool.Parse(this.GetAttrValue(node, 0));
                        break;

                    case "UpdatedPreferences":

                        // A little different than the normal storing of other objects, this dictionary is stored with 'xml wrappers'
                        // as we are storing preferences using [NAMESPACE]_[PREFRENCEKEY] - and we can't have a xml node with a number as the first letter

                        foreach (XmlNode child in node.ChildNodes)
                        {
                            // Only the first element child is used: the break leaves the inner
                            // loop after it, and the break that follows leaves the switch.
                            if (child.NodeType == XmlNodeType.Element)
                            {
                                clsPreferencesList list = new clsPreferencesList();
                                list.LoadSerialization(child);
                                // translating the preferences back from the serialized caller data
                                if (QuotingPreferences.CheckForTranslation)
                                {
                                    // The translation flag is read again at load time, not taken
                                    // from the XML.
                                    list = QuotingPreferences.TranslatePreferenceList(list, true);
                                }

                                this.UpdatedPreferences = list;
                                break;
                            }
                        }
                        break;

                    case "UpdatePreferences":
                        this.UpdatePreferences = bool.Parse(this.GetAttrValue(node, 0));
                        break;

                    case "ConfiguratorCalledFromPurchaseView":
                        this.ConfiguratorCalledFromPurchaseView = bool.Parse(this.GetAttrValue(node, 0));
                        break;

                    case "ReadOnly":
                        this.ReadOnly = bool.Parse(this.GetAttrValue(node, 0));
                        break;

                    case "TouchQuoteParametersSerialized":
                        this.TouchQuoteParametersSerialized = GetAttrValue(node, 0);
                        break;

                    case "InAssessmentMode":
                        // An integer with no matching member still casts to AssessmentModes
                        // without error, producing an unnamed enum value.
                        this.InAssessmentMode = (AssessmentModes)Convert.ToInt32(GetAttrValue(node, 0));
                        break;

                    case "TQUsesStandardCatalog":
                        // Convert.ToBoolean on a string accepts the same "True" or "False" text
                        // that bool.Parse does.
                        this.TQUsesStandardCatalog = Convert.ToBoolean(GetAttrValue(node, 0));
                        break;

                    case "AssessmentNomenclatureID":
                        this.AssessmentNomenclatureID = Convert.ToInt32(GetAttrValue(node, 0));
                        break;

                    case "SelectedSectionID":
                        // new Guid throws on text that is not in a GUID format.
                        this.SelectedSectionID = new Guid(GetAttrValue(node, 0));
                        break;

                    case "SelectedSectionName":
                        this.SelectedSectionName = GetAttrValue(node, 0);
                        break;

                    case "SelectedSectionSpecialColumnType":
                        this.SelectedSectionSpecialColumnType = (AssessmentTQSpecialColumnType)Convert.ToInt32(GetAttrValue(node, 0));
                        break;

                    case "StartWithExistingConfiguration":
                        this.StartWithExistingConfiguration = Convert.ToBoolean(GetAttrValue(node, 0));
                        break;

                    case "ClearDimensionsAndLocation":
                        this.ClearDimensionsAndLocation = Convert.ToBoolean(GetAttrValue(node, 0));
                        break;
                }


            }
            // Prevent issues where we switch users and the configuration no longer applies
            if (this.LineItemMaster != null)
            {
                // Runs after the loop, so it applies no matter where the element appeared in the
                // XML.
                this.LineItemMaster.IsUnitConfigurationLoaded = true;
            }
            if (this.BaseLIMObjectForNewLine != null)
            {
                this.BaseLIMObjectForNewLine.IsUnitConfigurationLoaded = true;
            }
            
            if (this.LineItemMasterList != null)
            {
                // Each line in the list gets the same flag as the two single lines above.
                foreach (clsLineItemMaster limLine in LineItemMasterList)
                {
                    limLine.IsUnitConfigurationLoaded = true;
                }
            }
        }

        #endregion Load/Get Serialization

        /// <summary>
        /// Sets the fresh state: empty strings, null objects, false flags, AssessmentModes.No, -1
        /// for AssessmentNomenclatureID and Guid.Empty for the section. ReadOnly, WindowSetID and
        /// NomenclatureTestResults are not touched, so calling it on a used instance leaves them as
        /// they were.
        /// </summary>
        public void Reset()
        {
            this.CustomOptionsXml = string.Empty;
            this.ErrorMessage = string.Empty;
            this.LineItemMaster = null;
            this.BaseLIMObjectForNewLine = null;
            this.LineItemMasterList = null;
            this.PreferenceConfiguration = null;
            this.QuickCode = string.Empty;
            this.RethrowErrors = false;
            this.TQUsesStandardCatalog = false;
            this.UpdatePreferences = false;
            this.UpdatedPreferences = null;
            this.ConfiguratorCalledFromPurchaseView = false;

            this.QuoteOpenProgressDialog = null;
            this.TouchQuoteParametersSerialized = string.Empty;
            this.InAssessmentMode = AssessmentModes.No;
            this.AssessmentNomenclatureID = -1;
            this.SelectedSectionID = Guid.Empty;
            this.SelectedSectionName = string.Empty;
            this.SelectedSectionSpecialColumnType = AssessmentTQSpecialColumnType.None;
            this.StartWithExistingConfiguration = false;
            this.ClearDimensionsAndLocation = false;
        }

        /// <summary>
        /// Reads an attribute by position rather than by name, so each element read through it must
        /// carry its value as attribute number Count. GetSerialization writes exactly one Value
        /// attribute per element, so callers pass 0, and an element without attributes makes the
        /// lookup fail.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            return node.Attributes.Item(Count).Value;
        }
    }
}
