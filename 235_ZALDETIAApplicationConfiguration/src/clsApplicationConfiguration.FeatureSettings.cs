/*
 * Exposes feature switches, captions, limits and related objects of the application configuration,
 * mostly as read-only properties over m_-prefixed fields or as auto-properties whose setters only
 * this class can call. Two private loaders fill part of that state.
 * FindTerminalServicesDatabaseDirectory reads an XML file beside the assembly into terminal-server
 * fields. GetConfiguratorQtyLimits turns an XML node into the quantity limit and warning tables
 * that ConfiguratorQtyLimits and ConfiguratorQtyWarnings return. ServiceOrderEnabled,
 * ResourceScheduleModule and UseLineLevelInstallation combine their stored switch with
 * m_bSIRLicensed, so they can read false even when that switch is on.
 */
namespace ZALDETIA.ApplicationConfiguration
{
    using ZALDETIA.CommonLibrary;
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Xml;

    public partial class clsApplicationConfiguration : ILoginConfiguration
    {
        /// <summary>
        /// Passes m_bGlobalChangesSearchAndReplace through unchanged. Like most getters in this
        /// class, it adds no default or derived logic.
        /// </summary>
        public bool GlobalChangesSearchAndReplace
        {
            get { return m_bGlobalChangesSearchAndReplace; }
        }

        /// <summary>
        /// The private setter means only code inside clsApplicationConfiguration can assign this
        /// property. Until then it reads as null, the default for a string auto-property.
        /// </summary>
        public string GlobalChangesProductSearchMenuText { get; private set; }

        #region ReorderPriceNotification

        public bool DisableReorderPriceNotification
        {
            get { return m_bDisableReorderPriceNotification; }
        }

        #endregion

        #region ReturnLines

        /// <summary>
        /// These returns settings are independent auto-properties with private setters. Each bool
        /// reads false and the string null until the class assigns it. No getter makes one of them
        /// depend on another.
        /// </summary>
        public bool ShowNewReturnButton { get; private set; }
        public bool OnlyAllowReturnsWhenInvoiced { get; private set; }
        public bool ShowAddRemoveForReturns { get; private set; }
        public string NewReturnButtonText { get; private set; }
        public bool ShowReturnsInQuoteView { get; private set; }

        public bool AllowReturnsOnServiceOrders { get; private set; }

        #endregion

        /// <summary>
        /// The four ContactForJob members read separate fields. ContactForJobShow does not gate the
        /// name, message or note type id, so those are returned whatever the show flag holds.
        /// </summary>
        public bool ContactForJobShow { get { return m_bContactForJobShow; } }

        public string ContactForJobName { get { return m_sContactForJobName; } }

        public string ContactForJobMessage { get { return m_sContactForJobMessage; } }

        /// <summary>
        /// Returned as stored, with no check here that the id is positive or refers to an existing
        /// note type.
        /// </summary>
        public int ContactForJobNoteTypeValidationID { get { return m_iContactForJobNoteTypeValidationID; } }

        public bool UseAlternativeItemID { get { return m_bUseAlternativeItemID; } }

        public bool AlwaysKeepOverriddenCustomerPrices { get { return m_bAlwaysKeepOverriddenCustomerPrices; } }

        public bool DefaultKeepCustomerPricesOption { get { return m_bDefaultKeepCustomerPricesOption; } }

        public bool ShowUserManagementSalesRepsTab { get { return m_bShowUserManagementSalesRepsTab; } }
        public string UserManagementSalesRepsTabName { get { return m_sUserManagementSalesRepsTabName; } }

        /// <summary>
        /// Returns the same stored object reference on each read. Callers cannot replace it through
        /// this property, and it reads null until the class assigns it.
        /// </summary>
        public NewQuoteQuestionsConfig NewQuoteQuestions { get; private set; }

        /// <summary>
        /// This switch is an int rather than a bool, and the getter passes the stored number
        /// through without mapping it to true or false.
        /// </summary>
        public int EnableDealerPrefix { get { return m_iEnableDealerPrefix; } }

        public bool ClientsCanHaveSubAccounts { get { return m_bClientsCanHaveSubAccounts; } }

        /// <summary>
        /// HtmlTitleBar and HtmlTitleBarPath are stored separately. The flag does not check that a
        /// path has been set.
        /// </summary>
        public bool HtmlTitleBar { get { return m_bHtmlTitleBar; } }
        public string HtmlTitleBarPath { get; private set; }

        public bool ShowUpdateAllLineItemsButton { get { return m_ShowUpdateAllLineItemsButton; } }

        public string PrintButtonWarning { get { return m_sPrintButtonWarning; } }

        public bool EnableSharedContacts { get { return m_bEnableSharedContacts; } }

        #region ChildLines

        public bool ShowChildLinesOnReports { get { return m_bShowChildLinesOnReports; } }

        #endregion

        public string PriceModButtonName { get { return m_sPriceModButtonName; } }

        public bool AllowUpdatePKAfterBooking { get { return m_bAllowUpdatePKAfterBooking; } }

        #region SystemDescriptorsName
        /// <summary>
        /// The state and zip descriptor names are plain strings returned as is, with no fallback
        /// text when empty, unlike DatabaseName.
        /// </summary>
        public string SystemNameStateName { get { return m_sSystemNameStateName; } }

        public string SystemNameZipName { get { return m_sSystemNameZipName; } }
        #endregion

