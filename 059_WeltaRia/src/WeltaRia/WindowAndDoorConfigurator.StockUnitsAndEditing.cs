#region USING...
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data.SqlClient;
using System.Xml.Serialization;
using System.Security;
using System.Security.Policy;
using System.Security.Permissions;

using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;

using WeltaRia.BillOfMaterials;

using ZALDETIA.CommonLibrary.StockUnits;
using WeltaRia.DEC;
using System.Reflection;
using System.Drawing;
using System.Windows.Forms;
using System.Dynamic;
using ZALDETIA.StockUnitDataAccess;

//Added for Localization
//NOTE:  The order of the usings is important here because localized resource files are not in a separate project
//the resource file strings are defined globally, so we need to do the using based on preference loaded
#if (ZALDETIA_Windows || ZALDETIA_WPF)
using DecGraphicResources;
#else
#endif
using TraceTool;
using System.Web;
using System.Runtime.Remoting.Lifetime;
using ZALDETIA.CommonLibrary.PerformanceData;
#if ZALDETIA_WPF
using ZALDETIA.CommonLibrary.Skinning;
#endif
#endregion


namespace WeltaRia
{
    public partial class WindowAndDoorConfigurator : MarshalByRefObject, ZALDETIA.CommonLibrary.ABTesting.IABTestConsumer, ZALDETIA.CommonLibrary.ABTesting.IABTestConsumerInAppDomain, IConfigurator, IWindowAndDoorConfigurator, IConfiguratorNoDomain
    {

    #region Enable/Disable Preference Changes
        #region ForceQuoteSpecialOrderApproval

        public ZALDETIA.CommonLibrary.QuoteSpecialOrderApprovalChanges ForceQuoteSpecialOrderApproval
        {
            get
            {
                return m_oForceQuoteSpecialOrderApproval;
            }
            set
            {
                m_oForceQuoteSpecialOrderApproval = value;
            }
        }

        #endregion
        #region Quantity
        public bool ApplyQuantityChange(ref ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lom,
            float NewQuantity, ref string ErrorMessage)
        {
            bool bRetVal = false;
            bool bHardLimits = this.ValidateSecurity("AllowHardLimitations");
            try
            {
                ModfifyPkErrorXML(true);

                GetConvertor();

                var changedGroup = ConvertExistingLIMToWG(lom, false, TQWinAssessmentTypes.None, true);
                changedGroup.Quantity = NewQuantity;
                WeltaRia.BusinessLogic.BusinessLogicQandA.RunUpdateTheWorld(changedGroup, true, false, false, false);

                bool bFoundHardLimits = false;
                var limitations = changedGroup.CalcAllLimitations(true, false);

                if (limitations != null && limitations.Count > 0 && !bHardLimits)
                {
                    foreach (Limitations limitation in limitations)
                    {
                        if (limitation.LimitationLevel != LimitationLevels.JustInformation)
                        {
                            ErrorMessage = ErrorMessage + limitation.Message + Environment.NewLine;
                            bFoundHardLimits = true;
                        }
                    }
                }

                if (bFoundHardLimits)
                {
                    bRetVal = false;
                }
                else
                {
                    bRetVal = true;
                }

                if (bRetVal)
                {
                    lom = ConvertWGToLIMForExistingLine(lom, changedGroup, false, true, false, true, false, false);
                }
            }
            catch (Exception ex)
            {
                ErrorMessage = ex.ToString();
                bRetVal = false;
            }
            finally
            {
                ModfifyPkErrorXML(false);
            }

            return bRetVal;
        }

        #endregion
    #endregion

        #region Availability and Promotions
        /// <summary>
        /// Gets or sets the available quote discounts.
        /// </summary>
        public DiscountInfoList AvailableDiscountsNoDomain
        {
            get
            {
                return m_AvailableDiscounts;
            }
            set
            {
                m_AvailableDiscounts = value;
            }
        }

        /// <summary>
        /// Gets or sets the available quote promotions.
        /// </summary>
        public PromotionList AvailablePromotionsNoDomain
        {
            get
            {
                return m_AvailablePromotions;
            }
            set
            {
                m_AvailablePromotions = value;
            }
        }

