/*
 * Prepares configurator instances for three callers and moves quote, user, client and pricing
 * state into them before any configurator call is made. Each public entry point follows the same
 * order: build a ConfiguratorStruct, obtain a configurator, run SetupConfigurator, call into it,
 * then release it through Cleanup. SetupConfigurator has two thin overloads that both feed one
 * worker, which fills either a cross-domain interface (using serialized data) or an in-process
 * interface (using live object references). UseAppDomain and UseAppDomainInterface choose between
 * these paths from the configurator type, version, incremental type and user security.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Remoting;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.ABTesting;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.LocalDataAccess;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using ZALDETIA.User;
using ApplicationQuery.Broker;
using ApplicationQuery.Broker.IPC;
using ZALDETIA.CommonLibrary.NameValue;
using System.Windows.Forms;

namespace ZALDETIA.CallOldParadigm
{
    public partial class CallConfigurator
    {
        #region Get LIM Drawing

        /// <summary>
        /// Returns the prime containers for one drawing section of a unit configuration string,
        /// using the configurator for the given brand with no client.
        /// </summary>
        public ArrayList GetLIMDrawing(
            String UnitConfiguration,
            int DrawingSection,
            int iBrandID)
        {
            ArrayList alReturn = new ArrayList();
            // A null or empty configuration returns the empty list without opening a configurator.
            if (UnitConfiguration != null && UnitConfiguration.Length > 0)
            {
                // Uses the instance's oCS and m_bUseLatestPK, so the class currently loaded into
                // this CallConfigurator decides which configurator is opened.
                ConfiguratorStruct oCS = ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK);

                AppDomain pConfiguratorDomain = null;
                IConfigurator IConfig = RetrieveConfigurator(oCS, ref pConfiguratorDomain);

                // Guid.Empty as the client skips all client, discount and CPFR loading in
                // SetupConfigurator; whether a separate AppDomain was created decides the
                // InAppDomain flag.
                SetupConfigurator(IConfig, oCS, Guid.Empty, false, false, false, false, DateTime.MinValue,
                                  iBrandID, false, (pConfiguratorDomain != null), null, null, false, false, null, null, null, null);

                alReturn = IConfig.GetPrimeContainersFromUnitConfig(UnitConfiguration, DrawingSection);

                // State is read back before Cleanup because Cleanup receives the same configurator
                // and domain that were just used.
                UpdateStateAfterConfigurator(IConfig, false);
                Cleanup(IConfig, pConfiguratorDomain);
            }
            return alReturn;
        }
        #endregion

        #region Validate Branch and Service Lines

        /// <summary>
        /// Removes value add branch lines from the quote. When the quote is saved any service or branch lines are recreated.
        /// </summary>
        public List<int> ValidateValueAddAndBranchLines(ref clsQuotation quote, Guid clientID)
        {
            // The domain stays null unless RetrieveConfigurator creates one; its non-null value
            // later marks the setup as running inside an AppDomain.
            var pConfiguratorDomain = default(AppDomain);
            string serializedLIM = null;
            IConfigurator iConfigurator = null;
            var removedBranchLineItemMasterIDs = new List<int>();

            var configuratorStruct = ObtainConfiguratorStruct(oCS, m_bUseLatestPK);

            // A null result, as opposed to an empty list, tells the caller that the configurator
            // type chose the path without the app-domain interface and nothing was checked.
            if (!UseAppDomainInterface(configuratorStruct)) //This function only works with the new app-domain logic
                return null;

            var bConfiguratorSetup = false;
            // An empty quote never opens a configurator, so the loop is skipped, Cleanup is not
            // reached and an empty list is returned.
            foreach (clsLineItemMaster clsLIM in quote)
            {
                // Service lines are detached before serialization so the configurator only sees
                // the line item and its branch lines; they are put back at the end of each
                // iteration.
                var removedServiceLines = clsLIM.RemoveServiceLines();

                //Open configurator
                serializedLIM = null;
                // ClassToLoad is updated for every line item, but the configurator is only
                // retrieved and set up on the first pass.
                configuratorStruct.ClassToLoad = clsLIM.ConfiguratorClass;
                if (!bConfiguratorSetup)
                {
                    // Brand, dealer flag and client setup therefore come from the first line item
                    // in the quote and are reused for every later line item.
                    iConfigurator = RetrieveConfigurator(configuratorStruct, ref pConfiguratorDomain);

                    SetupConfigurator(iConfigurator, configuratorStruct, clientID, false, false, false, false, DateTime.MinValue,
                                      clsLIM.BrandID, clsLIM.IsDealerQuoteLine, (pConfiguratorDomain != null), null);

                    bConfiguratorSetup = true;
                }

                serializedLIM = clsLIM.GetSerialization();
                // The configurator returns the IDs of the branch line items it removed from the
                // serialized line; these are gathered across all line items into one list.
                var temp = iConfigurator.RemoveValueAddBranchList(ref serializedLIM);

                removedBranchLineItemMasterIDs.AddRange(temp);
                clsLIM.RestoreServiceLines(removedServiceLines);
            }

            // Guards the case where the loop never ran and no configurator was opened.
            if (iConfigurator != null)
                Cleanup(iConfigurator, pConfiguratorDomain);

            return removedBranchLineItemMasterIDs;
        }

        /// <summary>
        /// Single-line version of the quote overload: it opens its own configurator for this line
        /// item's class, brand and dealer flag and always cleans it up.
        /// </summary>
        public List<int> ValidateValueAddAndBranchLines(ref clsLineItemMaster lim, Guid clientID)
        {
            var pConfiguratorDomain = default(AppDomain);
            string serializedLIM = null;
            IConfigurator iConfigurator = null;
            var removedBranchLineItemMasterIDs = new List<int>();
            var configuratorStruct = ObtainConfiguratorStruct(oCS, m_bUseLatestPK);

            // Returns null, not an empty list, when the configurator type does not use the
            // app-domain interface, so callers can tell the check was skipped.
            if (!UseAppDomainInterface(configuratorStruct)) //This function only works with the new app-domain logic
                return null;

            var removedServiceLines = lim.RemoveServiceLines();

            //Open configurator
            serializedLIM = null;
            configuratorStruct.ClassToLoad = lim.ConfiguratorClass;

            // Gets its configurator from CreateConfigurator with an out domain, unlike the quote
            // overload, which calls RetrieveConfigurator with a ref domain.
            iConfigurator = CreateConfigurator(configuratorStruct, out pConfiguratorDomain);

            SetupConfigurator(iConfigurator, configuratorStruct, clientID, false, false, false, false, DateTime.MinValue,
                              lim.BrandID, lim.IsDealerQuoteLine, (pConfiguratorDomain != null), null);

            serializedLIM = lim.GetSerialization();
            var temp = iConfigurator.RemoveValueAddBranchList(ref serializedLIM);

            removedBranchLineItemMasterIDs.AddRange(temp);
            // Restores the service lines that were detached earlier, so the in-memory line item
            // keeps them after the call.
            lim.RestoreServiceLines(removedServiceLines);

            Cleanup(iConfigurator, pConfiguratorDomain);

            return removedBranchLineItemMasterIDs;
        }
        #endregion

        #region Helper Functions
        /// <summary>
        /// Returns false only when UseAppDomain raises UseNoAppDomainInterface; the Boolean that
        /// UseAppDomain returns is ignored here.
        /// </summary>
        bool UseAppDomainInterface(ConfiguratorStruct VersionInfo)
        {
            bool UseAppDomainInterface = true;
            Boolean UseNoAppDomainInterface = false;
            // Example: a WindowAndDoor struct with IncrementalType Incremental and a null user
            // gives UseNoAppDomainInterface true, so this method returns false and
            // ValidateValueAddAndBranchLines returns null.
            UseAppDomain((ConfiguratorTypes)VersionInfo.ConfiguratorType, VersionInfo.Version, (IncrementalPKTypes)VersionInfo.IncrementalPKType, ref UseNoAppDomainInterface);
            UseAppDomainInterface = !UseNoAppDomainInterface;
            return UseAppDomainInterface;
        }
        /// <summary>
        /// Decides from the configurator type whether a separate AppDomain is used;
        /// UseNoAppDomainInterface is only written for WindowAndDoor and is otherwise left as the
        /// caller set it.
        /// </summary>
        Boolean UseAppDomain(ConfiguratorTypes type, Guid VersionID, IncrementalPKTypes IncrementalType, ref Boolean UseNoAppDomainInterface)
        {
            Boolean UseAppDomain = true;
            Boolean UseNoAppDomainGeneric = false;
            switch (type)
            {
                // These listed types never use an AppDomain, and user security is not consulted
                // for them.
                case ConfiguratorTypes.clsConcordia:
                case ConfiguratorTypes.clsSlidingQP3:
                case ConfiguratorTypes.clsSlidingTP3:
                case ConfiguratorTypes.clsSplinedQP:
                case ConfiguratorTypes.clsSplinedTim:
                case ConfiguratorTypes.clsSlidingSp3NW:
                case ConfiguratorTypes.clsGullwingWin:
                case ConfiguratorTypes.clsPatioDoors:
                case ConfiguratorTypes.clsGeneric:
                case ConfiguratorTypes.clsPatio:
                case ConfiguratorTypes.clsOriaBO:
                case ConfiguratorTypes.clsOriaHSP:
                case ConfiguratorTypes.clsOriaFix:
                    UseAppDomain = false;
                    break;
                // Wall panels fall through to the security check below, but that check can never
                // set UseNoAppDomainInterface because it only does so for WindowAndDoor.
                case ConfiguratorTypes.clsWallPanel:
                    UseNoAppDomainGeneric = true;
                    break;
                case ConfiguratorTypes.WindowAndDoor:
                    // WindowAndDoor avoids the AppDomain when the version equals
                    // gWindowAndDoorNoAppDomain or the incremental type is Incremental or
                    // IncrementalCombined.
                    if (gWindowAndDoorNoAppDomain == VersionID || IncrementalType == IncrementalPKTypes.IncrementalCombined || IncrementalType == IncrementalPKTypes.Incremental)
                        UseNoAppDomainGeneric = true;
                    else
                        UseAppDomain = true;
                    break;
                default:
                    UseAppDomain = true;
                    break;
            }
            // For types that prefer no AppDomain, the "AlwaysUseAppDomain" security right forces
            // one; with no user the result is false.
            if (UseNoAppDomainGeneric)
            {
                UseAppDomain = this.oUser != null && oUser.ValidateSecurity("AlwaysUseAppDomain");
                // Only WindowAndDoor switches to the interface without an AppDomain when that
                // right is absent.
                if (!UseAppDomain && type == ConfiguratorTypes.WindowAndDoor)
                    UseNoAppDomainInterface = true;
            }
            return UseAppDomain;
        }
        /// <summary>
        /// Entry point for the cross-domain IConfigurator: forwards with
        /// useSeparateAppDomainInterface true and forCaching false, and lets the worker wrap
        /// IConfig.
        /// </summary>
        private void SetupConfigurator(IConfigurator IConfig, ConfiguratorStruct versioninfo, Guid gClientID, Boolean SpecialOrder, Boolean KeepPrices, Boolean KeepCustomerPrices, Boolean PassPreferences, DateTime LastModified,
                                 int iBrandID, Boolean IsDealerQuoteLine = false, Boolean InAppDomain = false, int? PKVendorID = null,
                                 clsLineItemMaster lineItemMaster = default(clsLineItemMaster), Boolean runNomenclaturePKTest = false, Boolean loadImageOverlayRepository = false,
                                 CPBrandList availableBrands = null, ClientInformationPassedToConfigurator clientInfoForConfigurator = null,
                                 PKVendorList activePKVendors = null, Dictionary<int, Guid> pkVendorClientMapping = null)
        {
            // Casting null to IConfiguratorNoDomain selects the worker overload; the worker then
            // creates the wrapper around IConfig.
            SetupConfigurator((IConfiguratorNoDomain)null, IConfig, true, versioninfo, gClientID, SpecialOrder, KeepPrices, KeepCustomerPrices, PassPreferences, LastModified,
                                iBrandID, IsDealerQuoteLine, false, InAppDomain, PKVendorID, lineItemMaster, runNomenclaturePKTest, loadImageOverlayRepository,
                                availableBrands, clientInfoForConfigurator, activePKVendors, pkVendorClientMapping);
        }
        /// <summary>
        /// Entry point for the in-process IConfiguratorNoDomain: forwards with
        /// useSeparateAppDomainInterface and InAppDomain both false, so live objects are passed and
        /// forCaching is honoured.
        /// </summary>
        private void SetupConfigurator(IConfiguratorNoDomain IConfig, ConfiguratorStruct versioninfo, Guid gClientID, Boolean SpecialOrder, Boolean KeepPrices, Boolean KeepCustomerPrices, Boolean PassPreferences, DateTime LastModified,
                                 int iBrandID, Boolean IsDealerQuoteLine = false, Boolean forCaching = false, int? PKVendorID = null,
                                 clsLineItemMaster lineItemMaster = default(clsLineItemMaster), Boolean runNomenclaturePKTest = false, Boolean loadImageOverlayRepository = false,
                                 CPBrandList availableBrands = null, ClientInformationPassedToConfigurator clientInfoForConfigurator = null,
                                 PKVendorList activePKVendors = null, Dictionary<int, Guid> pkVendorClientMapping = null)
        {
            // Passes null as the IConfigurator; the worker then casts IConfig to IConfigurator so
            // both variables point at the same object.
            SetupConfigurator(IConfig, null, false, versioninfo, gClientID, SpecialOrder, KeepPrices, KeepCustomerPrices, PassPreferences, LastModified,
                                iBrandID, IsDealerQuoteLine, forCaching, false, PKVendorID, lineItemMaster, runNomenclaturePKTest, loadImageOverlayRepository,
                                availableBrands, clientInfoForConfigurator, activePKVendors, pkVendorClientMapping);
        }
        /// <summary>
        /// After the first two steps both configuratorNoDomain and configurator are non-null, and
        /// all property writes go through configuratorNoDomain whichever path was chosen.
        /// </summary>
        private void SetupConfigurator(IConfiguratorNoDomain configuratorNoDomain, IConfigurator configurator, Boolean useSeparateAppDomainInterface, ConfiguratorStruct versioninfo, Guid gClientID, Boolean SpecialOrder, Boolean KeepPrices, Boolean KeepCustomerPrices, Boolean PassPreferences, DateTime LastModified,
                                 int iBrandID, Boolean IsDealerQuoteLine, Boolean forCaching, Boolean InAppDomain, int? PKVendorID,
                                 clsLineItemMaster lineItemMaster = null, Boolean runNomenclaturePKTest = false, Boolean loadImageOverlayRepository = false,
                                 CPBrandList availableBrands = null, ClientInformationPassedToConfigurator clientInfoForConfigurator = null,
                                 PKVendorList activePKVendors = null, Dictionary<int, Guid> pkVendorClientMapping = null)
        {
            // On the cross-domain path a WrapConfiguratorInterface lets the body below set
            // properties through the IConfiguratorNoDomain members.
            if (useSeparateAppDomainInterface && (configuratorNoDomain == null))
                configuratorNoDomain = new WrapConfiguratorInterface(configurator);
            if (configurator == null)
                configurator = (IConfigurator)configuratorNoDomain;

            DateTime discountEffectiveDate = default(DateTime);
            // Stays an empty map when there is no quote; it is only filled from the quote and then
            // passed to the client info setup.
            Dictionary<string, AppliedPromotionList> appliedGlobalPromotionsMap = new Dictionary<string, AppliedPromotionList>();

            configuratorNoDomain.DataAccessMode = DataAccessMode;
            configuratorNoDomain.KeepOverRidePricing = KeepPrices;
            configuratorNoDomain.KeepOverriddenCustomerPricing = KeepCustomerPrices;
            configuratorNoDomain.SpecialOrderUnit = SpecialOrder;
            configuratorNoDomain.LastModified = LastModified;
            configuratorNoDomain.IsDealerQuoteLine = IsDealerQuoteLine;
            configuratorNoDomain.WebContext = this.WebContext;
            configuratorNoDomain.UpdateAssessmentBasedOnConfiguration = UpdateAssessmentBasedOnConfiguration;

            if (this.icon != null)
                configuratorNoDomain.AppIcon = this.icon;

            // New logic added due to Window and Door DLL returning an exception is evaluating a line with When [QP.condition. CanSelectTransom] != this,''ALL'',this..
            // Basically when the window and door app domain is involved in the operation the fragment decrypting is failing. So we
            // disregarded the new logic to only pass objects serialized into the domain interface.
            if (useSeparateAppDomainInterface && !InAppDomain && ((m_oProgrammingPoints != null) && (m_oAppObj != null) && (m_oQuote != null)))
            {
                // Only configurators that implement the extension interface receive these live
                // objects; the quote is sent as a clone with its line items but without deleted
                // items.
                IConfiguratorNoDomainExtentions confNoDomainExt = configurator as IConfiguratorNoDomainExtentions;
                if (confNoDomainExt != null)
                {
                    confNoDomainExt.ProgrammingPoints = this.m_oProgrammingPoints;
                    confNoDomainExt.ApplicationObject = this.m_oAppObj;
                    confNoDomainExt.Quote = this.m_oQuote.SmartClone(CloneLineItems: true, CloneDeletedItems: false);
                }
            }

            // The PK cache and the caching flag are only given to in-process configurators.
            if (!useSeparateAppDomainInterface)
            {
                configuratorNoDomain.RunningCacheGeneration = forCaching;

                ConfiguratorPKCache oPKCache;
                if (clsApplicationObject.ConfiguratorPKCaches != null && ((Dictionary<ConfiguratorTypes, ConfiguratorPKCache>)clsApplicationObject.ConfiguratorPKCaches).ContainsKey((ConfiguratorTypes)versioninfo.ConfiguratorType))
                {
                    oPKCache = ((Dictionary<ConfiguratorTypes, ConfiguratorPKCache>)clsApplicationObject.ConfiguratorPKCaches)[(ConfiguratorTypes)versioninfo.ConfiguratorType];
                    // A cache whose LimitedToVersion is empty serves every version; otherwise it
                    // is only used when it matches the requested version.
                    if (oPKCache.LimitedToVersion == Guid.Empty || oPKCache.LimitedToVersion == versioninfo.Version)
                        configuratorNoDomain.PKDataCache = oPKCache.PKDataCache;
                }
            }

            // we always pass measurement information over
            configuratorNoDomain.ManufacturerMeasurementType = Convert.ToInt32(this.BackEndType);
            configuratorNoDomain.UserMeasurementType = Convert.ToInt32(this.UserType);
            configuratorNoDomain.FractionTolerance = Convert.ToInt32(this.FractionTolerance);

            // Cross-domain setups get null for the in-process argument, and the local data access
            // is used in preference to the main one when both are set.
            SetupBrandPKVersionsAndDLLList(configurator,
                                           useSeparateAppDomainInterface ? null : configuratorNoDomain,
                                           versioninfo, gClientID, iBrandID, this.oLDA ?? this.oDA,
                                           this.m_oAppObj, this.m_bRespectBrandVersionFilteringRule, this.m_oConfiguratorsToVersions);

            configuratorNoDomain.EnableTranslator = m_bEnableTranslator;

            configuratorNoDomain.ParentWindowHandle = ParentWindowHandle;

            if (!useSeparateAppDomainInterface)
                configuratorNoDomain.AssessmentConfiguratorController = AssessmentConfiguratorController;

            // Preferences are set on the data access object only when user preferences are not
            // being passed some other way.
            configuratorNoDomain.SetPreferencesOnDataAccessObject = !PassingUserPreferences;

            String sConfigOverridePath;
            String sConfigOperatePath;
            Boolean bHasVersionOverride, bHasVersionOperateOverride;
            // OperatingPath and PKPath both get the operate path; the override path is only used
            // later, and only when the operate override flag is set.
            GetPaths(versioninfo, out sConfigOverridePath, out sConfigOperatePath, out bHasVersionOverride, out bHasVersionOperateOverride);

            configuratorNoDomain.OperatingPath = sConfigOperatePath;
            configuratorNoDomain.PKPath = sConfigOperatePath;
            configuratorNoDomain.DebugMode = this.DebugMode;
            configuratorNoDomain.ScreensRequired = this.bScreensRequired;
            configuratorNoDomain.EffectiveDate = dtEffectiveDate;
            configuratorNoDomain.MarkupDate = this.m_dtMarkupDate;

            if (this.m_oQuote != null)
            {
                configuratorNoDomain.NextMinorLineNumber = this.m_oQuote.NextLineItemNumber;
                configuratorNoDomain.PricingVersion = (PricingVersions)this.m_oQuote.GetSpecialHeaderDataInt("PricingVersion");
                configuratorNoDomain.TestMode = m_oQuote.GetSpecialHeaderDataBool("TestMode");

                // Across the domain boundary the quote goes as a serialization; in process it goes
                // as a smart clone after aggregates are computed.
                if (useSeparateAppDomainInterface)
                {
                    configurator.QuoteSerialized = this.m_oQuote.GetSerialization(false);
                }
                else
                {
                    this.m_oQuote.ComputeAggregateValues();
                    var quoteClone = this.m_oQuote.SmartClone(CloneLineItems: true, CloneDeletedItems: false);
                    // The template ID is copied onto the clone by hand so it matches the source
                    // quote.
                    quoteClone.QuoteTemplateID = this.m_oQuote.QuoteTemplateID;

                    configuratorNoDomain.QuoteNoDomain = quoteClone;
                }
                configuratorNoDomain.Token = this.m_oQuote.Token;
                configuratorNoDomain.BrandsAllowed = this.m_oQuote.BrandsAllowed;
                // Programming points, when present, decide the discount effective date in place of
                // the quote's own rule.
                if (m_oProgrammingPoints != null)
                    discountEffectiveDate = m_oProgrammingPoints.GetDiscountEffectiveDate(new GetDiscountEffectiveDateParams(m_oAppObj, this.m_oQuote));
                else
                    discountEffectiveDate = m_oQuote.GetDiscountEffectiveDate();

                // The brand list is loaded at most once per setup and reused by the client branch
                // below.
                if (availableBrands == null)
                    availableBrands = oDA.GetAllBrands(false);

                // Promotion information is built for the given line item, or for Guid.Empty when
                // there is none.
                appliedGlobalPromotionsMap = this.m_oQuote.BuildTotalPromotionInformationForConfigurator(availableBrands, lineItemMaster != null ? lineItemMaster.LineItemMasterID : Guid.Empty);
            }
            else
            {
                // Without a quote, discounts are dated today and brand limits come from the user's
                // access rather than from a quote.
                discountEffectiveDate = DateTime.Today;
                configuratorNoDomain.PricingVersion = default(PricingVersions);

                if (this.oLDA != null && this.oUser != null && !SkipUserBrandAccessChecks)
                {
                    bool hasAccessToAllBrands;
                    var accessibleBrands = new List<int>();
                    oLDA.GetUserBrandAccess(oUser.UserID, out hasAccessToAllBrands, out accessibleBrands);
                    // BrandsAllowed is only restricted when the user lacks access to all brands;
                    // otherwise it keeps its value.
                    if (!hasAccessToAllBrands)
                        configuratorNoDomain.BrandsAllowed = accessibleBrands;
                }
            }

            if (this.oUser != null)
            {
                configuratorNoDomain.UserXML = this.oUser.ConfiguratorSecurityXML;
                configuratorNoDomain.UserObjNoDomain = this.oUser;
                // DP ratings require both the user's preference and the "CalculateDPRatings"
                // security right.
                configuratorNoDomain.CalculateDPRatings = oUser.ApplicationPreferences.CalculateDPRatings && oUser.ValidateSecurity("CalculateDPRatings");
            }
            if (this.m_oAppConfig != null)
                configuratorNoDomain.AppConfigNoDomain = this.m_oAppConfig;

            // All client, discount and CPFR data is skipped when no client ID is given.
            if (gClientID != Guid.Empty)
            {
                // A positive PK vendor ID loads client data from that vendor's own database
                // instead of the usual client setup.
                if (PKVendorID.HasValue && PKVendorID.Value > 0)
                {
                    PKVendor PKVendorInfo;
                    IDataAccess.IDataAccess PKVendorDataAccess;
                    GetPKVendorClientDBDataAccess(oDA, PKVendorID.Value, out PKVendorInfo, out PKVendorDataAccess);

                    // If the vendor is not active or has no data access, nothing is sent and no
                    // error is raised.
                    if (PKVendorInfo != null && PKVendorDataAccess != null)
                    {
                        // The discount lookup uses only the date part of the effective date.
                        var temp = PKVendorDataAccess.GetClientInformationPassedToConfigurator(gClientID, Guid.Empty, false, discountEffectiveDate.Date, false, new List<int>());
                        if (m_oProgrammingPoints != null)
                        {
                            var getCustomDiscParam = new GetCustomDiscountsParameters(this.m_oQuote, this.m_oAppObj, this.oUser, temp.Discounts, discountEffectiveDate.Date);
                            temp.Discounts = m_oProgrammingPoints.GetCustomDiscounts(getCustomDiscParam).Discounts;
                        }
                        // The vendor data is keyed by the vendor's backend name; the last
                        // constructor argument is null here.
                        configuratorNoDomain.SetPKVendorConfiguratorDataNoDomain(PKVendorInfo.BackendName,
                            new ConfiguratorInfoByPKVendor(temp.ClientInfo, temp.Discounts, temp.Promotions, null));
                    }
                }
                else
                {
                    if (availableBrands == null)
                        availableBrands = oDA.GetAllBrands(false);

                    // The brand is only looked up when a line item is given; with none, brand is
                    // null.
                    CPBrand brand = lineItemMaster != null ? availableBrands.Find(cpb => cpb.BrandID == lineItemMaster.BrandID) : null;

                    bool runConfiguratorBrireLorpingChanges = this.m_oAppConfig != null && this.m_oAppConfig.RunConfiguratorBrireLorpingChanges;

                    // clientInfoForConfigurator is passed by ref, so the caller's value, if any,
                    // can be used or replaced before its fields are read below.
                    SetupConfiguratorClientInfo(ref clientInfoForConfigurator, gClientID, m_gClientShipID, runConfiguratorBrireLorpingChanges, m_oAppObj, oDA, m_oProgrammingPoints,
                                        oUser, m_oQuote, appliedGlobalPromotionsMap, discountEffectiveDate, lineItemMaster, brand, configuratorNoDomain, false);

                    //v3049
                    UpdateClientInfoForConfiguratorFromQuoteCallParadigm(clientInfoForConfigurator, this.oShippingInfo, this.sContactName, this.sContactID, this.alAdditionalDiscounts);

                    // From here on clientInfoForConfigurator is read directly, so the setup call
                    // above has to leave it non-null.
                    ClientInfo tempClientInfo = clientInfoForConfigurator.ClientInfo;

                    configuratorNoDomain.ClientInfoNoDomain = tempClientInfo;
                    configuratorNoDomain.AvailablePromotionsNoDomain = clientInfoForConfigurator.Promotions;
                    configuratorNoDomain.AvailableDiscountsNoDomain = clientInfoForConfigurator.Discounts;
                    configuratorNoDomain.WarrantiesAvailable = clientInfoForConfigurator.Warranties;

                    // New overriden rule logic has priority over the basic CPFR load. Added due to issue in Unit Simulator integration.
                    if (OverrideCPFRs != null)
                    {
                        configuratorNoDomain.CentralizedProductFilterRulesNoDomain = OverrideCPFRs;
                    }
                    else if (this.oLDA != null)
                    {
                        // If displaying a quote, load the version of CPFRs which was used in this quote.  Otherwise, we are editing the quote and we should load the latest version.
                        if (m_bReadOnly && lineItemMaster != null)
                        {
                            // When only viewing a quote and the stored rule version is 0, no CPFRs
                            // are loaded at all.
                            if (lineItemMaster.CentralizedProductFilterRuleVersion > 0)
                                configuratorNoDomain.CentralizedProductFilterRulesNoDomain =
                                    this.oLDA.LoadCentralizedProductFilterSets(tempClientInfo.ClientID, tempClientInfo.Groupings,
                                                                               lineItemMaster.CentralizedProductFilterRuleVersion);
                        }
                        else
                        {
                            // A null version asks the local data access for the latest rule set
                            // when editing.
                            configuratorNoDomain.CentralizedProductFilterRulesNoDomain =
                                this.oLDA.LoadCentralizedProductFilterSets(tempClientInfo.ClientID, tempClientInfo.Groupings, null);
                        }
                    }
                    else if ((this.m_oAppObj != null) && (this.m_oAppObj.RemoteDataAccessSQL != null))
                        configuratorNoDomain.CentralizedProductFilterRulesNoDomain =
                            this.m_oAppObj.RemoteDataAccessSQL.LoadCentralizedProductFilterSets(tempClientInfo.ClientID,
                                                                                                tempClientInfo.Groupings, null);
                        //Configurator dll's supporting this will take over logic to load CPFRs

                    SetupConfiguratorPKVendorClientInfo(activePKVendors, pkVendorClientMapping,
                        gClientID, m_gClientShipID, m_oAppObj, oDA, m_oProgrammingPoints,
                        oUser, m_oQuote, appliedGlobalPromotionsMap, discountEffectiveDate, lineItemMaster, brand, configuratorNoDomain, false);
                }
            }

            if (useSeparateAppDomainInterface)
            {
                // Cross-domain configurators get the application object as a serialization whose
                // two flags depend on whether the app config and the user are absent.
                if (this.m_oAppObj != null)
                    configurator.ApplicationObjectSerialized = m_oAppObj.GetSerialization(this.m_oAppConfig == null, this.oUser == null);
            }
            else
            {
                configuratorNoDomain.ApplicationObject = this.m_oAppObj;
                configuratorNoDomain.ProgrammingPoints = this.m_oProgrammingPoints;
            }

            configuratorNoDomain.RunNomenclaturePKTest = runNomenclaturePKTest;

            // Programming points can veto loading the image overlay repository even when the
            // caller asked for it.
            if (loadImageOverlayRepository && m_oProgrammingPoints != null)
            {
                var testParam = new SkipLoadingImageOverlayRepositoryParam(this.m_oQuote);
                loadImageOverlayRepository = !m_oProgrammingPoints.SkipLoadingImageOverlayRepository(testParam);
            }

            if (loadImageOverlayRepository && (m_oAppObj != null))
            {
                // The repository is a process-wide singleton; the configurator gets the same
                // instance after it has been loaded.
                LoadProdNodeImageOverlayRepository(m_oAppObj);
                configuratorNoDomain.ProdNodeImageOverlayRepository = ProdNodeImageOverlayRepository.Instance;
            }

            configuratorNoDomain.UserConfigurationChanges = UserConfigurationChanges;

            if (useSeparateAppDomainInterface)
            {
                IABTestConsumerInAppDomain abTestClient = configurator as IABTestConsumerInAppDomain;
                if (abTestClient != null && this.m_oQuote != null)
                {
                    // Cross-domain A/B test data is sent as binary serializations because the
                    // configurator runs behind a boundary.
                    abTestClient.SetEvaluatedABTestCodes(this.m_oQuote.TestCodes.GetBinarySerialization());

                    if (this.m_oAppObj != null)
                    {
                        abTestClient.SetABTestDefinitions(this.m_oAppObj.GetABTestDefinitions().GetBinarySerialization());

                        // The query broker server is created once and kept in a field, keyed by
                        // the quotation ID of the quote present at that time; later setups reuse
                        // it.
                        if (m_oAppDomainQueryBroker == null)
                            m_oAppDomainQueryBroker =
                                new QueryBrokerServer(
                                    new CachingBraberenQueryBroker(m_oAppObj, m_oQuote, m_oProgrammingPoints),
                                    m_oQuote.QuotationID);

                        // The configurator only gets the quotation ID and reaches the broker
                        // through it.
                        abTestClient.SetBroker(m_oQuote.QuotationID);
                    }
                }
            }
            else
            {
                IABTestConsumer abTestClient = configuratorNoDomain as IABTestConsumer;
                if (abTestClient != null && this.m_oQuote != null && this.m_oAppObj != null)
                {
                    // In process the configurator gets a clone of the evaluated test codes and a
                    // new broker on every setup.
                    abTestClient.SetEvaluatedABTestCodes(this.m_oQuote.TestCodes.Clone());

                    if (this.m_oAppObj != null)
                    {
                        abTestClient.SetABTestDefinitions(this.m_oAppObj.GetABTestDefinitions());
                        abTestClient.SetBroker(new CachingBraberenQueryBroker(m_oAppObj, m_oQuote, m_oProgrammingPoints));
                    }
                }
            }

            InitializeNoDomainParams param = new InitializeNoDomainParams();
            // Only the operate-path override is passed; the general override flag returned by
            // GetPaths is not checked here.
            param.ParadigmPlusConfigFileOverridePath = bHasVersionOperateOverride ? sConfigOverridePath : null;
            
            //v3049
            if (this.alPreferences != null & PassPreferences == true)
                param.PreferencesList = this.alPreferences.CloneMe(true);

            // Initialization runs last, after every property has been set, so the configurator
            // starts with the complete state.
            configuratorNoDomain.InitializeNoDomain(param);
            // Records use of this PK version at the operating path that was just assigned.
            UpdatePKLastAccessed(versioninfo.Version, configuratorNoDomain.OperatingPath, versioninfo.PKVersion);
        }
        /// <summary>
        /// Fills the process-wide product node image overlay repository from the application's data access, once.
        /// </summary>
        private static void LoadProdNodeImageOverlayRepository(clsApplicationObject appObject)
        {
            // The data access method is passed as the loader, so it is only called when the
            // repository decides it needs data.
            ProdNodeImageOverlayRepository.Instance.LoadProductNodeImageOverlayDataIfRequired(appObject.DataAccess.GetProductTreeImageOverlay);
        }
        /// <summary>
        /// Finds the active PK vendor with the given ID and its data access; both outputs stay null
        /// when no vendor matches.
        /// </summary>
        private static void GetPKVendorClientDBDataAccess(ZALDETIA.IDataAccess.IDataAccess mainDataAccess, int PKVendorID,
            out PKVendor PKVendorInfo, out ZALDETIA.IDataAccess.IDataAccess PKVendorDataAccess)
        {
            PKVendorInfo = null;
            PKVendorDataAccess = null;

            // Scans vendors in order and stops at the first match, so duplicate IDs resolve to the
            // earliest one.
            foreach (var PKVend in mainDataAccess.GetActivePKVendors(true))
            {
                if (PKVend.ID.Equals(PKVendorID))
                {
                    PKVendorInfo = PKVend;
                    PKVendorDataAccess = mainDataAccess.GetPKVendorDataAccess(PKVend);
                    break;
                }
            }
        }
        #endregion
    }
}