        #region EnableLineItemZeroQtyOnReports

        public bool EnableLineItemZeroQtyOnReports { get { return m_bEnableLineItemZeroQtyOnReports; } }

        #endregion

        #region loadusersforquotesearch
        public bool LoadUsersForQuoteSearch { get { return m_bolLoadUsersForQuoteSearch; } }
        #endregion

        #region "loadclientsforquotesearch"
        public bool LoadClientsForQuoteSearch { get { return m_bolLoadClientsForQuoteSearch; } }
        #endregion

        #region great plains

        public string SpecialOrderApprovalLabelText { get { return m_sSpecialOrderApprovalLabelText; } }

        public string ContractAdjustmentsText { get { return m_sContractAdjustmentsText; } }

        public bool ContractAdjustmentsEnabled { get { return m_bContractAdjustmentsEnabled; } }

        public bool InstallationLinesEnabled { get { return m_bInstallationLinesEnabled; } }

        public bool AllowLineItemSearch { get { return m_bAllowLineItemSearch; } }

        #endregion

        #region touch time configuration

        /// <summary>
        /// The configuration objects in this part are held by private-set auto-properties. Outside
        /// code can read the reference but not swap it, and each read yields the same instance.
        /// </summary>
        public TouchTimeConfiguration TouchTimeConfiguration { get; private set; }

        #endregion

        #region resource schedule configuration

        public ResourceSchedulingConfiguration ResourceSchedulingConfiguration { get; private set; }

        #endregion

        public ClientSearchConfiguration ClientSearchConfiguration { get; private set; }

        #region screen flow changes

        public bool EditServiceLinesWithOriginalPK { get { return m_bEditServiceLinesWithOriginalPK; } }

        #endregion

        #region repair-service

        public bool LockupServiceAllowed { get { return m_bLockupServiceAllowed; } }

        public bool WarrantyServiceAllowed { get { return m_bWarrantyServiceAllowed; } }

        /// <summary>
        /// True only when both the stored service-order switch and m_bSIRLicensed are true. Enabled
        /// but unlicensed gives false, and licensed but disabled gives false. The neighbouring
        /// service settings read their own values without this licence check.
        /// </summary>
        public bool ServiceOrderEnabled { get { return m_bServiceOrderEnabled && m_bSIRLicensed; } }

        public bool ApplyDealerTaxToServiceOrderLines { get { return m_bApplyDealerTaxToServiceOrderLines; } }

        public bool ServiceOrderAllowExternalUsers { get; private set; }

        public bool ServiceOrderCanSwitchDealerServiceLineToManufacturerServiceLine { get; private set; }

        #endregion

        public bool ReleaseScreensSeparatelyEnabled { get { return m_bReleaseScreensSeparatelyEnabled; } }

        public bool ProductionPaperworkIncludedInReports { get { return m_bProductionPaperworkIncludedInReports; } }

        /// <summary>
        /// IP, port and name are all kept as strings. The port is not parsed to a number here, so
        /// any conversion, and the handling of a non-numeric value, falls to the reader.
        /// </summary>
        public string ProductionPaperworkRemoteServerIP { get; private set; }

        public string ProductionPaperworkRemoteServerPort { get; private set; }

        public string ProductionPaperworkRemoteServerName { get; private set; }

        public string OrderPricingUpdateMessage { get { return m_sOrderPricingUpdateMessage; } }
        public bool RemakesEnabled { get { return m_bRemakesEnabled; } }
        /// <summary>
        /// Both queue values are ints returned with no unit conversion or range check in this
        /// class.
        /// </summary>
        public int ImportQueueInterval { get { return m_iImportQueueInterval; } }
        public int ImportQueueTimeout { get { return m_iImportQueueTimeout; } }
        public string SystemNameDealerMisc { get { return m_sSystemNameDealerMisc; } }
        public bool DisableDealerShippingChargeEdit { get { return m_bDisableDealerShippingChargeEdit; } }
        public bool SelectBrandsOnNewLine { get { return m_bSelectBrandsOnNewLine; } }
        /// <summary>
        /// Returns the stored BrandFilterType enum value from CommonLibrary.Brands unchanged.
        /// </summary>
        public CommonLibrary.Brands.BrandFilterType BrandFilter { get { return m_eBrandFilter; } }
        public bool DisableDealerHandlingChargeEdit { get { return m_bDisableDealerHandlingChargeEdit; } }
        public bool DisableDealerMiscChargeEdit { get { return m_bDisableDealerMiscChargeEdit; } }
        public bool UseClientPreferences { get { return m_bUseClientPreferences; } }
        public bool HideUserPreferences { get { return m_bHideUserPreferences; } }
        public bool UseTouchQuoteAssessmentsInCenterpoint { get { return m_bUseTouchQuoteAssessmentsInCenterpoint; } }
        public bool UseTouchQuoteForWindowsApplication { get { return m_bUseTouchQuoteForWindowsApplication; } }
        /// <summary>
        /// The private setter writes straight to m_bTouchQuoteUsesRealCatalogs, so assigning the
        /// property inside the class and writing the field have the same effect. Outside code can
        /// only read it.
        /// </summary>
        public bool TouchQuoteUsesRealCatalogs { get { return m_bTouchQuoteUsesRealCatalogs; } private set { m_bTouchQuoteUsesRealCatalogs = value; } }
        /// <summary>
        /// Unlike its neighbours, this auto-property has a public setter. Any caller holding the
        /// configuration can change it at run time, and every later reader of the same instance
        /// sees the new value.
        /// </summary>
        public bool TemplateOptionCreationShowLineItemMaster { get; set; }
        public bool TouchQuoteAssessmentsAreReadOnlyOnceConfigured { get { return m_bTouchQuoteAssessmentsAreReadOnlyOnceConfigured; } }