        #endregion

              #region Centralized Product Filtering

        public CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRuleSets CentralizedProductFilterRulesNoDomain { get; set; }

        public string CentralizedProductFilterRules
        {
            get
            {
                if ((CentralizedProductFilterRulesNoDomain != null))
                {
                    return CentralizedProductFilterRulesNoDomain.GetSerialization();
                }

                return String.Empty;
            }
            set
            {
                CentralizedProductFilterRulesNoDomain = new CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRuleSets();
                CentralizedProductFilterRulesNoDomain.LoadSerialization(value);
                CentralizedProductFilterRulesNoDomain.BuildFilterRulesHashTable();
            }
        }

        #endregion

        #region Client Info
        public ZALDETIA.CommonLibrary.ClientInfo ClientInfoNoDomain
        {
            get
            {
                return oClientInfo;
            }
            set
            {
                oClientInfo = value;
            }
        }

        #endregion

        #region SetAppConfigNoDomain
        public ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration AppConfigNoDomain
        {
            set
            {
                m_oAppConfigCP = value;
            }
        }
        #endregion

        public bool UpdateStockUnitProductKnowledge(ref ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM, ref string Changes, bool IgnoreChangedPKData, bool ForceSaveSKUs, out StockUnitHashCodeList HashCodes, out clsNameValueVisibleList[] OverridePriceModsPerLine)
        {
            int iOldClientSkuID = oLIM.ClientSKUID;

            //Set the client's stock unit to null since we're reversing it
            oLIM.ApplyClientSKU(null, null);
            m_NoClientStockUnits = true;
            var methodParameters = new UpdateProductKnowledgeParams(oLIM, Changes, IgnoreChangedPKData);
            bool bUpdated = UpdateProductKnowledge(methodParameters, ForceSaveSKUs);

            oLIM.LoadSerialization(methodParameters.SerializedLineItemMaster);
            Changes = methodParameters.ChangesXML;

            HashCodes = new StockUnitHashCodeList(3);
            OverridePriceModsPerLine = null;

            if (!bUpdated)
            {
                return false;
            }

            HashCodes.Add(windowgroup.CalculateSKUHashCode(StockUnitHashMethods.ExcludeClientPrefixesNames));
            HashCodes.Add(windowgroup.CalculateSKUHashCode(StockUnitHashMethods.IncludeClientPrefixesNames));

            if (windowgroup.ParadigmPlusAppConfig.PKSetsStockUnitHash)
            {
                HashCodes.Add(windowgroup.CalculateSKUHashCode(StockUnitHashMethods.PKSetsOnly));
            }


            if (iOldClientSkuID > 0 && m_oSKUDA != null)
            {
                var associatedSKUs = m_oSKUDA.GetAssociatedLIStockUnitDescriptionsForLIMStockUnit(iOldClientSkuID, oLIM.BrandID);
                if (associatedSKUs.Count != 0)
                {
                    OverridePriceModsPerLine = new clsNameValueVisibleList[oLIM.LineItems.Count];

                    windowgroup.ClientStockUnitID = iOldClientSkuID;

                    if (!windowgroup.ParadigmPlusAppConfig.RunSecondPassForMullingGroups)
                    {
                        for (var i = 0; i < oLIM.LineItems.Count; i++)
                        {
                            var linum = (ZALDETIA.CommonLibrary.Quotation.clsLineItem)oLIM.LineItems[i];
                            MIREVELCommon pWG = null;

                            foreach (AMullWindowGroup mulWG in windowgroup.mullWindowGroups)
                            {
                                if (mulWG.ID == linum.LineItemID)
                                {
                                    pWG = mulWG.CommonDLL;
                                    break;
                                }
                            }

                            if (pWG == null)
                            {
                                foreach (MIREVELCommon additionalLine in windowgroup.AdditionalLines)
                                {
                                    if (additionalLine.ID == linum.LineItemID)
                                    {
                                        pWG = additionalLine;
                                    }
                                }
                            }

                            if (pWG != null)
                            {
                                var stockUnitDescription = associatedSKUs.GetByLineNumber(linum.Number);

                                if (stockUnitDescription != null)
                                {
                                    pWG.ClientStockUnitID = stockUnitDescription.SKUID;
                                }

                                var perfStartDatestamp = DateTime.Now;
                                pWG.Pricing();
                                if (m_ConfigAppObject != null && m_ConfigAppObject.RecordPerformanceData)
                                {
                                    if (AddPerformanceDataStatic.AddPerformanceDataObject != null)
                                    {
                                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(perfStartDatestamp, DateTime.Now, TimedInfoOperation.UpdatePricingLineItem, true, ConfiguratorTypes.WindowAndDoor, Windowset.GetIdentifierForWindowSetList(windowgroup.WindowSets), m_ConfigAppObject.ConfiguratorSessionID, UseUXConfigurator(), windowgroup.DataAccess.CurrentBrandID);
                                    }
                                }

                                OverridePriceModsPerLine[i] = new clsNameValueVisibleList(pWG.PricingModifiers.Count);
                                foreach (clsNameValueVisible modifier in pWG.PricingModifiers)
                                {
                                    OverridePriceModsPerLine[i].Add((clsNameValueVisible)modifier.Clone());
                                }
                            }
                            else
                            {
                                OverridePriceModsPerLine[i] = (clsNameValueVisibleList)linum.PricingModifiers.Clone();
                            }
                        }
                    }
                }
            }

            return bUpdated;
        }
        #region Stock Unit Reverse Lookup

