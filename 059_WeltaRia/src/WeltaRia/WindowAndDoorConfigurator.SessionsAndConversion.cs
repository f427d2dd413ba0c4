/*
 * Moves configurations between quotation lines (clsLineItemMaster) and window groups
 * (AWindowGroup) and prepares configuration sessions and parts data for the configurator. Every
 * conversion builds a fresh Convertor from the configurator's shared settings, and data access is
 * chosen per brand from m_dctDataAccess, keyed by brand ID. The session entry points each stamp a
 * new session GUID on the app object and the performance data. When a line is being edited, they
 * turn it into a window group and pre-process it. They then pack configurator-wide state into
 * ConfigurationSessionParameters. The EDI and quick-code entry points build a window group, check
 * it, and convert it into a new line, handing back null when they fail. Most conversions also
 * overwrite the shared windowgroup field with the group they produced.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using WeltaRia.BusinessLogic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ABTesting;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.Data;
using WeltaRia.DEC;
using WeltaRia.DECGraphic;
using ZALDETIA.PartsConfigurator;

namespace WeltaRia
{
    public partial class WindowAndDoorConfigurator : MarshalByRefObject, IABTestConsumer, IABTestConsumerInAppDomain, IConfigurator, IWindowAndDoorConfigurator, IConfiguratorNoDomain
    {
        /// <summary>
        /// Callback that creates a second data access. It takes the current brand ID and app config
        /// from oDA, and the Remote flag picks remote or local mode. The A/B test framework is set
        /// up on the new instance before it is returned, so the caller receives one that already
        /// takes part in tests.
        /// </summary>
        private IDataAccess OnNewDataAccessRequested(bool Remote, bool Nonversioned)
        {
            IAppDataAccess newOda = this.InitializeDataAccess(Remote ? DataAccessModes.Remote : DataAccessModes.Local, Nonversioned, true, this.oDA.CurrentBrandID, this.oDA.ParadigmPlusAppConfig);
            this.InitializeABTestFramework(newOda);

            return newOda;
        }

        /// <summary>
        /// Counterpart to OnNewDataAccessRequested: it disposes the data access it is handed, so
        /// the caller must not use that instance afterwards.
        /// </summary>
        private void OnDataAccessReleased(IDataAccess ReleasedDA)
        {
            ReleasedDA.Dispose();
        }

        /// <summary>
        /// A new Convertor is built on every call, so no conversion state carries over from one
        /// call to the next. Verbose debugging is switched on exactly when a caller debug log is
        /// set.
        /// </summary>
        protected BusinessLogic.Convertor GetConvertor()
        {
            return new WeltaRia.BusinessLogic.Convertor(m_NoClientStockUnits, m_ConfigAppObject, UseUXConfigurator())
            {
                CallerVerboseDebugLog = CallerVerboseDebugLog,
                VerboseDebugging = CallerVerboseDebugLog != null,
            };
        }

        /// <summary>
        /// A programming-point override takes precedence over the built-in form. The override
        /// parameters carry the special-order settings of the current brand (oDA).
        /// </summary>
        private void ShowSpecialOrderForm(clsLineItemMaster lineItemMaster)
        {
            var overrideParams = new ProgrammingPoints.SpecialOrderFormOverrideParameters(lineItemMaster, oDA.ParadigmPlusAppConfig.AllowCustomSpecialOrderDrawings, oDA.ParadigmPlusAppConfig.SetSpecialOrderCommentsOnLineItemChildLines, this.ApplicationObject, m_oQuote, m_oAppConfigCP);
            if (this.ProgrammingPoints.UseSpecialOrderFormOverride(overrideParams))
            {
                this.ProgrammingPoints.SpecialOrderFormOverride(overrideParams);
            }
            else
            {
                // The built-in form instead reads its two special-order settings from the line's
                // own brand, looked up by lineItemMaster.BrandID, which can differ from the
                // current brand.
                ParadigmPlusAppConfig paramPlusAppConfig = m_dctDataAccess.All[lineItemMaster.BrandID].ParadigmPlusAppConfig;
                // The form is modal and disposed by the using block once the dialog closes;
                // Initialize must run before ShowDialog.
                using (FormSpecialOrder formSpecialOrder = new FormSpecialOrder(iconAppIcon, lineItemMaster, paramPlusAppConfig.AllowCustomSpecialOrderDrawings, paramPlusAppConfig.SetSpecialOrderCommentsOnLineItemChildLines))
                {
                    formSpecialOrder.Initialize();
                    formSpecialOrder.ShowDialog();
                }
            }
        }

        /// <summary>
        /// Builds a new line from wg, with shellLIM as the starting line. The caller's flag decides
        /// whether the converter may open the special-order form during conversion.
        /// </summary>
        private clsLineItemMaster ConvertWGToLIMForNewLine(clsLineItemMaster shellLIM, AWindowGroup wg, ConfigurationStatus StainedGlassStatus, bool allowSpecialOrderPopup, bool generateGroupings)
        {
            var converter = GetConvertor();
            
            // A null callback means the converter has no way to show the special-order popup.
            Action<clsLineItemMaster> showSpecialOrderForm = null;
            if (allowSpecialOrderPopup)
            {
                showSpecialOrderForm = this.ShowSpecialOrderForm;
            }
            
            clsLineItemMaster newLIM = converter.ConvertWGToLIMForNewLine(shellLIM, wg, StainedGlassStatus, m_oAppConfigCP, m_bIsDealerQuoteLine, bKeepOverRidePricing, m_bKeepOverriddenCustomerPricing, GetConfiguratorVersion(), showSpecialOrderForm, WeltaRia.DECGraphic.DecGraphicResources.Strings.SpecialDescription, m_iNextMinorLineNumber, default(InitialConfigurationMethods), generateGroupings);
            
            // Records wg as the configurator's current group, but only after conversion returns;
            // if the converter throws, the field keeps its previous group.
            this.windowgroup = wg;

            return newLIM;
        }

        /// <summary>
        /// Update path for a line that already exists. The caller's flags are forwarded unchanged,
        /// together with configurator-wide settings such as the pricing-keep flags, configurator
        /// version, next minor line number, keep-line-numbers-on-copy and the per-brand data access
        /// dictionary. By default the optional arguments turn off client-machine BOM generation,
        /// use InitialConfigurationMethods.NA and pass no assessment group.
        /// </summary>
        private clsLineItemMaster ConvertWGToLIMForExistingLine(clsLineItemMaster oldLIM, AWindowGroup wg, bool priceLockingFlag, bool generateGroupings, bool syncSpecialOrderBOM, bool generateSpecialBOM, bool copyLM, bool combinedUpdateAndChangeForAlternate, bool generateBOMForClientMachine = false, InitialConfigurationMethods updatedConfigurationMethod = InitialConfigurationMethods.NA, bool forBOMGeneration = false, AWindowGroup assessment = null, bool primaryWindowGroupIsAssessment = false)
        {
            clsLineItemMaster result =
                GetConvertor().ConvertWGToLIMForExistingLine(oldLIM, wg, priceLockingFlag, generateGroupings, syncSpecialOrderBOM,
                    generateSpecialBOM, copyLM, combinedUpdateAndChangeForAlternate, generateBOMForClientMachine, m_oAppConfigCP,
                    bKeepOverRidePricing, m_bKeepOverriddenCustomerPricing, GetConfiguratorVersion(),
                    WeltaRia.DECGraphic.DecGraphicResources.Strings.SpecialDescription, this.m_iNextMinorLineNumber,updatedConfigurationMethod,this.m_bKeepLineNumbersOnCopy, this.m_dctDataAccess, forBOMGeneration, assessment, primaryWindowGroupIsAssessment, UpdateAssessmentBasedOnConfiguration,NumericDisplayParameters);

            // As with a new line, the converted group becomes the configurator's current group
            // only after a successful conversion.
            windowgroup = wg;

            return result;
        }

        /// <summary>
        /// Reverse conversion from line to window group. For AssessmentItem and ClientMachine
        /// types, the brand comes from the line's TouchQuote assessment brand; for all other types
        /// it is the line's own brand. For example, type None with BrandID 3 uses All[3]. A copy
        /// gets the NewFromCopy context with ResetIDs true, while an edit keeps its IDs in the Edit
        /// context.
        /// </summary>
        private AWindowGroup ConvertExistingLIMToWG(clsLineItemMaster lom, bool newLineFromCopy, TQWinAssessmentTypes LoadAssessmentConfiguration, bool updateTheWorld)
        {
            IAppDataAccess dataAccessToUse;

            //Determine if we need to get the configuration file from TQWin or from a line item
            if ((LoadAssessmentConfiguration == TQWinAssessmentTypes.AssessmentItem || LoadAssessmentConfiguration == TQWinAssessmentTypes.ClientMachine))
            {
                dataAccessToUse = this.m_dctDataAccess.All[lom.TouchQuote.AssessmentBrandID];
            }
            else
            {
                dataAccessToUse = this.m_dctDataAccess.All[lom.BrandID];
            }

            // The chosen brand's configuration file is loaded into that data access before the
            // Convertor reads from it.
            dataAccessToUse.LoadBrandConfigurationFile();

            BusinessLogic.Convertor converter = GetConvertor();
            ConvertLIMToWGParams convertLIMToWGParams = new WeltaRia.BusinessLogic.ConvertLIMToWGParams
            {
                LoadAssessmentConfiguration = LoadAssessmentConfiguration,
                DataAccess = dataAccessToUse,
                ScreensRequired = bScreensRequired,
                Context = newLineFromCopy ? WindowGroupContexts.NewFromCopy : WindowGroupContexts.Edit,
                ParentConfiguratorType = ParentConfiguratorType,
                UpdateTheWorld = updateTheWorld,
                ResetIDs = newLineFromCopy
            };

            AWindowGroup result = converter.ConvertLIMToWG(lom, convertLIMToWGParams);

            return result;
        }

        /// <summary>
        /// Builds an empty window group for shellLIM from the current brand's data access (oDA) and
        /// the configurator's screens-required setting.
        /// </summary>
        public AWindowGroup GetNewWindowGroup(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster shellLIM)
        {
            return WeltaRia.BusinessLogic.Convertor.GetNewWindowGroup(shellLIM, this.oDA, bScreensRequired, this.ParentConfiguratorType, true);
        }

        /// <summary>
        /// Session for a new line: there is no edit line and no window group, and the
        /// adding-standard, window-set-standard and multi-select flags are all false. The fresh
        /// GUID goes to both the app object and the performance data, so the measurements belong to
        /// this session. Initial product-list selections are loaded across every brand in
        /// m_dctDataAccess.
        /// </summary>
        public ConfigurationSession StartNewSession(clsLineItemMaster baseLine, TouchQuoteParameters touchQuoteParams, ProductListSelectionParameters productListParams, bool usingSteps, bool usingProductList, GlobalChangeList preferences, PresetDimensionParameters presetDimensionParams, bool skipTryAnswerProductSelectionWhenNoChoice)
        {
            this.m_ConfigAppObject.ConfiguratorSessionID = Guid.NewGuid();
            ConfigurationSessionPerformanceData.ConfigurationSessionID = m_ConfigAppObject.ConfiguratorSessionID;
            ConfigurationSessionParameters sessionParams = CreateSessionParameters(baseLine, null, null, false, false, false, touchQuoteParams, usingProductList, preferences, presetDimensionParams, skipTryAnswerProductSelectionWhenNoChoice);
            sessionParams.IsStepsConfigurator = usingSteps;
            sessionParams.InitialProductListSelections = BusinessLogicProductLists.LoadProductListSelections(productListParams, m_dctDataAccess);
            var session = new ConfigurationSession(sessionParams, ConfigurationSessionContexts.NewLine);
            return session;
        }

        /// <summary>
        /// Edit session. A line from another brand is rejected before any state changes, including
        /// the session GUID. The line is converted in the Edit context without update-the-world and
        /// pre-edit processed, and both the line and its group go into the parameters. Unlike a new
        /// session, preset dimensions are not passed.
        /// </summary>
        public ConfigurationSession StartEditSession(clsLineItemMaster lineToEdit, TouchQuoteParameters touchQuoteParams, clsLineItemMaster baseLine, bool usingSteps, bool usingProductList, GlobalChangeList preferences)
        {
            if (lineToEdit.BrandID != this.CurrentBrandID)
            {
                throw new ArgumentException("Line's brand does not match the configurator's current brand.");
            }

            this.m_ConfigAppObject.ConfiguratorSessionID = Guid.NewGuid();
            ConfigurationSessionPerformanceData.ConfigurationSessionID = m_ConfigAppObject.ConfiguratorSessionID;
            AWindowGroup windowGroup = ConvertExistingLIMToWG(lineToEdit, false, TQWinAssessmentTypes.None, false);
            BusinessLogicDEC.PerformPreEditProcessing(windowGroup, false, false);
            var sessionParams = CreateSessionParameters(baseLine, lineToEdit, windowGroup, false, false, false, touchQuoteParams, usingProductList, preferences, null, false);
            sessionParams.IsStepsConfigurator = usingSteps;
            var session = new ConfigurationSession(sessionParams, ConfigurationSessionContexts.EditLine);

            return session;
        }

        /// <summary>
        /// Rebuilds a session from savedState instead of a session context. lineToEdit is optional:
        /// when it is null, no edit group is built and the brand check is skipped. The touch-quote
        /// parameters are passed as null here.
        /// </summary>
        public ConfigurationSession RestoreSession(clsLineItemMaster baseLine, clsLineItemMaster lineToEdit, byte[] savedState, bool usingSteps, bool usingProductList, GlobalChangeList preferences, PresetDimensionParameters presetDimensionParams)
        {
            if ((lineToEdit != null) && (lineToEdit.BrandID != this.CurrentBrandID))
            {
                throw new ArgumentException("Line's brand does not match the configurator's current brand.");
            }

            this.m_ConfigAppObject.ConfiguratorSessionID = Guid.NewGuid();
            ConfigurationSessionPerformanceData.ConfigurationSessionID = m_ConfigAppObject.ConfiguratorSessionID;

            AWindowGroup editWindowGroup = null;
            if (lineToEdit != null)
            {
                editWindowGroup = ConvertExistingLIMToWG(lineToEdit, false, TQWinAssessmentTypes.None, false);
                BusinessLogicDEC.PerformPreEditProcessing(editWindowGroup, false, false);
            }

            var sessionParams = CreateSessionParameters(baseLine, lineToEdit, editWindowGroup, false, false, false, null, usingProductList, preferences, presetDimensionParams, false);
            sessionParams.IsStepsConfigurator = usingSteps;
            var session = new ConfigurationSession(sessionParams, savedState);

            return session;
        }

        /// <summary>
        /// Merges the per-session arguments with the configurator's fields into one parameters
        /// object. The values are read when this method is called.
        /// UpdateAssessmentBasedOnConfiguration is set through the object initializer, outside the
        /// constructor's argument list.
        /// </summary>
        private ConfigurationSessionParameters CreateSessionParameters(clsLineItemMaster baseLIM, clsLineItemMaster editLIM, AWindowGroup windowGroup, bool addingStandard, bool addingWindowSetStandard, bool allowMultiSelect,
            TouchQuoteParameters touchQuoteParams = null, bool usingProductList = false, GlobalChangeList preferences = null, PresetDimensionParameters presetDimensionParams = null, bool skipTryAnswerProductSelectionWhenNoChoice = false)
        {
            var sessionParams = new ConfigurationSessionParameters(
                baseLIM, 
                editLIM, 
                m_ConfigAppObject, 
                m_oQuote,
                allowMultiSelect, 
                bScreensRequired, 
                oDA, 
                m_dctDataAccess, 
                m_sToken,
                NumericDisplayParameters.DisplayMeasurementType, 
                NumericDisplayParameters.FractionTolerance,
                bKeepOverRidePricing, 
                KeepOverriddenCustomerPricing, 
                GetConfiguratorVersion(),
                m_bIsDealerQuoteLine, 
                m_iNextMinorLineNumber, 
                m_NoClientStockUnits, 
                addingStandard, 
                addingWindowSetStandard, 
                bReadOnly,
                this.ApplicationObject, 
                this.ProgrammingPoints,
                this.PreferenceGroupsConfiguration,
                this.PreferenceGroupsConfigurationXML,
                m_oAppConfigCP, 
                windowGroup, 
                ConfigurationSessionPerformanceData, 
                this.oClientInfo, 
                bSpecialOrderUnit,
                touchQuoteParams, 
                UserConfigurationChanges,
                ProdNodeImageOverlayRepository,
                usingProductList, 
                preferences,
                presetDimensionParams,
                skipTryAnswerProductSelectionWhenNoChoice) 
                { UpdateAssessmentBasedOnConfiguration = UpdateAssessmentBasedOnConfiguration };

            return sessionParams;
        }

        /// <summary>
        /// Does nothing unless parts may be added. The parts folder comes from the app path: the
        /// whole path is lowercased, the segment \configurators\pp\pp1 is removed, and
        /// Configurators\PT\PT1 is appended. For example, X\Configurators\PP\PP1 becomes x, and
        /// then x\Configurators\PT\PT1. Lowercasing first lets the case-sensitive Replace match the
        /// segment whatever its original casing.
        /// </summary>
        private void InitializePartsForConfigurationSession(ConfigurationSessionParameters sessionParams)
        {
            String partsOperationPath;
            bool useProjectsFolder;

            if (this.CanAddParts)
            {
                partsOperationPath = System.IO.Path.Combine(this.ConfigAppObject.AppPath.ToLowerInvariant().Replace("\\configurators\\pp\\pp1", ""), @"Configurators\PT\PT1");
                useProjectsFolder = false;

                String ImagesPath = String.Empty;
                if (useProjectsFolder)
                {
                    ImagesPath = CommonLibrary.Constants.GeneralConstants.DEBUGProjectsDirectory + "Zaldetia\\Configurators\\Parts\\Configurator\\Images\\";
                }
                else
                {
                    ImagesPath = System.IO.Path.Combine(partsOperationPath, @"pk1\Images\");
                }

                // The installable flag in the parts tab needs a user object that passes the
                // security check; with no user it stays hidden.
                bool showInstallableFlagInPartsTab = (this.m_oUser != null) ? this.m_oUser.ValidateSecurity("PartsLineShowInstallableFlag") : false;

                // m_oAppConfigCP is prepared before being passed to PartsAppConfig and then read
                // again in GetPartsDA.
                PrepareAppConfigCP();
                var partsAppConfig = new ZALDETIA.PartsConfigurator.PartsAppConfig(useProjectsFolder, partsOperationPath, this.m_oAppConfigCP);
                var daParts = GetPartsDA(useProjectsFolder, partsAppConfig, partsOperationPath);

                // The session parameters receive the parts configuration, data access and images
                // folder together.
                sessionParams.InitializeParts(CanAddParts, partsAppConfig, daParts, ImagesPath, showInstallableFlagInPartsTab);
            }
        }

        /// <summary>
        /// Builds the parts data access. When brands are enabled, the allowed-brand list gets one
        /// entry per product-selection brand, looked up by ID in the current brand's Brands
        /// collection; otherwise the list stays empty. Remote SQL access is used when allowed,
        /// otherwise a local parts database. Both kinds are initialized with the same remaining
        /// arguments.
        /// </summary>
        private PartsConfigurator.Data.IDataAccess GetPartsDA(bool useProjectsFolder, PartsAppConfig partsAppConfig, String partsOperationPath)
        {
            PartsConfigurator.Data.IDataAccess daParts = null;


            ZALDETIA.CommonLibrary.Brands.BrandList allowedBrands = new BrandList();

            if (partsAppConfig.EnableBrands)
            {
                foreach (IAppDataAccess brand in this.m_dctDataAccess.ProductSelectionBrands)
                {
                    allowedBrands.Add(this.oDA.ParadigmPlusAppConfig.Brands.Find(brand.CurrentBrandID));
                }
            }
 
            // Only the target differs between the two kinds: a connection string from the parts
            // config for remote access, or a database file path for local access.
            if (this.MayUseSqlServer())
            {
                daParts = new ZALDETIA.PartsConfigurator.Data.RemoteDataAccess();
                daParts.Initialize(partsAppConfig.SqlSeverConnectionString, this.oDA.DebugMode, this.oDA.UserObject, partsAppConfig, this.oDA.UserSecurityXML, this.oDA.CurrentBrandID, allowedBrands, partsAppConfig.EnableBrands, this.GetCustomAllowedBrand(), this.oClientInfo, this.m_AvailableDiscounts, this.m_sToken, m_oAppConfigCP.VendorPKUsesVendorClients, this.m_oConfiguratorInfoByPKVendor);
            }
            else
            {

                String partsConfiguratorDB;
                if (useProjectsFolder)
                {
                    partsConfiguratorDB = CommonLibrary.Constants.GeneralConstants.DEBUGProjectsDirectory + "Zaldetia\\Configurators\\Parts\\Configurator\\Database\\ParadigmPlusParts.mdb";
                }
                else
                {
                    partsConfiguratorDB = partsAppConfig.GetPathToUnbrandedPartsDatabase(1, partsOperationPath);
                }

                daParts = new ZALDETIA.PartsConfigurator.Data.LocalDataAccess();
                daParts.Initialize(partsConfiguratorDB, this.oDA.DebugMode, this.oDA.UserObject, partsAppConfig, this.oDA.UserSecurityXML, this.oDA.CurrentBrandID,allowedBrands, partsAppConfig.EnableBrands, this.GetCustomAllowedBrand(), this.oClientInfo, this.m_AvailableDiscounts, this.m_sToken, m_oAppConfigCP.VendorPKUsesVendorClients, this.m_oConfiguratorInfoByPKVendor);
            }

            return daParts;
        }

        /// <summary>
        /// Returns null unless ProgrammingPoints, the quote and the application object are all
        /// present; otherwise it returns whatever the programming point supplies. The result is
        /// passed straight to the parts data access Initialize.
        /// </summary>
        private List<int> GetCustomAllowedBrand()
        {
            List<int> allowedBrands = null;
            if ((this.ProgrammingPoints != null) && (this.m_oQuote != null) && (this.ApplicationObject != null))
            {
                var customAllowedBrandsParams = new ProgrammingPoints.GetAllowedBrandsForPartConfiguratorParameters(this.ApplicationObject, this.m_oQuote);

                allowedBrands = this.ProgrammingPoints.GetAllowedBrandsForPartConfigurator(customAllowedBrandsParams);
            }
            return allowedBrands;
        }

        /// <summary>
        /// Overridable entry point that loads a line for editing rather than as a copy.
        /// </summary>
        public virtual bool LoadLineItemMaster(clsLineItemMaster lom)
        {
            return LoadLineItemMaster(lom, false);
        }

        /// <summary>
        /// forCopy selects the NewFromCopy context with reset IDs. Unlike the session starts, this
        /// path converts with update-the-world on. It returns true whenever the conversion does not
        /// throw.
        /// </summary>
        public bool LoadLineItemMaster(clsLineItemMaster lom, bool forCopy)
        {
            windowgroup = ConvertExistingLIMToWG(lom, forCopy, TQWinAssessmentTypes.None, true);

            return true;
        }

        /// <summary>
        /// EDI entry point. A wait cursor is shown, and the finally block restores both the cursor
        /// and the PK error XML mode on every path. The method returns true only when the line is
        /// built; any exception puts its full text into ErrorMessage and leaves lom null.
        /// </summary>
        public bool NewEDILineItemMaster(ref clsLineItemMaster lom, ZALDETIA.CommonLibrary.Quotation.EDIConfiguratorData oEdiData, ref string ErrorMessage)
        {
            bool ReturnStatus = false;

            Cursor.Current = Cursors.WaitCursor;

            //Get the state of the hard limitations setting
            bool blnSpecialOrder = ValidateSecurity("AllowHardLimitations");

            try
            {
                //Modify the Pk error xml so that the PK manager can produce an exception if any messages
                //are inconsistent
                ModfifyPkErrorXML(true);

                // This local variable hides the windowgroup field; the field is later set to the
                // same object by ConvertWGToLIMForNewLine.
                AWindowGroup windowgroup = (AWindowGroup)this.GetWindowGroup();
                windowgroup.ScreensRequired = bScreensRequired;
                windowgroup.LineItemMasterID = lom.LineItemMasterID;
                windowgroup.Context = WindowGroupContexts.New;
                windowgroup.BaseNumber = lom.Number;

                // The incoming line's ID and number are now copied onto the group. The line is
                // kept as the shell for the new line, and lom is cleared so that a failure
                // returns null.
                clsLineItemMaster shellLIM = lom;
                lom = null;

        
                WeltaRia.ConfiguratorEDI cEDI = new WeltaRia.ConfiguratorEDI(this.oDA, NumericDisplayParameters.DisplayMeasurementType);
                // A false result from NewWindowGroup is the path that builds the line, which is
                // marked Incomplete, with no special-order popup and with groupings generated. On
                // a true result lom stays null, ReturnStatus stays false, and ErrorMessage holds
                // whatever the EDI call wrote.
                if (!cEDI.NewWindowGroup(windowgroup, oEdiData, ref ErrorMessage, blnSpecialOrder))
                {
                    lom = this.ConvertWGToLIMForNewLine(shellLIM, windowgroup, ConfigurationStatus.Incomplete, false, true);
                    ReturnStatus = true;
                }
            }
            catch (Exception exc)
            {
                ErrorMessage = exc.ToString();
                lom = null;
            }
            finally
            {
                ModfifyPkErrorXML(false);

                Cursor.Current = Cursors.Default;
            }

            return ReturnStatus;
        }

        /// <summary>
        /// Quick-code entry point. A new session starts, the code is looked up, a window group is
        /// built according to the code's type, limitations are checked, and the group is converted
        /// to a new line. oParams.LineItemMaster is overwritten at the end with the new line, or
        /// with null on failure.
        /// </summary>
        public bool NewLineItemMasterFromQuickCode(ConfiguratorLineItemMasterParams oParams)
        {
            bool ReturnStatus = false;

            var errorOccurred = false;
            var needToExitWithoutSaving = false;

            Cursor.Current = Cursors.WaitCursor;

            var lom = oParams.LineItemMaster;

            this.m_ConfigAppObject.UpdatePreferencesAvailableOnDEC = oParams.UpdatePreferences;
            this.m_ConfigAppObject.ConfiguratorSessionID = Guid.NewGuid();
            ConfigurationSessionPerformanceData.ConfigurationSessionID = m_ConfigAppObject.ConfiguratorSessionID;

            QuickCode oQuickCode = null;
            oQuickCode = this.oDA.GetQuickCode(oParams.QuickCode);

            // The fallback search follows the order of ProductSelectionBrands and skips the
            // current brand and nomenclature brands. The first match wins, and SwitchCurrentBrand
            // changes oDA, so every later oDA call in this method uses the brand that was found.
            if (oQuickCode == null)
            {
                foreach (IAppDataAccess brandOda in m_dctDataAccess.ProductSelectionBrands)
                {
                    if ((this.oDA.CurrentBrandID != brandOda.CurrentBrandID) && (!brandOda.IsNomenclatureBrand))
                    {
                        oQuickCode = brandOda.GetQuickCode(oParams.QuickCode);
                        if (oQuickCode != null)
                        {
                            this.SwitchCurrentBrand(brandOda);
                            break;
                        }
                    }
                }
            }

            if (oQuickCode != null)
            {
                AWindowGroup oWindowGroup = this.GetNewWindowGroup(lom);
                // lom is cleared once the group exists, so every failure path below ends with
                // oParams.LineItemMaster set to null.
                lom = null;

                //Get the state of the hard limitations setting
                bool blnSpecialOrder = ValidateSecurity("AllowHardLimitations");

                // For a special-order unit, every mull window group is marked for custom
                // processing, both as a process flag and as a user selection.
                if (this.bSpecialOrderUnit)
                {
                    foreach (AMullWindowGroup oMullWindowGroup in oWindowGroup.GetMullWindowGroups(false))
                    {
                        oMullWindowGroup.CommonDLL.CustomProcess = true;
                        oMullWindowGroup.CommonDLL.UserSelectedCustomProcess = true;
                    }
                }

                switch (oQuickCode.QuickCodeType)
                {
                    // Needs both non-empty XML and a window set to exist. The standard from the
                    // XML is applied, then the mull groups are recalculated and the windows
                    // filled. Empty XML or a missing set counts as an error.
                    case QuickCodeTypes.WindowsetXML:
                        int iWindowSetID = oQuickCode.WSID;
                        String sWindowsetXML = this.oDA.GetQuickCodeXML(oQuickCode);
                        if (sWindowsetXML.Length > 0)
                        {
                            AWindowset oWS = (AWindowset)this.oDA.GetWindowSet(iWindowSetID, false);
                            if (oWS != null)
                            {
                                oWindowGroup.WindowSets.Add(oWS);

                                ApplyStandard oApplyStandard = new ApplyStandard();
                                Standard oStandard = (Standard)this.oDA.GetWindowSetStandardClass(oQuickCode.ID);
                                oApplyStandard.ApplyStandardToWindowSet(oWS, sWindowsetXML, this.oDA, false, true, oStandard);

                                oWindowGroup.CalcMullWindowGroups(false);
                                oWS.FillWindowsWrap();
                            }
                            else
                            {
                                errorOccurred = true;
                            }
                        }
                        else
                        {
                            errorOccurred = true;
                        }
                        break;

                    // Applies the quick code's second standard class directly to the window set,
                    // marked as answered by Standard, without any XML.
                    case QuickCodeTypes.WINDOW:
                        {
                            AWindowset oWS = (AWindowset)this.oDA.GetWindowSet(oQuickCode.WSID, false);
                            if (oWS != null)
                            {
                                oWindowGroup.WindowSets.Add(oWS);

                                ApplyStandard oApplyStandard = new ApplyStandard();
                                Standard oStandard = (Standard) this.oDA.GetWindowSetStandard2Class(oQuickCode.ID);
                                oApplyStandard.ApplyStandardToWindowSet(oWS, this.oDA, oStandard, AnsweredBy.Standard);
                            }
                            else
                            {
                                errorOccurred = true;
                            }

                            break;
                        }
                    // For each Width layout question, only the first answer whose FloatValue
                    // exactly equals NumberWide is selected; for example, NumberWide 3 picks the
                    // answer valued 3. If no answer matches, the question is left as it was.
                    // Layout changes are applied before the windows are filled.
                    case QuickCodeTypes.Normal:
                        {
                            AWindowset oWS = (AWindowset)this.oDA.GetWindowSet(oQuickCode.WSID, false);
                            if (oWS != null)
                            {
                                foreach (Question question in oWS.LayoutQuestions)
                                {
                                    if (question.LayoutQuestionType == LayoutQuestionTypes.Width)
                                    {
                                        foreach (Answer answer in question.Answers)
                                        {
                                            if (answer.FloatValue == oQuickCode.NumberWide)
                                            {
                                                question.SetCurrentAnswerAndAnsweredBy(answer, AnsweredBy.Standard);
                                                break;
                                            }
                                        }
                                    }
                                }

                                oWindowGroup.WindowSets.Add(oWS);
                                oWS.ApplyLayoutChangesWrap();
                                oWS.FillWindowsWrap();
                            }
                            else
                            {
                                errorOccurred = true;
                            }
                            break;
                        }
                    // Loads a serialized group. On the UX or step path, the combined selection and
                    // DEC run produce the line themselves: any non-default return code counts as
                    // an error, and success skips the limitation and conversion steps below.
                    // Otherwise a DEC dialog ending in Cancel counts as an error. Any exception in
                    // this case is caught and treated as an error.
                    case QuickCodeTypes.WG:
                        {
                            try
                            {
                                String sWindowGroupXML = this.oDA.GetQuickCodeXML(oQuickCode);
                                oWindowGroup.LoadSerialization(sWindowGroupXML, false);

                                // Set multiSelect false so that Paradigm Plus DEC will not be invoked with the multiselect window set,
                                // otherweise, it will cause an exception in CalculateMultiSelectChangesOnDimensions
                                AllowMultiSelect = false;

                                if (UseUXConfigurator() || UseStepConfigurator())
                                {
                                    clsLineItemMaster newLOM;
                                    RunCombinedProductSelectionAndDECForSingleNewLine(oParams.LineItemMaster, out newLOM, oParams.QuoteOpenProgressDialog, oParams.TouchQuoteParametersSerialized, oWindowGroup);

                                    if (this.m_iReturnCode != default(ConfiguratorReturnCode))
                                    {
                                        errorOccurred = true;
                                    }
                                    else
                                    {
                                        lom = newLOM;
                                        needToExitWithoutSaving = true;
                                        ReturnStatus = true;
                                    }
                                }
                                else
                                {
                                    errorOccurred = this.EditWindowGroupDEC(oWindowGroup, null, false) == DecDialogResults.Cancel;
                                }
                            }
                            catch
                            {
                                errorOccurred = true;
                            }
                            break;
                        }
                    // Other types add no window set and raise no error, so they continue to the
                    // limitation check and conversion.
                    default:
                        break;
                }

                // Limitations are checked only if no error has occurred and the line was not
                // already built by the combined path. A user allowed hard limitations skips the
                // check; otherwise any limitation that is not Informational fails. For example,
                // one Informational limitation plus one at another level is an error.
                if (!errorOccurred && !needToExitWithoutSaving)
                {
                    oWindowGroup.DrawMe();
                    ArrayList limitations = oWindowGroup.CalcAllLimitations(true, false);
                    if ((limitations != null) && (limitations.Count > 0) && !blnSpecialOrder)
                    {
                        foreach (Limitations limitation in limitations)
                        {
                            if (limitation.LimitationLevel != LimitationLevels.Informational)
                            {
                                errorOccurred = true;
                            }
                        }
                    }
                }

                if (!errorOccurred && !needToExitWithoutSaving)
                {
                    // oParams.LineItemMaster still holds the caller's original line at this point,
                    // so it serves as the shell for the new line.
                    lom = this.ConvertWGToLIMForNewLine(oParams.LineItemMaster, oWindowGroup, ConfigurationStatus.Incomplete, false, true);
                    ReturnStatus = true;
                }
            }

            // These resets run after every path through the method that does not throw. The
            // preferences flag set from oParams at the start is cleared here.
            Cursor.Current = Cursors.Default;
            this.m_ConfigAppObject.UpdatePreferencesAvailableOnDEC = false;
            oParams.LineItemMaster = lom;

            return ReturnStatus;
        }

        /// <summary>
        /// Builds an assessment unit. A brandId of 0 or more selects that brand, and anything below
        /// selects the nomenclature brand; for example, -1 goes to NomenclatureBrand and uses
        /// GetAssessmentNomenclatureInfo. A nomenclature brand gets a full group with its chosen
        /// window set, added as an assessment item and mull-validated. A non-nomenclature brand
        /// with info gets a standard group and a null set. Without info, both outputs are null.
        /// </summary>
        void ConstructAssessmentUnit(int AssessmentNomenclatureID, int brandId, out AWindowGroup AssessmentWindowGroup, out AWindowset AssessmentWindowSet)
        {
            IAppDataAccess daToUse;

            if (brandId > -1)
            {
                daToUse = this.m_dctDataAccess.All[brandId];
            }
            else
            {
                daToUse = this.m_dctDataAccess.NomenclatureBrand;
            }

            AssessmentTQProduct theInfo = null;

            if (daToUse.IsNomenclatureBrand)
            {
                theInfo = daToUse.GetAssessmentNomenclatureInfo(AssessmentNomenclatureID);
            }
            else
            {
                theInfo = daToUse.GetTouchQuoteInfo(AssessmentNomenclatureID);
            }

            if (theInfo != null && daToUse.IsNomenclatureBrand)
            {
                AssessmentWindowGroup = (AWindowGroup)daToUse.GetWindowGroupStandardObject();
                AssessmentWindowSet = null;
                var addFormBusinessLogic = new BusinessLogic.AddFormBusinessLogic(m_dctDataAccess, m_ConfigAppObject, false);
                AssessmentWindowSet = addFormBusinessLogic.RetrieveChosenWindowsetObject(theInfo.WSID, daToUse.CurrentBrandID, AssessmentWindowGroup, false,false);
                bool locked = false;
                // The group is passed by ref, so the add logic may replace AssessmentWindowGroup
                // before mull validation runs on it.
                addFormBusinessLogic.RunLogicForWindowSetAdd(out locked, ref AssessmentWindowGroup, AssessmentWindowSet, BusinessLogic.EUnitType.AssessmentItem, null, Guid.Empty);
                addFormBusinessLogic.PerformMullValidation(AssessmentWindowGroup, AssessmentWindowSet);
        

            }
            else if (theInfo != null)
            {
                AssessmentWindowGroup = (AWindowGroup)daToUse.GetWindowGroupStandardObject();
                AssessmentWindowSet = null;
            }
            else
            {
                AssessmentWindowGroup = null;
                AssessmentWindowSet = null;
            }
        }

    }//end WindowAndDoorConfigurator

}//end namespace