        public bool HideTouchQuoteBuildButton { get { return m_bHideTouchQuoteBuildButton; } }
        /// <summary>
        /// Signature width and height are separate ints, returned without any check that they are
        /// positive.
        /// </summary>
        public int TouchQuoteSignatureWidth { get { return m_iTouchQuoteSignatureWidth; } }
        public int TouchQuoteSignatureHeight { get { return m_iTouchQuoteSignatureHeight; } }
        public string TouchQuoteLineItemsTabButtonText { get { return m_sTouchQuoteLineItemsTabButtonText; } }
        public string TouchQuoteLineItemsTabButtonImage { get { return m_sTouchQuoteLineItemsTabButtonImage; } }

        #region Attribute Filter

        public bool UseAttributesPKFiltering { get { return m_UseAttributesPKFiltering; } }
        public bool ShowNonVisibleAnswersInAttributeDisplay { get { return m_ShowNonVisibleAnswersInAttributeDisplay; } }

        #endregion

        public string CancelEngineeringButtonLabel { get { return m_sCancelEngineeringButtonLabel; } }

        #region SpecialOrderForm

        public bool AllowSpecialOrderLineBOMEdit { get { return m_bAllowSpecialOrderLineBOMEdit; } }

        public bool ShowAssignedToFieldInSpecialOrderForm { get { return m_bShowAssignedToFieldInSpecialOrderForm; } }

        public bool ShowBrandFieldInSpecialOrderForm { get { return m_bShowBrandFieldInSpecialOrderForm; } }

        public bool ShowTerritoryFieldInSpecialOrderForm { get { return m_bShowTerritoryFieldInSpecialOrderForm; } }

        public bool ShowOriginalSubmissionFieldInSpecialOrderForm { get { return m_bShowOriginalSubmissionFieldInSpecialOrderForm; } }

        public string SpecialOrderAdvanceStatusButtonName { get { return m_sSpecialOrderAdvanceStatusButtonName; } }

        public bool DefaultSpecialOrderStatusUponEngineering { get { return m_bDefaultSpecialOrderStatusUponEngineering; } }

        public string TerritoryColumnInClientsTable { get { return m_sTerritoryColumnInClientsTable; } }

        public string TerritoryColumnInUsersTable { get { return m_sTerritoryColumnInUsersTable; } }

        public string SpecialOrderListPriceLabelName { get { return m_sSpecialOrderListPriceLabelName; } }

        public bool ShowDealerPriceOnSpecialOrderForm { get { return m_bShowDealerPriceOnSpecialOrderForm; } }

        public bool ShowListPriceOnSpecialOrderForm { get { return m_bShowListPriceOnSpecialOrderForm; } }
        #endregion

        public string SeparateShipDateToolbarButtonLabel { get { return m_sSeparateShipDateToolbarButtonLabel; } }

        public string ManagedAccessoriesCustomMessage { get; private set; }

        public string ManagedAccessoriesFormClass { get { return m_sManagedAccessoriesFormClass; } }

        public string ManagedAccessoriesFormAssembly { get { return m_sManagedAccessoriesFormAssembly; } }

        public string WebAuthenticationKey { get { return m_sWebAuthenticationKey; } }

        public bool SavePKTestData { get { return m_bSavePKTestData; } }

        public string SDFCorruptionHandlingMessage { get; private set; }