        public bool DoStockUnitReverseLookup(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lineItemMaster, bool generateAllHashCodes, out StockUnitHashCodeList hashCodes)
        {
            hashCodes = null;
            var con = GetConvertor();
            windowgroup = ConvertExistingLIMToWG(lineItemMaster, false, TQWinAssessmentTypes.None, true);
            con.GenerateBOMXml(windowgroup);

            bool result = windowgroup.DoStockUnitReverseLookup();

            lineItemMaster.ClientSKUID = windowgroup.ClientStockUnitID;

            if (generateAllHashCodes)
            {
                hashCodes = new StockUnitHashCodeList();
                hashCodes.Add(windowgroup.CalculateSKUHashCode(StockUnitHashMethods.ExcludeClientPrefixesNames));
                hashCodes.Add(windowgroup.CalculateSKUHashCode(StockUnitHashMethods.IncludeClientPrefixesNames));

                if (windowgroup.ParadigmPlusAppConfig.PKSetsStockUnitHash)
                {
                    hashCodes.Add(windowgroup.CalculateSKUHashCode(StockUnitHashMethods.PKSetsOnly));
                }
            }

            return result;
        }

        public bool DoStockUnitReverseLookup(ref string lineItemMasterSerialized, bool generateAllHashCodes, out string hashCodesSerialized)
        {
            hashCodesSerialized = null;

            clsLineItemMaster lineItemMaster = new clsLineItemMaster();
            lineItemMaster.LoadSerialization(lineItemMasterSerialized);
            StockUnitHashCodeList hashCodes;
            bool result = this.DoStockUnitReverseLookup(lineItemMaster, generateAllHashCodes, out hashCodes);
            lineItemMasterSerialized = lineItemMaster.GetSerialization();

            if (generateAllHashCodes && hashCodes != null)
            {
                hashCodesSerialized = hashCodes.GetSerialization();
            }

            return result;
        }
        #endregion

