/*
 * Runs configurator operations for stock-unit lookups, line item creation, global value-add
 * changes, measurement types and translation loading, and gathers client, shipping, discount and
 * promotion data for the configurator. Most instance methods follow one sequence: choose a
 * ConfiguratorStruct with ObtainConfiguratorStruct, retrieve a configurator, call
 * SetupConfigurator, make the call, run UpdateStateAfterConfigurator, then clean up, usually in a
 * finally block. A configurator reached through the IConfigurator interface takes line item
 * masters as serializations, which are rebuilt with LoadSerialization afterwards; an
 * IConfiguratorNoDomain instance takes the objects directly. The static helpers resolve a quote's
 * ship-to ID, build per-PKVendor client info and cache the latest configurator versions on the
 * application object. The instance methods share the class fields oCS, m_bUseLatestPK and
 * m_oQuote.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.CommonLibrary.UI;
using ZALDETIA.IDataAccess;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using ZALDETIA.User;
namespace ZALDETIA.CallOldParadigm
{
    #region clsCallConfigurator Class
    //This class calls the configurator.
    public partial class CallConfigurator {

        //This function tells the Configurator to Update the SKU Code for line item given to it
        public bool UpdateStockUnitProductKnowledge(CallConfiguratorUpdateStockUnitPKParams mainParams, bool ForceSaveSKUs) {
            // Stays false when ValidData rejects the line, so the caller gets false and mainParams
            // is left untouched.
            bool bEditSuccess = false;
            CommonLibrary.StockUnits.StockUnitHashCodeList HashCodes = null;
            clsNameValueVisibleList[] OverridePriceModsPerLine = null;

            CommonLibrary.Quotation.clsLineItemMaster li = mainParams.LineItemMaster;
            string modificationsXML = string.Empty;
            if (ValidData(li)) {
                // li is the line item that was to obtain
                // the versioned to use per
                // the brand id of the line
                CommonLibrary.ConfiguratorStruct version = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, li.ConfiguratorClass);
                IConfiguratorNoDomain oConfigurator;
                IConfigurator oConfiguratorAppDomainInterface;
                AppDomain oAppDomain;
                bool useSeparateAppDomainInterface;
                // This wrapper variant also reports whether the separate AppDomain interface is in
                // use; that flag is passed into both setup and the state update.
                RetrieveConfiguratorWithWrapper(version, out oConfigurator, out oConfiguratorAppDomainInterface, out oAppDomain, out useSeparateAppDomainInterface);
                try {
                    //Get clientID
                    Guid gClientID = GetQuoteClientID();
                    // Among the arguments are the line's UnitConfigLastModified, BrandID and
                    // dealer flag, the PKVendor ID from mainParams, and the line itself, so setup
                    // can depend on that line and its vendor.
                    SetupConfigurator(oConfigurator, oConfiguratorAppDomainInterface, useSeparateAppDomainInterface, version, gClientID, false, false, false, true, li.UnitConfigLastModified, li.BrandID, li.IsDealerQuoteLine, false, (oAppDomain != null), mainParams.PKVendorID, li);
                    // ParentConfiguratorType is copied onto the configurator after setup and
                    // before the update call.
                    oConfigurator.ParentConfiguratorType = mainParams.ParentConfiguratorType;
                    // also set the configurator force save sku code. 
                    // this bool will allow us to force a save of the cyscape sku code stored in our database during batch reverse lookup
                    bEditSuccess = oConfigurator.UpdateStockUnitProductKnowledge(ref li, ref modificationsXML, false, ForceSaveSKUs, out HashCodes, out OverridePriceModsPerLine);
                    // The state is pulled back from the configurator before the results are copied
                    // out, and before the finally block releases the configurator.
                    UpdateStateAfterConfigurator(oConfigurator, oConfiguratorAppDomainInterface, useSeparateAppDomainInterface);

                    //This sets the updated LineItem values in the nested main params object                    
                    mainParams.LineItemMaster = li;
                    // All four results are written back whatever bEditSuccess is, so a caller must
                    // check the return value before trusting them.
                    mainParams.ChangesXml = modificationsXML;
                    mainParams.HashCodes = HashCodes;
                    mainParams.OverridePriceModsPerLine = OverridePriceModsPerLine;
                } finally {
                    // Runs even when setup or the update throws, so a configurator or AppDomain
                    // created for this call is always passed to cleanup.
                    CleanupIfNeeded(oConfigurator, oConfiguratorAppDomainInterface, oAppDomain);
                }
            }
            return bEditSuccess;
        }//UpdateStockUnitProductKnowledge

        //This function calls the configurator to perform reverse lookup for the lineItemMaster supplied
        public bool DoStockUnitReverseLookup(CommonLibrary.Quotation.clsLineItemMaster lineItemMaster, bool generateAllHashCodes, out CommonLibrary.StockUnits.StockUnitHashCodeList hashCodes) {
            // hashCodes is set to null first because an out parameter must be assigned on every
            // path, including when the configurator throws.
            bool success = false;
            hashCodes = null;
            // Reverse lookup always uses the Primary configurator class, not the class stored on
            // the line.
            CommonLibrary.ConfiguratorStruct configuratorToUse = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);

            AppDomain appDomain;
            IConfiguratorNoDomain oConfigurator;
            IConfigurator oConfiguratorAppDomainInterface;
            RetrieveConfigurator(configuratorToUse, out oConfigurator, out oConfiguratorAppDomainInterface, out appDomain);

            try {
                Guid gClientID = GetQuoteClientID();
                // A non-null AppDomain interface selects the path where data crosses as
                // serializations; otherwise the direct interface is used.
                if (oConfiguratorAppDomainInterface != null) {
                    SetupConfigurator(oConfiguratorAppDomainInterface, configuratorToUse, gClientID, false, false, false, false, DateTime.MinValue, lineItemMaster.BrandID, false, (appDomain != null));
                    var lineItemMasterSerialization = lineItemMaster.GetSerialization();
                    string hashCodesString = null;
                    // The configurator edits the serialization by ref and returns its hash codes
                    // as a string through the out parameter.
                    success = oConfiguratorAppDomainInterface.DoStockUnitReverseLookup(ref lineItemMasterSerialization, generateAllHashCodes, out hashCodesString);
                    lineItemMaster = new clsLineItemMaster();
                    // The edited serialization is loaded into a fresh clsLineItemMaster assigned
                    // to the local parameter.
                    lineItemMaster.LoadSerialization(lineItemMasterSerialization);
                } else {
                    // On this path the last argument is fixed at false, while the other path
                    // passes whether an AppDomain exists.
                    SetupConfigurator(oConfigurator, configuratorToUse, gClientID, false, false, false, false, DateTime.MinValue, lineItemMaster.BrandID, false, false);
                    //Need to do this here because we need a different stock unit configurator in order to do the various lookups.
                    success = oConfigurator.DoStockUnitReverseLookup(lineItemMaster, generateAllHashCodes, out hashCodes);
                }
                // Both references are passed, and one of them may be null depending on which path
                // ran.
                UpdateStateAfterConfigurator(oConfigurator, oConfiguratorAppDomainInterface);
            } finally {
                // Cleanup receives the AppDomain as well, so one created by RetrieveConfigurator
                // is released even after an exception.
                CleanupIfNeeded(oConfigurator, oConfiguratorAppDomainInterface, appDomain);
            }
            return success;
        }
        //DoStockUnitReverseLookup

        //This function tells the configurator to create a lineitemmaster from information contained in the given lineitemmaster
        public bool LoadNewLineItemMasterFromUnitConfig(ref CommonLibrary.Quotation.clsLineItemMaster oIM, Guid gClientID) {
            // Returns false without contacting a configurator when ValidData rejects oIM.
            bool bCreateSuccess = false;
            if (ValidData(oIM)) {
                // As in the stock unit update, the line's ConfiguratorClass decides which
                // configurator version loads it.
                CommonLibrary.ConfiguratorStruct ToUse = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, oIM.ConfiguratorClass);
                AppDomain appDomain;
                IConfiguratorNoDomain oConfigurator;
                IConfigurator oConfiguratorAppDomainInterface;
                RetrieveConfigurator(ToUse, out oConfigurator, out oConfiguratorAppDomainInterface, out appDomain);
                try {
                    if (oConfiguratorAppDomainInterface != null) {
                        // The fourth flag is true here and the line's UnitConfigLastModified is
                        // passed, unlike the reverse lookup, which passes false and
                        // DateTime.MinValue.
                        SetupConfigurator(oConfiguratorAppDomainInterface, ToUse, gClientID, false, false, false, true, oIM.UnitConfigLastModified, oIM.BrandID, oIM.IsDealerQuoteLine, (appDomain != null));
                        var lineItemMasterSerialization = oIM.GetSerialization();
                        bCreateSuccess = oConfiguratorAppDomainInterface.LoadNewLineItemMasterFromUnitConfig(ref lineItemMasterSerialization);
                        // Because oIM is passed by ref, the caller's variable is replaced with the
                        // new object built from the returned serialization; the old instance no
                        // longer reflects the result.
                        oIM = new CommonLibrary.Quotation.clsLineItemMaster();
                        oIM.LoadSerialization(lineItemMasterSerialization);
                    } else {
                        SetupConfigurator(oConfigurator, ToUse, gClientID, false, false, false, true, oIM.UnitConfigLastModified, oIM.BrandID, oIM.IsDealerQuoteLine, false);
                        // On the direct path the configurator edits or replaces the caller's
                        // object through the ref parameter itself.
                        bCreateSuccess = oConfigurator.LoadNewLineItemMasterFromUnitConfig(ref oIM);
                    }
                    UpdateStateAfterConfigurator(oConfigurator, oConfiguratorAppDomainInterface);
                } finally {
                    CleanupIfNeeded(oConfigurator, oConfiguratorAppDomainInterface, appDomain);
                }
            }
            return bCreateSuccess;
        }

        /// <summary>
        /// Opens the value-add configurator in global mode for the whole quote and returns the
        /// LineItemMasterIDs of the lines whose value-add sublines were rebuilt; lines the
        /// configurator does not return stay unchanged.
        /// </summary>
        public List<Guid> DoGlobalChangesVA() {
            var updatedVAGuids = new List<Guid>();

            DisplayRemoteWarning();

            //display a wait cursor for code that could take a while
            Cursor.Current = Cursors.WaitCursor;

            AppDomain appDomain = null;
            // Uses oCS as it stands, not a version chosen by ObtainConfiguratorStruct, and passes
            // brand 0 to setup.
            IConfigurator oConfigurator = RetrieveConfigurator(oCS, ref appDomain);
            SetupConfigurator(oConfigurator, oCS, m_oQuote.ClientID, false, false, false, false, DateTime.MinValue, 0, false, (appDomain != null));

            Cursor.Current = Cursors.Default;

            // A hard cast: if the retrieved configurator does not implement IValueAdd, this throws
            // InvalidCastException before any line is touched.
            IValueAdd iValueAdd = (IValueAdd)oConfigurator;
            // Maps each LineItemMasterID to configurator info for that line; its keys are the only
            // lines that get edited below.
            Dictionary<Guid, object> LineItemMasters2ConfiguratorInfoDict = iValueAdd.OpenValueAddConfiguratorInGlobalMode(m_oQuote);

            foreach (clsLineItemMaster li in m_oQuote.LineItemMasters) {
                if (LineItemMasters2ConfiguratorInfoDict.ContainsKey(li.LineItemMasterID)) {

                    // Remove services
                    List<clsLineItem> lineItems_Services = li.RemoveServiceLines();
                    // The new value-add items are requested before the old ones are removed; the
                    // line passed in still holds its current value adds but no longer its
                    // services.
                    List<clsLineItem> newVAItems = iValueAdd.GetValueAddLineItemsFromGlobalMode(li, LineItemMasters2ConfiguratorInfoDict[li.LineItemMasterID]);
                    
                    // Remove all value adds
                    RemoveAllValueAdd((clsLineItem)li.LineItems[0]);

                    // Update the line - this is probably taking a bit of a risk by
                    // directly modifying this, but at the time of coding the intent
                    // is to handle developing the correct lineitemmaster on the configurator side
                    // and not having to handle modification of values warnings here, since
                    // nothing is being modified by the value add.  In the future, we may
                    // want to revert back to the clsLineItemUtilities.IntegrateSubLines
                    // function after ensuring no modification warning will pop up.

                    bool updatePreFinishedOnLine = false;
                    // The first line item is the parent for all value-add sublines. PreFinished is
                    // ORed across the new items; for example, items with PreFinished false and
                    // true give true, and an empty list leaves false.
                    foreach (clsLineItem newvalueadditem in newVAItems) {
                        ((clsLineItem)li.LineItems[0]).LineItems.Add(newvalueadditem);
                        updatePreFinishedOnLine |= newvalueadditem.PreFinished;
                    }
                    //Only do this if this is a product
                    if (((clsLineItem)li.LineItems[0]).UnitType == "Unit" || ((clsLineItem)li.LineItems[0]).UnitType == "Composite") {
                        ((clsLineItem)li.LineItems[0]).PreFinished = updatePreFinishedOnLine;
                    }

                    // Add the services back to the line
                    li.RestoreServiceLines(lineItems_Services);
                    // The ID is recorded for each line in the dictionary, even when newVAItems is
                    // empty and the line only lost its value adds.
                    updatedVAGuids.Add(li.LineItemMasterID);
                }
            }
            
            // Garbage Cleanup
            Cleanup(oConfigurator, appDomain);
            return updatedVAGuids;
        }

        /// <summary>
        /// Resolves the ship-to ID in this order: an explicit client change shipping ID; then the
        /// client shipping record ID, but only when the address is not overridden; then the shipid
        /// in the quote header XML. For example, with ClientChangeShippingID empty and
        /// AddressOverride true, the header XML is read, and if it also marks an override the
        /// result is Guid.Empty.
        /// </summary>
        public static Guid GetQuoteClientShippingID(CommonLibrary.Quotation.clsQuotation quote) {
            Guid ShipToID = Guid.Empty;
            //May not have client shipping, may be an override
            if (quote.quoteShippingInfo != null && quote.quoteShippingInfo.ClientChangeShippingID != Guid.Empty) {
                ShipToID = quote.quoteShippingInfo.ClientChangeShippingID;
            } else if (quote.quoteShippingInfo != null && !quote.quoteShippingInfo.AddressOverride && quote.quoteShippingInfo.ClientShippingRecordID != Guid.Empty) {
                ShipToID = quote.quoteShippingInfo.ClientShippingRecordID;
            } else if (quote.QuoteHeader != null && quote.QuoteHeader.QuoteHeaderXML != null && quote.QuoteHeader.QuoteHeaderXML.Length > 0) {
                // Passes true so that a header flagged as a modified address yields Guid.Empty
                // instead of the stored shipid.
                ShipToID = GetShippingID(quote.QuoteHeader.QuoteHeaderXML, true);
            }
            return ShipToID;
        }
        
        /// <summary>
        /// Parses the quote header XML; LoadXml throws on malformed XML, and an empty or null
        /// string returns Guid.Empty without parsing.
        /// </summary>
        private static Guid GetShippingID(string xml, bool returnEmptyGuidIfOverrride) {
            Guid shippingID = Guid.Empty;
            if (xml != null && xml.Length > 0) {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(xml);

                //Is this an address override?
                bool isOverride = false;
                XmlNode modifyAddressNode = doc.SelectSingleNode("/QuoteHeaderXML/Shipping/modifyaddress");
                if (modifyAddressNode != null) {
                    // A Value attribute that is not "true" or "false" leaves isOverride false,
                    // because TryParse fails; a node that lacks the attribute would throw
                    // NullReferenceException.
                    bool.TryParse(modifyAddressNode.Attributes["Value"].Value, out isOverride);
                }
                // The non-short-circuit & still evaluates both operands; the override only takes
                // effect when the caller asked for it.
                if (returnEmptyGuidIfOverrride & isOverride) {
                    //blank this out, we currently get this from the current value in the quotation toolbar for manual address
                    shippingID = Guid.Empty;
                } else {
                    XmlNode shippingNode = doc.SelectSingleNode("/QuoteHeaderXML/Shipping/ShippingAddress/shipid");
                    if (shippingNode != null) {
                        // new Guid throws FormatException when the Value attribute is not a valid
                        // GUID string; a missing shipid node leaves Guid.Empty.
                        shippingID = new Guid(shippingNode.Attributes["Value"].Value);
                    }
                }
            }//quote data
            return shippingID;
        }
        #region Helpful/private functions

        /// <summary>
        /// Returns Guid.Empty when no quote is loaded, and that value is then passed to
        /// SetupConfigurator as the client ID.
        /// </summary>
        private Guid GetQuoteClientID() {
            if (m_oQuote != null) {
                return m_oQuote.ClientID;
            } else {
                return Guid.Empty;
            }
        }

        // Recursively remove all Value Add lines
        private void RemoveAllValueAdd(clsLineItem lineItemToClear) {
            // The index only advances when the item is kept, because RemoveAt shifts later items
            // down. For children [A(value add), B, C(value add)]: A is removed with i still 0, B
            // is kept and searched recursively with i becoming 1, C is removed, and the loop ends
            // with only B.
            for(int i=0; i<lineItemToClear.LineItems.Count; ) {
                clsLineItem subline = lineItemToClear.LineItems[i];
                if (subline.ConfiguratorType == ConfiguratorTypes.ValueAdd) 
                    lineItemToClear.LineItems.RemoveAt(i);
                else {
                    // Only items that are kept are searched; a removed value-add line takes its
                    // own sublines with it.
                    RemoveAllValueAdd(subline);
                    i++;
                }
            }
        }


        /// <summary>
        /// Opens the add form through the Primary configurator and returns the windowset ID it
        /// reports, with wsID starting at 0. The display image and name are passed by ref for the
        /// configurator to fill.
        /// </summary>
        public int CallAddFormForWindowsetID(int BrandID, ref System.Drawing.Image WindowsetDisplayImage, ref string WindowsetDisplayName) {
            int wsID = 0;
            //Create Configurator - Make Isolated Call
            CommonLibrary.ConfiguratorStruct ToUse = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);
            AppDomain appDomain = null;
            // There is no try/finally here, so an exception from setup or the form call skips
            // UpdateStateAfterConfigurator and Cleanup.
            IConfigurator oConfigurator = RetrieveConfigurator(ToUse, ref appDomain);
            Guid gClientID = GetQuoteClientID();
            SetupConfigurator(oConfigurator, ToUse, gClientID, false, false, false, false, DateTime.MinValue, BrandID, false, (appDomain != null));
            wsID = oConfigurator.CallAddFormForWindowsetID(ref WindowsetDisplayImage, ref WindowsetDisplayName);
            UpdateStateAfterConfigurator(oConfigurator);
            Cleanup(oConfigurator, appDomain);
            return wsID;
        }
        
        /// <summary>
        /// Fills AppObject.ConfiguratorLatestVersions once; when the list is already set, the
        /// method does nothing.
        /// </summary>
        public static void EnsureAppObjectConfiguratorLatestVersionsSet(ZALDETIA.ApplicationObject.clsApplicationObject AppObject) {
            if (AppObject.ConfiguratorLatestVersions == null) {
                var latestVersionList = new ConfiguratorLatestVersionList();
                int latestVersionNumber;

                ConfiguratorStructList allConfigurators;
                // Local data access is preferred when present; otherwise the remote SQL access is
                // queried, with a different argument count.
                if (AppObject.LocalDataAccess != null) {
                    allConfigurators = AppObject.LocalDataAccess.GetAllConfigurators(false, false);
                } else {
                    allConfigurators = AppObject.RemoteDataAccessSQL.GetAllConfigurators(false);
                }

                foreach (var configRecord in allConfigurators) {
                    if (configRecord != null) {
                        //Only use Base or Payload Configurators in this function, since Additional and BOM are handled by the Line items
                        if (configRecord.ConfiguratorType == (int)ConfiguratorTypes.BaseProduct || configRecord.ConfiguratorType == (int)ConfiguratorTypes.Payload) {
                            // Builds a temporary CallConfigurator for each Base or Payload record
                            // only to read its latest version number; the last three constructor
                            // arguments are null.
                            var tempConfigurator = new CallConfigurator(configRecord, AppObject, null, null, null);
                            latestVersionNumber = tempConfigurator.GetLatestVersionNumber();
                            // Versions are keyed by ConfiguratorTypes, so the list holds one entry
                            // for each qualifying record, cast from the record's integer type.
                            latestVersionList.Add((ConfiguratorTypes)configRecord.ConfiguratorType, latestVersionNumber);
                        }
                    }
                }

                // Assigned only after the loop ends, so an exception during version reads leaves
                // the property null and the next call tries again.
                AppObject.ConfiguratorLatestVersions = latestVersionList;
            }
        }
        #region Parameter Setup
        private void SetLineItemMasterParams(ConfiguratorLineItemMasterParams Params, 
            clsLineItemMaster LineItemMaster, bool UpdatePreferences, PreferenceGroupList Preferences = null) {
            // Shortest overload: no line item master list, and empty quick code and error message
            // through the chained overloads.
            SetLineItemMasterParams(Params, (LineItemMasterList)null, LineItemMaster, UpdatePreferences, Preferences);
        }

        private void SetLineItemMasterParams(ConfiguratorLineItemMasterParams Params, 
            LineItemMasterList LineItemMasterList, clsLineItemMaster LineItemMaster, 
            bool UpdatePreferences, PreferenceGroupList Preferences = null) {
            // Supplies string.Empty for QuickCode and ErrorMessage before the full overload.
            SetLineItemMasterParams(Params, LineItemMasterList, LineItemMaster, string.Empty, string.Empty, UpdatePreferences, Preferences);
        }

        private void SetLineItemMasterParams(ConfiguratorLineItemMasterParams Params, 
            LineItemMasterList LineItemMasterList, clsLineItemMaster LineItemMaster, 
            string QuickCode, string ErrorMessage,
            bool UpdatePreferences, PreferenceGroupList Preferences = null) {
            
            // A non-null Params is Reset before its fields are set, so values from an earlier call
            // do not carry over.
            if (Params == null)
                Params = new ConfiguratorLineItemMasterParams();
            else
                Params.Reset();
            Params.LineItemMaster = LineItemMaster;
            Params.LineItemMasterList = LineItemMasterList;
            Params.QuickCode = QuickCode;
            Params.ErrorMessage = ErrorMessage;
            Params.UpdatePreferences = UpdatePreferences;
            Params.PreferenceConfiguration = Preferences;
        }
        #endregion
        #endregion

        /// <summary>
        /// Uses the Primary configurator version, then defers to the overload that takes an
        /// explicit version.
        /// </summary>
        public CommonLibrary.ManufacturerMeasurementTypes GetMeasurementType(int BrandID) {
            CommonLibrary.ConfiguratorStruct version = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);
            return GetMeasurementType(BrandID, version);
        }
        
        public CommonLibrary.ManufacturerMeasurementTypes GetMeasurementType(int BrandID, CommonLibrary.ConfiguratorStruct versioninfo) {
            // Starts from the class's BackEndType; both branches below overwrite it with the
            // configurator's answer.
            CommonLibrary.ManufacturerMeasurementTypes returnValue = this.BackEndType;
            AppDomain appDomain;
            IConfiguratorNoDomain oConfigurator;
            IConfigurator oConfiguratorAppDomainInterface;
            RetrieveConfigurator(versioninfo, out oConfigurator, out oConfiguratorAppDomainInterface, out appDomain);
            Guid gClientID = GetQuoteClientID();
            try {
                if (oConfiguratorAppDomainInterface != null) {
                    SetupConfigurator(oConfiguratorAppDomainInterface, versioninfo, gClientID, false, false, false, false, DateTime.MinValue, BrandID, false, (appDomain != null));
                    returnValue = oConfiguratorAppDomainInterface.GetBackendMeasurementType();
                } else {
                    // This SetupConfigurator call passes fewer arguments than the one on the
                    // AppDomain branch.
                    SetupConfigurator(oConfigurator, versioninfo, gClientID, false, false, false, false, DateTime.MinValue, BrandID);
                    returnValue = oConfigurator.GetBackendMeasurementType();
                }
            } finally {
                // GetQuoteClientID runs before the try block, so only retrieval and cleanup of the
                // configurator are tied together here.
                CleanupIfNeeded(oConfigurator, oConfiguratorAppDomainInterface, appDomain);
            }
            return returnValue;
        }

        public void LoadTranslationsData() {
            CommonLibrary.ConfiguratorStruct version = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);
            // When the AppDomain interface applies, no configurator is created and the method does
            // nothing except the cleanup call.
            bool useServerAccess = UseAppDomainInterface(version);

            IConfiguratorNoDomain oConfigurator = null;
            if (!useServerAccess) {
                oConfigurator = CreateConfigurator(version);
            }

            try {
                if (oConfigurator != null) {
                    // Client ID is Guid.Empty and brand is 0, so translations load without any
                    // quote or brand context.
                    SetupConfigurator(oConfigurator, version, Guid.Empty, false, false, false, false, DateTime.MinValue, 0, false, true);
                    oConfigurator.RunForLoadTranslationsData();
                }
            } finally {
                // Cleanup is called even when oConfigurator is still null on the server access
                // path.
                Cleanup(oConfigurator);
            }
        }

        /// <summary>
        /// Asks the Primary configurator to split one line item master into several, using
        /// baseLIMObjectForNewLine as the template for new lines; the result is whatever
        /// NewQuickProject leaves in Params.LineItemMasterList.
        /// </summary>
        public LineItemMasterList MakeMultipleLinesFromOneLIM(CommonLibrary.Quotation.clsLineItemMaster lim, clsLineItemMaster baseLIMObjectForNewLine) {
            CommonLibrary.ConfiguratorStruct ToUse = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);
            Guid ClientGuid = GetQuoteClientID();
            int brandID = lim.BrandID;

            // Always null here; it is passed to setup as the panel treatment override.
            int? panelTreatmentIdOverride = null;

            ConfiguratorLineItemMasterParams Params = new ConfiguratorLineItemMasterParams();
            Params.LineItemMaster = lim;
            Params.BaseLIMObjectForNewLine = baseLIMObjectForNewLine;

            AppDomain appDomain;
            IConfiguratorNoDomain oConfigurator;
            IConfigurator oConfiguratorAppDomainInterface;
            RetrieveConfigurator(ToUse, out oConfigurator, out oConfiguratorAppDomainInterface, out appDomain);
            try {
                if (oConfiguratorAppDomainInterface != null) {
                    // When the AppDomain interface is in use, the call throws before anything is
                    // set up, and the finally block still cleans up.
                    throw new Exception("Not Implemented");
                } else {
                    SetupConfigurator(oConfigurator, ToUse, ClientGuid, false, false, false, true, lim.UnitConfigLastModified, brandID, false, false, panelTreatmentIdOverride, lim);
                    oConfigurator.NewQuickProject(Params);
                }
                UpdateStateAfterConfigurator(oConfigurator, oConfiguratorAppDomainInterface);
            } finally {
                CleanupIfNeeded(oConfigurator, oConfiguratorAppDomainInterface, appDomain);
            }
            // May be null if NewQuickProject did not fill the list.
            return Params.LineItemMasterList;

        }

        /// <summary>
        /// Loads per-PKVendor client, shipping, discount and promotion info into the configurator,
        /// one vendor at a time. Active vendors and the client mapping are read from oDA only when
        /// the caller passes null, and nothing is sent when no vendor is active.
        /// </summary>
        public static void SetupConfiguratorPKVendorClientInfo(PKVendorList activePKVendors, Dictionary<int, Guid> pkVendorClientMapping, Guid clientID, Guid clientShipID,
         ApplicationObject.clsApplicationObject appObject, IDataAccess.IDataAccess oDA, AProgrammingPoints programmingPoints, User.clsUser oUser,
         CommonLibrary.Quotation.clsQuotation quote, Dictionary<string, AppliedPromotionList> oAppliedPromotionsByPKVendorBackendName, DateTime dtDiscountDate, CommonLibrary.Quotation.clsLineItemMaster lineItemMaster,
         CPBrand oLIMBrand, object oConfigurator, bool UseSeparateAppDomainInterface) {
            //Default Client Info To SetDefaults clientInfo for now, it will be enough to get that done.

            if (activePKVendors == null) {
                activePKVendors = oDA.GetActivePKVendors(true);
            }

            if (activePKVendors.Count > 0) {
                if (pkVendorClientMapping == null) {
                    pkVendorClientMapping = oDA.GetPKVendorClientIDs(clientID);
                }
                // Starts as an empty dictionary so TryGetValue below works even when there is no
                // client ship ID to look up.
                Dictionary<int, Guid> pkVendorClientShipMapping = new Dictionary<int, Guid>();
                if (clientShipID != Guid.Empty) {
                    pkVendorClientShipMapping = oDA.GetPKVendorClientShipIDs(clientShipID);
                }
                foreach (PKVendor pkVendor in activePKVendors) {
                    Guid mappedClientID;
                    // A vendor missing from either mapping leaves the mapped ID as Guid.Empty,
                    // which GetConfiguratorInfoForPKVendor treats as unmapped unless a programming
                    // point supplies one.
                    pkVendorClientMapping.TryGetValue(pkVendor.ID, out mappedClientID);
                    Guid mappedClientShipID;
                    pkVendorClientShipMapping.TryGetValue(pkVendor.ID, out mappedClientShipID);
                    AppliedPromotionList appliedPromotions;
                    // oAppliedPromotionsByPKVendorBackendName must not be null; a vendor without
                    // an entry gets null applied promotions.
                    oAppliedPromotionsByPKVendorBackendName.TryGetValue(pkVendor.BackendName, out appliedPromotions);
                    ConfiguratorInfoByPKVendor clientInfo = GetConfiguratorInfoForPKVendor(clientID, clientShipID, appObject, oDA, programmingPoints, oUser, quote,
                      dtDiscountDate, lineItemMaster, oLIMBrand, pkVendor, mappedClientID, mappedClientShipID, appliedPromotions);
                    // For now, Let's watch for either type of configUI for the one place it is called
                    if (clientInfo != null) {
                        // Selects the interface the configurator object is cast to: the AppDomain
                        // interface gets a serialization, and the direct interface gets the
                        // object. A mismatched flag makes the cast throw.
                        if (UseSeparateAppDomainInterface) {
                            ((IConfigurator)oConfigurator).SetPKVendorConfiguratorData(pkVendor.BackendName, clientInfo.GetSerialization());
                        } else {
                            ((IConfiguratorNoDomain)oConfigurator).SetPKVendorConfiguratorDataNoDomain(pkVendor.BackendName, clientInfo);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns null when the vendor has no data access, or when neither the stored mapping nor
        /// the programming point gives a client ID; otherwise it builds client info, discounts and
        /// promotions from the vendor's data access.
        /// </summary>
        public static ConfiguratorInfoByPKVendor GetConfiguratorInfoForPKVendor(Guid clientID, Guid clientShipID, 
            ApplicationObject.clsApplicationObject appObject, IDataAccess.IDataAccess dataAccess, AProgrammingPoints programmingPoints,
            User.clsUser user, CommonLibrary.Quotation.clsQuotation quote, DateTime discountDate, CommonLibrary.Quotation.clsLineItemMaster lineItemMaster, CPBrand limBrand,
            PKVendor pkVendor, Guid mappedClientID, Guid mappedClientShipID, AppliedPromotionList appliedPromotions) {
            
            ConfiguratorInfoByPKVendor returnValue = null;

            IDataAccess.IDataAccess pkVendorDataAccess = dataAccess.GetPKVendorDataAccess(pkVendor);
            // Starts from a default output so that, without programming points,
            // output.MappedClientID is read from this default.
            CustomPKVendorClientMappingOutputParameters output = new CustomPKVendorClientMappingOutputParameters();
            CustomPKVendorClientMappingInputParameters input = new CustomPKVendorClientMappingInputParameters(quote, appObject, pkVendor, clientID, clientShipID);
            if (programmingPoints != null) {
                output = programmingPoints.UpdatePKVendorClientMapping(input);
            }

            if (pkVendorDataAccess != null) {
                if (mappedClientID != Guid.Empty || output.MappedClientID != Guid.Empty) {
                    if (mappedClientShipID == Guid.Empty) {
                        // The default shipping address is looked up with the stored mapped client
                        // ID, before any programming point override is applied.
                        mappedClientShipID = pkVendorDataAccess.GetIDForDefaultShippingAddress(mappedClientID);
                    }

                    // A programming point client ID replaces both IDs, including a ship ID found
                    // just above.
                    if (output.MappedClientID != Guid.Empty) {
                        mappedClientID = output.MappedClientID;
                        mappedClientShipID = output.MappedShipID;
                    }

                    List<int> preloadPromotionIDs = null;
                    // Forced promotions are preloaded only for the brand's own PKVendor, and
                    // without a quote.
                    if (limBrand != null && limBrand.PKVendorBackendName == pkVendor.BackendName) {
                        preloadPromotionIDs = PreloadForcedPromotions(null, appObject, lineItemMaster);
                    }
                    // The discount date is cut to its date part; this call passes false where the
                    // single-configurator path passes true.
                    ClientInformationPassedToConfigurator clientInfoPassedToConfigurator = pkVendorDataAccess.GetClientInformationPassedToConfigurator(mappedClientID, mappedClientShipID, true, discountDate.Date, false, preloadPromotionIDs);


                    // Allow the programming point to fill in custom discount objects based on the client id / shipping id
                    if (programmingPoints != null) {
                        GetCustomDiscountsParameters GCDparams = new GetCustomDiscountsParameters(quote, appObject, user, clientInfoPassedToConfigurator.Discounts, discountDate.Date);
                        // The programming point gets the discounts loaded so far and its result
                        // replaces them.
                        clientInfoPassedToConfigurator.Discounts = programmingPoints.GetCustomDiscounts(GCDparams).Discounts;
                    }

                    var clientInfo = clientInfoPassedToConfigurator.ClientInfo;
                    // Shipping info is reset to the database copy before the client info is
                    // wrapped for the configurator.
                    clientInfo.ShippingInfo = clientInfo.DatabaseShippingInfo;
                    returnValue = new ConfiguratorInfoByPKVendor(clientInfo, clientInfoPassedToConfigurator.Discounts,
                     clientInfoPassedToConfigurator.Promotions, appliedPromotions);
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Fills clientInfoForConfigurator only when it is null, returning it to the caller through
        /// ref, then sends the configurator a ConfiguratorInfoByPKVendor that carries only applied
        /// promotions.
        /// </summary>
        public static void SetupConfiguratorClientInfo(ref ClientInformationPassedToConfigurator clientInfoForConfigurator,
         Guid clientID, Guid clientShipID, bool GetClientShippingInfo, ApplicationObject.clsApplicationObject appObject, IDataAccess.IDataAccess oDA, 
         AProgrammingPoints programmingPoints, User.clsUser oUser, CommonLibrary.Quotation.clsQuotation quote, Dictionary<string, AppliedPromotionList> oAppliedPromotionsByPKVendorBackendName, DateTime dtDiscountDate, CommonLibrary.Quotation.clsLineItemMaster lineItemMaster,
         CPBrand oLIMBrand, object oConfigurator, bool UseSeparateAppDomainInterface) {

            // This really shouldn't be modified in here since its passed in as an arg
            if (clientInfoForConfigurator == null) {
                List<int> preloadPromotionIDs;

                // When the brand names a PKVendor backend, the line is left out of the promotion
                // preload and only the quote is used.
                if (oLIMBrand != null && !string.IsNullOrEmpty(oLIMBrand.PKVendorBackendName)) {
                    preloadPromotionIDs = PreloadForcedPromotions(quote, appObject, null);
                } else {
                    preloadPromotionIDs = PreloadForcedPromotions(quote, appObject, lineItemMaster);
                }

                // Discounts are fetched for the discount date's date part, with shipping info
                // included only if GetClientShippingInfo is true.
                clientInfoForConfigurator = oDA.GetClientInformationPassedToConfigurator(clientID, clientShipID, GetClientShippingInfo, dtDiscountDate.Date, true, preloadPromotionIDs);

                // Allow the programming point to fill in custom discount objects based on the client id / shipping id
                if (programmingPoints != null) {
                    GetCustomDiscountsParameters GCDparams = new GetCustomDiscountsParameters(quote, appObject, oUser, clientInfoForConfigurator.Discounts, dtDiscountDate.Date);
                    clientInfoForConfigurator.Discounts = programmingPoints.GetCustomDiscounts(GCDparams).Discounts;
                }
            }
            
            //Currently just one Configurator.
            oAppliedPromotionsByPKVendorBackendName.TryGetValue(string.Empty, out AppliedPromotionList appliedPromotions);
            // The first three arguments are null, so client info, discounts and promotions are not
            // passed here; only the applied promotions are set.
            ConfiguratorInfoByPKVendor clientInfo = new ConfiguratorInfoByPKVendor(null, null, null, appliedPromotions);
            if (UseSeparateAppDomainInterface) {
                ((IConfigurator)oConfigurator).SetPKVendorConfiguratorData(null, clientInfo.GetSerialization());
            } else {
                ((IConfiguratorNoDomain)oConfigurator).SetPKVendorConfiguratorDataNoDomain(null, clientInfo);
            }
        }

        // In the case of not reopening the quote everytime, but we need to update the approved discounts / shipping info
        public static void UpdateClientInfoForConfiguratorFromQuote(ClientInformationPassedToConfigurator clientInfoForConfigurator, clsQuotation oQuote) {
            // A null quote makes this a no-op; when a quote is given, clientInfoForConfigurator
            // and its ClientInfo must be non-null.
            if (oQuote != null) {
                clientInfoForConfigurator.ClientInfo.ShippingInfo = oQuote.ShippingInfo;
                if (oQuote.clientinfo != null) {
                    // The contact name comes from the quote's ship name and the contact ID from
                    // its integration ID, only when client info exists.
                    clientInfoForConfigurator.ClientInfo.ContactName = oQuote.clientinfo.ShipName;
                    clientInfoForConfigurator.ClientInfo.ContactID = oQuote.clientinfo.IntegrationID;
                }
                // Approved additional discounts from the quote are merged into the configurator's
                // discount info last.
                UpdateClientDiscountInfoFromQuoteDiscounts(clientInfoForConfigurator, oQuote.AdditionalDiscounts);
            }
        }
    }
    #endregion//Class
}