        /// <summary>
        /// Reads TerminalServerPaths.xml from the folder holding this assembly and copies up to
        /// four settings into fields. If the file is absent nothing changes, so those fields keep
        /// whatever values they already had. Child elements of the root are matched by their
        /// lowercased, trimmed name. Unknown names and comment nodes fall through every branch, and
        /// a name that appears twice overwrites the earlier value. XmlDocument.Load throws on
        /// malformed XML, and nothing here catches that.
        /// </summary>
        private void FindTerminalServicesDatabaseDirectory()
        {
            // Assembly.Location is the full path of the loaded assembly file. GetDirectoryName
            // strips the file name, so the XML file is looked for beside it.
            string sPath = typeof(clsApplicationConfiguration).Assembly.Location;
            string sServerPathFile = System.IO.Path.GetDirectoryName(sPath);
            // The file name is appended with a literal backslash rather than Path.Combine, so the
            // path is built with Windows separators.
            sServerPathFile += "\\TerminalServerPaths.xml";

            if (System.IO.File.Exists(sServerPathFile))
            {
                XmlDocument oPaths = new XmlDocument();
                oPaths.Load(sServerPathFile);
                foreach (XmlNode oNode in oPaths.DocumentElement.ChildNodes)
                {
                    // Lowercasing before the compare makes TSDatabasePath, tsdatabasepath and
                    // TSDATABASEPATH all match this branch.
                    if (oNode.Name.ToLower().Trim() == "tsdatabasepath")
                    {
                        m_sTerminalServerDatabaseDirectory = oNode.InnerText;
                        string sUser = System.Environment.GetEnvironmentVariable("USERNAME");
                        if (sUser != null && sUser.Length > 0)
                        {
                            m_sTerminalServerDatabaseDirectory = System.IO.Path.Combine(m_sTerminalServerDatabaseDirectory, sUser);
                        }
                        // Removes one trailing backslash: D:\TS\ becomes D:\TS, but D:\TS\\ only
                        // becomes D:\TS\. After a user name has been combined in, the path
                        // normally ends with that name, so the trim mainly affects the no-user
                        // case.
                        if (m_sTerminalServerDatabaseDirectory.EndsWith("\\"))
                        {
                            m_sTerminalServerDatabaseDirectory = m_sTerminalServerDatabaseDirectory.Substring(0, m_sTerminalServerDatabaseDirectory.LastIndexOf("\\"));
                        }
                    }
                    else if (oNode.Name.ToLower().Trim() == "portfilespath")
                    {
                        // Taken verbatim: unlike the database path, this setting gets no user
                        // subfolder and no trailing-backslash trim.
                        m_sPortsFilesDirectory = oNode.InnerText;
                    }
                    else if (oNode.Name.ToLower().Trim() == "minutesfromwarningtoshutdown")
                    {
                        // int.TryParse writes 0 to the field when the text is not a valid integer.
                        // A bad value therefore replaces any earlier number with 0 instead of
                        // leaving it alone.
                        int.TryParse(oNode.InnerText, out m_iMinutesFromWarningToShutdownForTS);
                    }
                    else if (oNode.Name.ToLower().Trim() == "forceterminalservicesshutdown")
                    {
                        // bool.TryParse accepts only true or false, ignoring case and surrounding
                        // whitespace. Text such as 1 or yes sets the field to false.
                        bool.TryParse(oNode.InnerText, out m_bForceTerminalServicesShutdown);
                    }
                }
            }
        }

        /// <summary>
        /// Rebuilds the per-configurator quantity tables from the children of node. Each child is
        /// expected to carry ConfiguratorType, MaxQty and WarnQty elements. Both tables are cleared
        /// first, so each call replaces the previous contents rather than adding to them. Readers
        /// holding the tables through ConfiguratorQtyLimits or ConfiguratorQtyWarnings see the new
        /// contents.
        /// </summary>
        private void GetConfiguratorQtyLimits(XmlNode node)
        {
            m_oConfiguratorQtyLimits.Clear();
            m_oConfiguratorQtyWarnings.Clear();
            XmlNode oNameNode = null;
            XmlNode oMaxNode = null;
            XmlNode oWarningNode = null;
            foreach (XmlNode oChild in node.ChildNodes)
            {
                // SelectSingleNode with a bare name looks only at direct children of oChild and
                // returns null when the element is absent. A child without ConfiguratorType
                // therefore adds to neither table.
                oNameNode = oChild.SelectSingleNode("ConfiguratorType");
                oMaxNode = oChild.SelectSingleNode("MaxQty");
                oWarningNode = oChild.SelectSingleNode("WarnQty");

                // The limit and the warning are added independently. ConfiguratorType 3 with
                // MaxQty 50 and WarnQty 40 maps 3 to 50 in the limits and 3 to 40 in the warnings.
                // A child with only MaxQty 50 adds the limit but no warning entry.
                if (oNameNode != null && oMaxNode != null)
                {
                    // int.Parse throws FormatException for blank or non-numeric text and
                    // OverflowException for numbers outside the int range. Either leaves the loop
                    // early, and since the tables were cleared beforehand, only the entries added
                    // so far remain.
                    m_oConfiguratorQtyLimits.Add(int.Parse(oNameNode.InnerText), int.Parse(oMaxNode.InnerText));
                }
                if (oNameNode != null && oWarningNode != null)
                {
                    m_oConfiguratorQtyWarnings.Add(int.Parse(oNameNode.InnerText), int.Parse(oWarningNode.InnerText));
                }
            }
        }

        public bool StoreQuoteContactInformation
        { get { return m_bStoreQuoteContactInformation; } }

        public bool ForceUpdatePKForNonPPConfigurator
        {
            get { return m_bForceUpdatePKForNonPPConfigurator; }
        }

        public bool ForceUpdatePKUponLIModification
        {
            get { return m_bForceUpdatePKUponLIModification; }
        }

        #region delete or cancel lines after ordering

        /// <summary>
        /// These three line-removal switches are separate private-set auto-properties. No getter
        /// makes the removal options depend on CanDeleteLinesAfterOrdering.
        /// </summary>
        public bool CanDeleteLinesAfterOrdering { get; private set; }
        public bool RemoveCanceledAndDeletedLinesFromSystem { get; private set; }
        public bool RemoveCanceledAndDeletedLinesForCreateAlternate { get; private set; }

        #endregion

        #region tvp

        public bool UpdateQuotePricesFromManagedAccessoriesPurchaseView
        { get { return m_bUpdateQuotePricesFromManagedAccessoriesPurchaseView; } }

        #endregion

        #region advanced search

        public bool AdvancedSearchCreationDateOnlyShowDatePart
        { get { return m_bAdvancedSearchCreationDateOnlyShowDatePart; } }

        #endregion

        public bool AllowSpecialOrderUnitModifyBeforeAssignToEngineer
        { get { return m_bAllowSpecialOrderUnitModifyBeforeAssignToEngineer; } }

        #region multithreaded upload