        #region New/Edit Line Item for Stock Units
        public bool NewStockUnitLineItemMaster(ref string lom, out string HashCodes)
        {
            clsLineItemMaster cllom = new clsLineItemMaster();
            cllom.LoadSerialization(lom);
            StockUnitHashCodeList cHashCodes;
            bool returnValue = this.NewStockUnitLineItemMaster(ref cllom, out cHashCodes);
            HashCodes = cHashCodes.GetSerialization();
            if (returnValue && cllom != null)
            {
                lom = cllom.GetSerialization();
            }
            return returnValue;
        }
        public bool NewStockUnitLineItemMaster(ref ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM, out StockUnitHashCodeList HashCodes)
        {
            m_NoClientStockUnits = true;
            m_lsBrandIDsUsed = new List<int>();
            m_lsBrandIDsUsed.Add(m_iCurrentBrandID);
            ConfiguratorLineItemMasterParams oParams = new ConfiguratorLineItemMasterParams() { LineItemMaster = oLIM };
            NewLineItemMasterSingle(oParams);
            bool returnValue = this.m_iReturnCode == ConfiguratorReturnCode.Normal;
            HashCodes = new StockUnitHashCodeList(3);
            if (returnValue)
            {
                oLIM = oParams.LineItemMaster;
                HashCodes.Add(windowgroup.CalculateSKUHashCode(StockUnitHashMethods.ExcludeClientPrefixesNames));
                HashCodes.Add(windowgroup.CalculateSKUHashCode(StockUnitHashMethods.IncludeClientPrefixesNames));
                if (windowgroup.ParadigmPlusAppConfig.PKSetsStockUnitHash)
                {
                    HashCodes.Add(windowgroup.CalculateSKUHashCode(StockUnitHashMethods.PKSetsOnly));
                }
            }
            return returnValue;
        }

        public bool EditStockUnitLineItemMaster(ref string lom, out string HashCodes)
        {
            clsLineItemMaster cllom = new clsLineItemMaster();
            cllom.LoadSerialization(lom);
            StockUnitHashCodeList cHashCodes;
            bool returnValue = this.EditStockUnitLineItemMaster(ref cllom, out cHashCodes);
            HashCodes = cHashCodes.GetSerialization();
            if (returnValue && cllom != null)
            {
                lom = cllom.GetSerialization();
            }
            return returnValue;
        }
        public bool EditStockUnitLineItemMaster(ref ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM, out StockUnitHashCodeList HashCodes)
        {
            m_NoClientStockUnits = true;
            ConfiguratorLineItemMasterParams oParams = new ConfiguratorLineItemMasterParams();
            oParams.LineItemMaster = oLIM;
            bool OK = EditLineItemMaster(oParams);
            oLIM = oParams.LineItemMaster;
            HashCodes = new StockUnitHashCodeList(3);
            if (OK)
            {
                HashCodes.Add(windowgroup.CalculateSKUHashCode(StockUnitHashMethods.ExcludeClientPrefixesNames));
                HashCodes.Add(windowgroup.CalculateSKUHashCode(StockUnitHashMethods.IncludeClientPrefixesNames));
                if (windowgroup.ParadigmPlusAppConfig.PKSetsStockUnitHash)
                {
                    HashCodes.Add(windowgroup.CalculateSKUHashCode(StockUnitHashMethods.PKSetsOnly));
                }

            }
            return OK;
        }
        #endregion

        #region Bom Items
        /// <summary>
        /// Retrieve the list of Bom item names
        /// </summary>
        /// <param name="itemType">Assembly, Instruction, Part, Subcomponent</param>
        /// <returns>Returns a list of names</returns>
        public string[] GetBomItemNames(ConfiguratorBomItemTypes itemType)
        {
            switch (itemType)
            {
                case ConfiguratorBomItemTypes.Assembly:
                    return oDA.GetBomAssemblyDefinitions().Select(x => x.Value.Name).ToArray();
                case ConfiguratorBomItemTypes.Instruction:
                    return oDA.GetBomInstructionDefinitions().Where(x => x.Value.Classification != WeltaRia.BillOfMaterials.InstructionClassifications.Subcomponent).Select(x => x.Value.Name).ToArray();
                case ConfiguratorBomItemTypes.Part:
                    return oDA.GetBomPartDefinitions().Select(x => x.Value.Name).ToArray();
                case ConfiguratorBomItemTypes.Subcomponent:
                    return oDA.GetBomInstructionDefinitions().Where(x => x.Value.Classification != WeltaRia.BillOfMaterials.InstructionClassifications.Instruction).Select(x => x.Value.Name).ToArray();
                default:
                    return null;
            }
        }
        #endregion

        #region Form Load_Close_/If a winform, Class WIndow Form/
        #region THISDOCUMENT_CLOSE