        /// <summary>
        /// Returned as a raw int, with no unit conversion or minimum applied here.
        /// </summary>
        public int UploadQuoteThreadTime { get { return m_iUploadQuoteThreadTime; } }

        #endregion

        #region full client and user management searches

        /// <summary>
        /// The client and user management search switches are read from separate fields, so either
        /// form can be forced without the other.
        /// </summary>
        public bool ForceSearchOnClientManagementForm
        {
            get { return m_bForceSearchOnClientManagementForm; }
        }

        public bool ForceSearchOnUserManagementForm
        {
            get { return m_bForceSearchOnUserManagementForm; }
        }

        #endregion

        #region Client-type tree node
        public bool UseDealerClientType
        {
            get { return m_bUseDealerClientType; }
        }
        #endregion

        #region quote verification

        /// <summary>
        /// The queue switch and the per-client, per-user-kind and per-action requirements are
        /// independent fields. The getters do not combine them, so a requirement can read true
        /// while EnableQuoteVerificationQueue reads false. Readers decide how they interact.
        /// </summary>
        public bool EnableQuoteVerificationQueue { get { return m_bEnableQuoteVerificationQueue; } }
        public bool RequireQuoteVerificationForAllClients { get { return m_bRequireQuoteVerificationForAllClients; } }
        public bool RequireQuoteVerificationForInternalUsers { get { return m_bRequireQuoteVerificationForInternalUsers; } }
        public bool RequireQuoteVerificationForExternalUsers { get { return m_bRequireQuoteVerificationForExternalUsers; } }
        public bool RequireQuoteVerificationForQuoteCertify { get { return m_bRequireQuoteVerificationForQuoteCertify; } }
        public bool RequireQuoteVerificationForQuoteEngineer { get { return m_bRequireQuoteVerificationForQuoteEngineer; } }
        public bool RequireQuoteVerificationForQuoteOrder { get { return m_bRequireQuoteVerificationForQuoteOrder; } }

        public bool NotifyUserOnVerificationHoldCompletion { get { return m_bNotifyUserOnVerificationHoldCompletion; } }

        /// <summary>
        /// These label texts are private-set string auto-properties and read null until the class
        /// assigns them.
        /// </summary>
        public string NumberofLinesSelectedLabelText { get; private set; }

        public string ExtendedQuantitySelectedLinesLabelText { get; private set; }

        public bool SendReportOnVerificationHoldCompletion { get { return m_bSendReportOnVerificationHoldCompletion; } }

        public bool QuoteVerificationDisplayUserLastNameFirst { get { return m_bQuoteVerificationDisplayUserLastNameFirst; } }

        public bool QuoteVerificationFiltersEnabled { get { return m_bQuoteVerificationFiltersEnabled; } }

        public bool AllowVerificationCreationByInternalUsersForExternalQuotes { get { return m_bAllowVerificationCreationByInternalUsersForExternalQuotes; } }

        public string QuoteVerificationHoldCompletionReport { get { return m_sQuoteVerificationHoldCompletionReport; } }

        #endregion

        public string OrderHoldQueueName { get { return m_sOrderHoldQueueName; } }

        public string ManufacturingSummaryWebsiteLink { get { return m_sManufacturingSummaryWebsiteLink; } }

        public string OrderHoldFilterTypes { get { return m_sOrderHoldFilterTypes; } }

        public bool UseTerritoryOnOrderHoldQueue { get { return m_bUseTerritoryOnOrderHoldQueue; } }

        public bool EnableTaxExemptForDropShip { get { return m_bEnableTaxExemptForDropShip; } }

        public bool AllowOverrideForQuoteExpirationDateDuringOrdering { get { return m_bAllowOverrideForQuoteExpirationDateDuringOrdering; } }

        /// <summary>
        /// A plain int passed through. This class does no date arithmetic with it and does not
        /// check its sign.
        /// </summary>
        public int QuoteExpirationDaysInFutureForOrder { get { return m_iQuoteExpirationDaysInFutureForOrder; } }

        public bool AllowPricingTypeOverrideOnPricingGlobalChangesForm { get { return m_bAllowPricingTypeOverrideOnPricingGlobalChangesForm; } }

        #region Pricing type labels and switches

        public bool ShowPricingTypePreferences { get { return m_bShowPricingTypePreferences; } }

        #region Custom Upcharge
        public bool DisplayCustomUpcharge { get { return m_bDisplayCustomUpcharge; } }
        public string CustomUpchargeText { get { return m_sCustomUpchargeText; } }
        public string UpdateQuotePriceText { get { return m_sUpdateQuotePriceText; } }
        public string ProjectInfoText { get { return m_sProjectInfoText; } }
        #endregion

        #endregion

        public bool EnablePastEffectiveQuoteDate { get { return m_bEnablePastEffectiveQuoteDate; } }

        public bool EnableLockOutServiceFlag { get { return m_bEnableLockOutServiceFlag; } }

        /// <summary>
        /// The LockOutServiceValues object is exposed by reference, independent of whether
        /// EnableLockOutServiceFlag is true.
        /// </summary>
        public LockOutServiceValues LockOutServiceValues { get; private set; }

        public bool ResetPricingTypeOnQuoteCopy { get { return m_bResetPricingTypeOnQuoteCopy; } }

        public bool AllowDataCaching { get; private set; }

        #region dashboard

        public string DashboardVirtualPath { get; private set; }

        #endregion

        #region bug#134171, New Download/Import Feature

        public bool AllowLIMDrawingImportForSpecialOrder { get { return m_bAllowLIMDrawingImportForSpecialOrder; } }
        public string SpecialOrderLIMDrawingButtonName { get { return m_sSpecialOrderLIMDrawingButtonName; } }
        public string CreateEngineeringQuoteSavedMessage { get { return m_sCreateEngineeringQuoteSavedMessage; } }
        #endregion

        #region bug#164738 - Mobile Quotes get the wrong client-id/dealer code 

        public bool UseAutomatedClientIntegrationID { get { return m_bUseAutomatedClientIntegrationID; } }

        #endregion

        #region Client Extra Data
        /// <summary>
        /// Exposed as IReadOnlyList, so callers cannot add or remove entries through this property.
        /// The list is null until the class assigns it.
        /// </summary>
        public IReadOnlyList<ClientExtraData> ClientsExtraDataFields { get; private set; }
        public string ClientExtraFieldsButtonLabel { get { return m_sClientExtraFieldsButtonLabel; } }
        #endregion

        #region bug#170086 - Input target fields for capacity testing 

        public string CapacityCompareType { get { return m_sCapacityCompareType; } }
        /// <summary>
        /// The test-case cap and the custom-dimension switch are separate auto-properties, and
        /// nothing here checks that the cap is positive.
        /// </summary>
        public int MaximumTestCasesAllowed { get; private set; }
        public bool AllowCustomDimensionTestCaseCreation { get; private set; }
        #endregion

        public bool PreloadQuoteControls { get; private set; }

        public bool RunInRetailMode { get { return m_bRunInRetailMode; } }

        public bool HideQuoteStatusTab { get { return m_bHideQuoteStatusTab; } }

        public bool HideRequiredDataTab { get { return m_bHideRequiredDataTab; } }

        public bool HideStartPageTabForOpenQuote { get { return m_bHideStartPageTabForOpenQuote; } }

        public bool HideSoldToBillingTab { get { return m_bHideSoldToBillingTab; } }

        public string ShippingLotName { get { return m_sShippingLotName; } }

        /// <summary>
        /// Returns a ControlStateEnum value rather than a bool, so callers can tell apart whatever
        /// states that enum defines.
        /// </summary>
        public ControlStateEnum ShowPONumberFieldInQuoteSoldToTab { get { return m_eShowPONumberFieldInQuoteSoldToTab; } }

        public bool VendorPKUsesVendorClients { get; private set; }

        public string DistributorNameForClientExport { get; private set; }

        public bool HideStartPageTab { get; private set; }

        public bool UseMultipleCurrencies { get { return m_bUseMultipleCurrencies; } }

        public bool AllowAutoLogin { get { return m_bAllowAutoLogin; } }
        public bool ForcePKUpdateWhenOpeningQuotes { get { return m_bForcePKUpdateWhenOpeningQuotes; } }

        public int MaximumLineItemMastersPerQuote { get { return m_iMaximumLineItemMastersPerQuote; } }

        public bool AutoLoadReports { get { return m_bAutoLoadReports; } }

        #region ReportingExternalAppLaunchPath1
        /// <summary>
        /// The launch path, caption and two parameters are separate strings returned unchanged.
        /// None is combined or quoted here, so building a command line from them is left to the
        /// caller.
        /// </summary>
        public string ReportingExternalAppLaunchPath1
        {
            get { return m_sReportingExternalAppLaunchPath1; }
        }
        #endregion

        #region ReportingExternalAppLaunchButtonCaption1
        public string ReportingExternalAppLaunchButtonCaption1
        {
            get { return m_sReportingExternalAppLaunchButtonCaption1; }
        }
        #endregion

        #region ReportingExternalAppLaunch1Parameter1
        public string ReportingExternalAppLaunch1Parameter1
        {
            get { return m_sReportingExternalAppLaunch1Parameter1; }
        }
        #endregion

        #region ReportingExternalAppLaunch1Parameter2

        public string ReportingExternalAppLaunch1Parameter2
        {
            get { return m_sReportingExternalAppLaunch1Parameter2; }
        }

        #endregion
        public bool ConfirmationProcess { get { return m_ConfirmationProcess; } }

        /// <summary>
        /// A plain int limit, with no check that it is positive.
        /// </summary>
        public int PostalCodeMax { get { return m_iPostalCodeMax; } }

        public bool AllowReverseContactCreation { get { return m_bAllowReverseContactCreation; } }

        public bool EnablePriceLocking { get { return m_bEnablePriceLocking; } }

        public bool ShowSurTaxCharges { get { return m_bShowSurTaxCharges; } }

        public bool ShowSurTaxLineItemCharges { get { return m_bShowSurTaxLineItemCharges; } }

        public bool ShipDateReadOnly { get { return m_bShipDateReadOnly; } }

        /// <summary>
        /// The result and search field orders are read-only int lists. Callers can index them but
        /// cannot reorder them through these properties.
        /// </summary>
        public IReadOnlyList<int> ResultFieldOrder { get; private set; }

        public IReadOnlyList<int> SearchFieldOrder { get; private set; }

        public int MaxQuoteTabNameLength { get { return m_iMaxQuoteTabNameLength; } }

        /// <summary>
        /// The general and terminal quote-open limits are kept in two fields. Neither getter
        /// chooses between them, so the reader picks the one that applies.
        /// </summary>
        public int QuoteOpenLimit { get { return m_iQuoteOpenLimit; } }
        public int TerminalQuoteOpenLimit { get { return m_iTerminalQuoteOpenLimit; } }