        protected void ThisDocument_Close()
        {
            WinFormsHelper.Cleanup();
        }

        #endregion
        #endregion

#region Public Methods
#region Edit LIM
        /// <summary>
        /// Loads and Edits existing Line Item Master.
        /// </summary>
        /// <param name="oParams"></param>
        /// <returns></returns>
        /// <remarks></remarks>
        public virtual bool EditLineItemMaster(ConfiguratorLineItemMasterParams oParams)
        {
            bool blnRV = false;
            Cursor.Current = Cursors.WaitCursor;

            try
            {
                clsLineItemMaster oLIM = oParams.LineItemMaster;

                m_ConfigAppObject.UpdatePreferencesAvailableOnDEC = oParams.UpdatePreferences;
                m_lsBrandIDsUsed = new List<int>();
                m_lsBrandIDsUsed.Add(m_iCurrentBrandID);

                // If touchquote is in assessment mode that does not have a productid it should be similar to the new window assessment mode.
                var assessmentModeLocal = TQWinAssessmentTypes.None;
                if (AssessmentModesExtensions.IsTrue(oParams.InAssessmentMode))
                {
                    if (oLIM.TouchQuote.ProductId > 0)
                    {
                        assessmentModeLocal = TQWinAssessmentTypes.None;
                    }
                    else
                    {
                        assessmentModeLocal = TQWinAssessmentTypes.NewWindow;
                    }
                }

                var editWG = ConvertExistingLIMToWG(oLIM, false, assessmentModeLocal, false);

                //To set the asessment mode to New window assessment.

                if (AssessmentModesExtensions.IsTrue(oParams.InAssessmentMode))
                {
                    assessmentModeLocal = TQWinAssessmentTypes.NewWindow;
                }
                if (WindowGroup.IsWindowGroupEmpty(editWG) && editWG.ParadigmPlusAppConfig.EmptyWindowGroupsAreCustomProcess)
                {
                    ZALDETIA.CommonLibrary.ZALDETIABox.Show(editWG.ParadigmPlusAppConfig.EditEmptyLineError, Strings.EditLine); return false;
                }
                m_ConfigAppObject.DisableConfiguratorQty = oParams.ConfiguratorCalledFromPurchaseView;

                m_ConfigAppObject.ConfiguratorSessionID = Guid.NewGuid();
                ConfigurationSessionPerformanceData.ConfigurationSessionID = m_ConfigAppObject.ConfiguratorSessionID;
                var dtStart = DateTime.Now;

                LineItemMasterList lstLineItemMaster;
                DecDialogResults dlgResult;
                TouchQuoteParameters tqParams = null;
                if (!string.IsNullOrEmpty(oParams.TouchQuoteParametersSerialized))
                {
                    tqParams = new TouchQuoteParameters();
                    tqParams.LoadSerialization(oParams.TouchQuoteParametersSerialized);
                }

                var pricingResult = ConfigurationStatus.Incomplete;

                bool bUseUXC = false;
                clsLineItemMaster resultLIM = null;

                //Check it to see which version to call
                if (editWG.ParadigmPlusAppConfig.RunStainedGlassOnly)
                {
                    lstLineItemMaster = null;
                    this.windowgroup = editWG;
                    dlgResult = EditWindowGroupStainedGlass(editWG, oLIM, out pricingResult);
                }
                else if (AssessmentModesExtensions.IsTrue(oParams.InAssessmentMode))
                {
                    bUseUXC = true;
                    lstLineItemMaster = null;

                    dlgResult = EditWindowGroupAssessment(editWG, oLIM, out resultLIM, oParams);
                }
                else if (!UseUXConfigurator())
                {
                    lstLineItemMaster = null;
                    dlgResult = EditWindowGroupDEC(editWG, oLIM, false);
                }
                else
                {
                    bUseUXC = true;

                    dlgResult = EditWindowGroupUXC(editWG, oLIM, out resultLIM, AllowMultiSelect, oParams.BaseLIMObjectForNewLine, out lstLineItemMaster, tqParams);
                }
                oParams.LineItemMasterList = lstLineItemMaster;

                int convertedDlgResult = dlgResult == DecDialogResults.Cancel ? 2 : 1;
                var dtEnd = DateTime.Now;
                if (!bUseUXC && m_ConfigAppObject != null && m_ConfigAppObject.RecordPerformanceData)
                {
                    if (AddPerformanceDataStatic.AddPerformanceDataObject != null)
                    {
                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(dtStart, dtEnd, TimedInfoOperation.EditWindowGroup, true, ConfiguratorTypes.WindowAndDoor, Windowset.GetIdentifierForWindowSetList(editWG.WindowSets), m_ConfigAppObject.ConfiguratorSessionID, UseUXConfigurator(), editWG.DataAccess.CurrentBrandID);
                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(dtStart, dtEnd, TimedInfoOperation.EditWindowGroup_Datebase, true, ConfiguratorTypes.WindowAndDoor, Windowset.GetIdentifierForWindowSetList(editWG.WindowSets), m_ConfigAppObject.ConfiguratorSessionID, UseUXConfigurator(), editWG.DataAccess.CurrentBrandID);
                    }
                }

                if (convertedDlgResult == 1)
                {
                    if (!bUseUXC)
                    {
                        Cursor.Current = Cursors.WaitCursor;
                        BusinessLogic.BusinessLogicQandA.SavePreferenceChanges(editWG, m_ConfigAppObject, PreferenceGroupsConfiguration, PreferenceGroupsConfigurationXML);

                        resultLIM = GetConvertor().ConvertWGToLIMForEditLine(oLIM, editWG, pricingResult, m_oAppConfigCP, bKeepOverRidePricing, m_bKeepOverriddenCustomerPricing, GetConfiguratorVersion(), ShowSpecialOrderForm, WeltaRia.DECGraphic.DecGraphicResources.Strings.SpecialDescription, m_iNextMinorLineNumber, default(ZALDETIA.CommonLibrary.Quotation.InitialConfigurationMethods), DisplayWarrantyInfo);


                        if (!bUseUXC && m_ConfigAppObject != null && m_ConfigAppObject.RecordPerformanceData)
                        {
                            if (AddPerformanceDataStatic.AddPerformanceDataObject != null)
                            {
                                AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(dtStart, dtEnd, TimedInfoOperation.EditWindowGroup_Conversion, true, ConfiguratorTypes.WindowAndDoor, Windowset.GetIdentifierForWindowSetList(editWG.WindowSets), m_ConfigAppObject.ConfiguratorSessionID, UseUXConfigurator(), editWG.DataAccess.CurrentBrandID);
                            }
                        }
                        if (editWG.ForceQuoteSpecialOrderApproval != ZALDETIA.CommonLibrary.QuoteSpecialOrderApprovalChanges.NoChange)
                        {
                            ForceQuoteSpecialOrderApproval = editWG.ForceQuoteSpecialOrderApproval;
                        }
                    }

                    oParams.LineItemMaster = resultLIM;

                    blnRV = true;

                    if (m_bRunNomenclaturePKTesting)
                    {
                        oParams.NomenclatureTestResults = m_oNomenclaturePKTestData;
                    }
                }

                oParams.UpdatePreferences = m_ConfigAppObject.UpdateConfigurationPreferences;
                oParams.UpdatedPreferences = oDA.GetPreferences(m_lsBrandIDsUsed);

            }
            catch (MissingWindowsetException ex)
            {
                blnRV = false;
                ZALDETIA.CommonLibrary.ZALDETIABox.Show(ex.Message, Strings.EditLine, MessageBoxButtons.OK, SystemIcons.Error);
            }
            catch (MissingSeriesException ex)
            {
                blnRV = false;
                ZALDETIA.CommonLibrary.ZALDETIABox.Show(ex.Message, Strings.EditLine, MessageBoxButtons.OK, SystemIcons.Error);
            }
            catch (FilteredWindowsetException ex)
            {
                blnRV = false;
                ZALDETIA.CommonLibrary.ZALDETIABox.Show(ex.Message, Strings.EditLine, MessageBoxButtons.OK, SystemIcons.Error);
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
            return blnRV;
        }
#endregion
#endregion
    }
}