        #region -two step pricing-
        public bool DisplayDiscountForNonTwoStepUser { get { return m_bDisplayDiscountForNonTwoStepUser; } }
        #endregion

        public bool DisplayBackorderQuantityInTracking { get { return m_bDisplayBackorderQuantityInTracking; } }

        public bool UseWorkCalendar { get { return m_bUseWorkCalendar; } }

        public bool ShowSupportHelpMenuItem { get { return m_bShowSupportHelpMenuItem; } }

        public bool DisableClientsEmailFaxFrom { get { return m_bDisableClientsEmailFaxFrom; } }

        /// <summary>
        /// The email default uses EmailAddressOptions, while the to-options below use the
        /// EmailAddressOptionsFlags type, so these are read as different kinds of value.
        /// </summary>
        public EmailAddressOptions DefaultClientsEmailFaxTo { get { return m_eDefaultClientsEmailFaxTo; } }

        public EmailAddressOptions DefaultFaxToNumberOption { get; private set; }

        public EmailAddressOptionsFlags EmailAddressToOptions { get; private set; }

        public EmailAddressOptionsFlags FaxNumberToOptions { get; private set; }

        /// <summary>
        /// Returns the stored XmlElement itself. XmlElement is a mutable reference type, so changes
        /// made through this property are seen by every later reader.
        /// </summary>
        public System.Xml.XmlElement CustomXML
        {
            get { return m_oCustomXML; }
        }

        /// <summary>
        /// Quote and project name limits are returned as ints with no sign or range check.
        /// </summary>
        public int QuoteNameMaxLength { get { return m_iQuoteNameMaxLength; } }

        public int ProjectNameMaxLength { get { return m_iProjectNameMaxLength; } }

        /// <summary>
        /// Returns the table that GetConfiguratorQtyLimits fills, typed as read-only but the same
        /// object. A caller keeping it sees its contents change when that method runs again. A
        /// configurator type with no entry should be looked up with TryGetValue or ContainsKey,
        /// because the IReadOnlyDictionary indexer throws KeyNotFoundException for a missing key.
        /// </summary>
        public IReadOnlyDictionary<int, int> ConfiguratorQtyLimits
        {
            get { return m_oConfiguratorQtyLimits; }
        }

        /// <summary>
        /// Filled by the same loop as the limits, but only for children that carry WarnQty, so a
        /// type can have a limit without a warning entry.
        /// </summary>
        public IReadOnlyDictionary<int, int> ConfiguratorQtyWarnings
        {
            get { return m_oConfiguratorQtyWarnings; }
        }

        #region EngineeringQuoteEdits
        public bool AllowEngineeringQuoteEdits { get { return m_bAllowEngineeringQuoteEdits; } }
        #endregion

        #region resourcescheduling
        /// <summary>
        /// Gated like ServiceOrderEnabled: both the stored module switch and m_bSIRLicensed must be
        /// true. The ResourceSchedule and ResourceScheduling settings below are read without this
        /// licence check.
        /// </summary>
        public bool ResourceScheduleModule { get { return m_bResourceScheduleModule && m_bSIRLicensed; } }

        public bool ResourceScheduleAllowExternalUsers { get; private set; }

        public bool ResourceScheduleShowTouchTimes { get; private set; }

        public bool ResourceScheduleShowInstallLines { get; private set; }

        public bool ResourceSchedulingShowPurchasedPartsColumn { get; private set; }

        public bool ResourceScheduleShowInstallLineFields { get; private set; }

        public bool ResourceSchedulingReturnsAvailable { get; private set; }

        /// <summary>
        /// An int length, returned as stored. This class does not truncate any text with it.
        /// </summary>
        public int ResourceSchedulingDescriptionToolTipLength { get; private set; }
        
        #endregion

        #region debugconfiguratorextension

        /// <summary>
        /// The debug path and the projects-directory switch are independent auto-properties with
        /// private setters.
        /// </summary>
        public string DebugAppPath { get; private set; }

        public bool DebugConfiguratorFromProjectsDirectory { get; private set; }

        #endregion

        #region QuoteClientMarkupSetupCharge

        /// <summary>
        /// The markup setup charge switch, name and zero-price option are separate fields. The name
        /// and option are returned even when the switch is false.
        /// </summary>
        public bool UseQuoteClientMarkupSetupCharge { get { return m_bUseQuoteClientMarkupSetupCharge; } }
        public string QuoteClientMarkupSetupChargeName { get { return m_sQuoteClientMarkupSetupChargeName; } }
        public bool QuoteClientMarkupSetupChargeZeroCustomerPrice { get { return m_bQuoteClientMarkupSetupChargeZeroCustomerPrice; } }

        #endregion

        public string AllowedCharactersRegEx { get { return m_sAllowedCharactersRegEx; } }

        public string DeliveryChargeName { get { return m_sDeliveryChargeName; } }

        #region PKCustomSetupCharge

        /// <summary>
        /// UsePKCustomSetupCharge is its own switch, so the name and the double amount are returned
        /// whether or not it is true.
        /// </summary>
        public string PKCustomSetupChargeName { get { return m_sPKCustomSetupChargeName; } }
        public double PKCustomSetupChargeAmount { get { return m_dPKCustomSetupChargeAmount; } }
        public bool UsePKCustomSetupCharge { get { return m_bUsePKCustomSetupCharge; } }

        #endregion

        #region bug#182645 - Dealer CallBack Feedback

        public bool UseDealerCallBack { get { return m_bUseDealerCallBack; } }
        /// <summary>
        /// The callback question frequency is an int returned as stored. Whether zero or a negative
        /// value means anything is left to the reader.
        /// </summary>
        public int DealerCallBackQuestionFrequency { get { return m_iDealerCallBackQuestionFrequency; } }
        public string DealerCallBackQuestion { get { return m_sDealerCallBackQuestion; } }
        #endregion

        public string BusinessSegmentText { get { return m_sBusinessSegmentText; } }

        public string OrderTypeText { get { return m_sOrderTypeText; } }

        /// <summary>
        /// The three workflow switches are independent, so any mix of clients, order types and
        /// business segments can be enabled.
        /// </summary>
        public bool WorkflowUseClients { get { return m_bWorkflowUseClients; } }

        public bool WorkflowUseOrderTypes { get { return m_bWorkflowUseOrderTypes; } }

        public bool WorkflowUseBusinessSegments { get { return m_bWorkflowUseBusinessSegments; } }

        /// <summary>
        /// Reduces to: the stored line-level flag AND (filtering off OR licensed). Flag true and
        /// filtering false gives true, licence or not. Flag true, filtering true and unlicensed
        /// gives false. Flag false always gives false. EnableInstallChargeFiltering is read as a
        /// property and may be evaluated twice.
        /// </summary>
        public bool UseLineLevelInstallation { get { return m_bUseLineLevelInstallation && (!EnableInstallChargeFiltering || (EnableInstallChargeFiltering && m_bSIRLicensed)); } }

        public bool QuoteLevelInstallationUseYesNo { get { return m_bQuoteLevelInstallationUseYesNo; } }

        /// <summary>
        /// Both the charge method and the ranges switch are private-set auto-properties, read
        /// independently of UseLineLevelInstallation.
        /// </summary>
        public InstallationChargeMethod LineLevelInstallChargeMethod { get; private set; }

        public bool DisableInstallChargeRanges { get; private set; }

        public bool ShowKeepPricesFormOnClientChange { get { return m_bShowKeepPricesFormOnClientChange; } }

        public bool ShowOnlyReasonCodesReturns { get { return m_bShowOnlyReasonCodesReturns; } }

        /// <summary>
        /// Falls back to the literal NoDBName when m_sCenterpointDatabase is null or empty, so this
        /// property never returns null or an empty string. A whitespace-only name is not caught and
        /// is returned as is.
        /// </summary>
        public string DatabaseName
        {
            get
            {
                if (!string.IsNullOrEmpty(m_sCenterpointDatabase))
                {
                    return m_sCenterpointDatabase;
                }
                else
                {
                    return "NoDBName";
                }
            }
        }

        public bool ShowCitySearch { get { return m_bShowCitySearch; } }

        #region PO tab

        /// <summary>
        /// As with TouchQuoteUsesRealCatalogs, the private setter writes the backing field
        /// directly, so only this class can change the tab switch. The toolbar button switch is
        /// separate.
        /// </summary>
        public bool EnablePurchaseOrdersTab { get { return m_bEnablePurchaseOrdersTab; } private set { m_bEnablePurchaseOrdersTab = value; } }

        public bool EnablePurchaseOrdersToolbarButton { get { return m_bEnablePurchaseOrdersToolbarButton; } }

        #endregion

        /// <summary>
        /// This switch is stored as an int rather than a bool and passed through without mapping.
        /// </summary>
        public int AutoSaveOnPrintQuote { get { return m_iAutoSaveOnPrintQuote; } }

        /// <summary>
        /// Returns the stored SpecialOrderBOMResetType enum value. This class does not act on it.
        /// </summary>
        public SpecialOrderBOMResetType ResetSpecialOrderBOMOnCopy { get; private set; }

        public bool FullAlternateForm { get; private set; }

        public bool ShowAlternateQuotesAsChildren { get; private set; }

        public string AlternateQuoteFormCheckAllButtonCaption { get; private set; }

        public string AlternateQuoteFormUnCheckAllButtonCaption { get; private set; }

        public bool IntegrateUpdateLineItemsIntoAlternateOptionChanges { get; private set; }

        /// <summary>
        /// Each copy and alternate behaviour is its own flag. No getter reconciles
        /// ResetShipDateOnCopyOrAlternate with RetainOriginalShipDateOnAlternate, so if both read
        /// true, the reader decides which wins.
        /// </summary>
        public bool ResetDateRequestedOnCopyOrAlternate { get; private set; }

        public bool ResetShipDateOnCopyOrAlternate { get; private set; }

        public bool RetainOriginalShipDateOnAlternate { get; private set; }

        /// <summary>
        /// Deposit copying is configured separately for a quote copy and for creating an alternate,
        /// so one can be on while the other is off.
        /// </summary>
        public bool CopyDepositsOnQuoteCopy { get; private set; }

        public bool CopyDepositsOnCreateAlternate { get; private set; }

        public bool ServiceShowProductCode { get { return m_bServiceShowProductCode; } }

        public bool PreventEngineeringOfFinishedQuotes { get { return m_bPreventEngineeringOfFinishedQuotes; } }
    }
}
