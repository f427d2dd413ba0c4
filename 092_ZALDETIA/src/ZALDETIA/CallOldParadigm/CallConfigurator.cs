/*
 * Wraps calls into a configurator component, carrying the settings it needs from the application
 * configuration, the user and the current quote. The constructors chain down to the private
 * parameterless one, which sets defaults; the others then fill fields from the application object,
 * user and quote. Each operation follows the same sequence: ObtainConfiguratorStruct picks the
 * struct for the line item's configurator class, and RetrieveConfigurator returns either an
 * IConfigurator (with an AppDomain or not) or an IConfiguratorNoDomain. SetupConfigurator passes
 * client, brand and line-item context, then the configurator call runs.
 * UpdateStateAfterConfigurator runs only if nothing threw, and CleanupIfNeeded always runs in a
 * finally block. On the IConfigurator branch, line items and lists cross as serialized strings and
 * are reloaded; the IConfiguratorNoDomain branch passes the objects themselves.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using System.Xml.Linq;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using ZALDETIA.User;
using ApplicationQuery.Broker.IPC;

namespace ZALDETIA.CallOldParadigm
{
    public partial class CallConfigurator
    {
        /// <summary>
        /// Warning text about slower performance in remote mode; remote mode is chosen in the
        /// user-based constructor when the user holds RunConfiguratorRemote security.
        /// </summary>
        private const string MSG_REMOTE_WARNING =
            "You are set up to run configurators in remote mode. This can cause the application to run more slowly.  If application performance becomes a problem, contact your system administrator.";
        /// <summary>
        /// Set only by the constructor that takes touchQuoteParametersSerialized; it stays an empty
        /// string for every other constructor.
        /// </summary>
        string m_sTouchQuoteParametersSerialized = string.Empty;
        /// <summary>
        /// Base struct handed to ObtainConfiguratorStruct, together with m_bUseLatestPK and a
        /// configurator class, at the start of every operation.
        /// </summary>
        ConfiguratorStruct oCS;
        #region Local Variables
        IDataAccess.IDataAccess oDA;
        LocalDataAccess.clsDataAccess oLDA;
        /// <summary>
        /// Both default to Imperial; BackEndType comes from the app configuration, and UserType
        /// comes from the user's preferences or copies BackEndType when no user is given.
        /// </summary>
        ManufacturerMeasurementTypes BackEndType, UserType;
        /// <summary>
        /// Defaults to SixtyFour; the user constructor overwrites it by casting the user's integer
        /// FractionTolerancePref to this enum.
        /// </summary>
        MeasurementTypesFractionTolerance FractionTolerance;
        Icon icon;
        string AppName;
        clsUser oUser;
        string sContactName, sContactID;
        bool bScreensRequired;
        /// <summary>
        /// Version ID taken from the application object; Guid.Empty when built through a
        /// constructor that does not supply it.
        /// </summary>
        public Guid gWindowAndDoorNoAppDomain;
        /// <summary>
        /// Read from the quote's special header "EffectiveDate"; DateTime.MinValue when there is no
        /// quote.
        /// </summary>
        DateTime dtEffectiveDate;
        /// <summary>
        /// Defaults to today's date in the private constructor and is changed only through
        /// MarkupDate.
        /// </summary>
        private DateTime m_dtMarkupDate;
        clsPreferencesList alPreferences;
        CommonLibrary.NameValue.clsNamefValueList alAdditionalDiscounts;
        private ClientShippingInfo oShippingInfo;
        /// <summary>
        /// Filled from GetQuoteClientShippingID only when a quote is supplied; otherwise it stays
        /// Guid.Empty.
        /// </summary>
        Guid m_gClientShipID;
        private clsQuotation m_oQuote;
        private ApplicationConfiguration.clsApplicationConfiguration m_oAppConfig;
        private ApplicationObject.clsApplicationObject m_oAppObj;
        private AProgrammingPoints m_oProgrammingPoints;
        string sPerformanceData;
        private bool m_bReadOnly;
        /// <summary>
        /// Assigned only inside the branch where a user is supplied, so it stays null when the user
        /// is null, even if a table was passed in.
        /// </summary>
        private Hashtable m_oConfiguratorsToVersions;
        /// <summary>
        /// Starts from the app configuration's ForceUpdatePKUponLIModification and can be cleared
        /// for service-order quotes; every operation passes it to ObtainConfiguratorStruct.
        /// </summary>
        private bool m_bUseLatestPK;
        /// <summary>
        /// Unlike the other flags, this one defaults to true in the private constructor.
        /// </summary>
        private bool m_bRespectBrandVersionFilteringRule;
        private bool m_bEnableTranslator;
        private QueryBrokerServer m_oAppDomainQueryBroker;
	    private CentralizedProductFilterRuleSets OverrideCPFRs { get; set; }
        public IAssessmentConfiguratorController AssessmentConfiguratorController { get; set; }
        public bool UpdateAssessmentBasedOnConfiguration { get; set; }

        #endregion

        #region Properties
        public DateTime MarkupDate
        {
            get { return m_dtMarkupDate; }
            set { m_dtMarkupDate = value; }
        }

        public DateTime EffectiveDate
        {
            get { return dtEffectiveDate; }
            set { dtEffectiveDate = value; }
        }

        /// <summary>
        /// Set by the application-object constructors; the constructor without a programming-points
        /// parameter passes null here.
        /// </summary>
        private AProgrammingPoints ProgrammingPoints
        {
            get { return m_oProgrammingPoints; }
            set { m_oProgrammingPoints = value; }
        }

        public bool UseLatestPK
        {
            get { return m_bUseLatestPK; }
            set { m_bUseLatestPK = value; }
        }

        public bool RespectBrandVersionFilteringRule
        {
            get { return m_bRespectBrandVersionFilteringRule; }
            set { m_bRespectBrandVersionFilteringRule = value; }
        }

        public bool ScreensRequired
        {
            get { return bScreensRequired; }
            set { bScreensRequired = value; }
        }

        /// <summary>
        /// Defaults to IntPtr.Zero; callers set it after construction when a parent window is
        /// available.
        /// </summary>
        public IntPtr ParentWindowHandle { get; set; }

        /// <summary>
        /// Local by default; the user constructor switches it to Remote when the user has
        /// RunConfiguratorRemote security, and GetLineItemMasterFromXML copies it onto the
        /// configurator before setup.
        /// </summary>
        public ConfiguratorDataAccessModes DataAccessMode { get; set; }

        /// <summary>
        /// Result of the security check made in the user constructor; it stays false when no user
        /// is given.
        /// </summary>
        private bool HasRunConfiguratorRemoteSecurity { get; set; }

        public string CenterPointOverridePath { get; set; }

        public bool DebugMode { get; set; }

        public clsPreferencesList Preferences
        {
            get { return alPreferences; }
            set { alPreferences = value; }
        }

        /// <summary>
        /// Read-only here and null after construction; the name is kept as spelled.
        /// </summary>
        public string PreformanceData
        {
            get { return sPerformanceData; }
        }

        public bool SkipUserBrandAccessChecks { get; set; }

        public bool EnableTranslator
        {
            get { return m_bEnableTranslator; }
            set { m_bEnableTranslator = value; }
        }

        public bool PassingUserPreferences { get; set; }

        public UserConfigurationChangeManager UserConfigurationChanges { get; set; }

        /// <summary>
        /// Publicly write-only; the user constructor resets it to WebConfiguratorContext.None.
        /// </summary>
        public WebConfiguratorContext WebContext { private get; set; }

        #endregion Properties

        #region Constructors

        /// <summary>
        /// Delegates with null programming points, so ProgrammingPoints stays null for objects
        /// built this way.
        /// </summary>
        public CallConfigurator(ConfiguratorStruct oCS, ApplicationObject.clsApplicationObject AO, clsQuotation Quote,
            Hashtable ConfiguratorsToVersions)
            : this(oCS, AO, null, Quote, ConfiguratorsToVersions)
        {
        }

        /// <summary>
        /// Pulls user, data access, app configuration and version ID from the application object
        /// for the main constructor. It then stores the local data access, the application object
        /// and the programming points, which that constructor does not accept.
        /// </summary>
        public CallConfigurator(ConfiguratorStruct oCS, ApplicationObject.clsApplicationObject AO,
            AProgrammingPoints PP, clsQuotation Quote, Hashtable ConfiguratorsToVersions)
            : this(
                oCS, AO.User, AO.DataAccess, AO.AppConfig, AO.VersionIDNoAppDomain, Quote, ConfiguratorsToVersions)
        {
            oLDA = AO.LocalDataAccess;
            m_oAppObj = AO;
            ProgrammingPoints = PP;
        }

        /// <summary>
        /// Runs the full application-object chain first, then stores the serialized touch-quote
        /// parameters, which would otherwise remain empty.
        /// </summary>
        public CallConfigurator(ConfiguratorStruct oCS, ApplicationObject.clsApplicationObject AO,
            AProgrammingPoints PP, clsQuotation Quote, Hashtable ConfiguratorsToVersions,
            string touchQuoteParametersSerialized) :
                this(oCS, AO, PP, Quote, ConfiguratorsToVersions)
        {
            m_sTouchQuoteParametersSerialized = touchQuoteParametersSerialized;
        }

        /// <summary>
        /// Chains to the private constructor first so every field has its default. It then
        /// overrides fields from the app configuration, the user and the quote, skipping any source
        /// that is null.
        /// </summary>
        public CallConfigurator(ConfiguratorStruct oCS, clsUser User, IDataAccess.IDataAccess oDA,
            clsApplicationConfiguration AppConfig, Guid VersionIDNoAppDomain, clsQuotation Quote,
            Hashtable ConfiguratorsToVersions)
            : this()
        {
            this.oCS = oCS;
            this.oDA = oDA;
            gWindowAndDoorNoAppDomain = VersionIDNoAppDomain;
            m_oAppConfig = AppConfig;

            // With a null app configuration, icon stays null, BackEndType stays Imperial, AppName
            // stays empty and m_bUseLatestPK stays false.
            if (m_oAppConfig != null)
            {
                icon = AppConfig.ApplicationIconActual;
                BackEndType = AppConfig.BackendType;
                AppName = AppConfig.ApplicationName;
                m_bUseLatestPK = AppConfig.ForceUpdatePKUponLIModification;

                // Example: ForceUpdatePKUponLIModification is true, the quote's ChildType is
                // ServiceOrder and either service-order flag is set, so m_bUseLatestPK becomes
                // false. If either condition fails, the flag keeps the configuration's value.
                if(m_bUseLatestPK &&
                    Quote != null &&
                    Quote.ChildType == ChildQuoteTypes.ServiceOrder)
                {
                    if(m_oAppConfig.EditServiceLinesWithOriginalPK ||
                       m_oAppConfig.ServiceOrdersSkipPKUpdate)
                    {
                        m_bUseLatestPK = false;
                    }
                }
            }

            oUser = User;
            if (oUser != null)
            {
                UserType = oUser.ApplicationPreferences.UserType;
                // The preference is stored as an integer and cast directly, so an out-of-range
                // value becomes an undefined enum value rather than an error.
                FractionTolerance = (MeasurementTypesFractionTolerance)oUser.ApplicationPreferences.FractionTolerancePref;
                
                // IF the user has security to run remotely, go remote.  Else local.
                HasRunConfiguratorRemoteSecurity = oUser.ValidateSecurity("RunConfiguratorRemote");
                this.DataAccessMode = HasRunConfiguratorRemoteSecurity
                                          ? ConfiguratorDataAccessModes.Remote
                                          : ConfiguratorDataAccessModes.Local;
                m_oConfiguratorsToVersions = ConfiguratorsToVersions;
            }
            else
            {
                // With no user, UserType copies BackEndType (Imperial if the app configuration was
                // also null) and DataAccessMode stays Local.
                UserType = BackEndType;
            }

            this.WebContext = WebConfiguratorContext.None;
            m_oQuote = Quote;
            // Without a quote, preferences, discounts and shipping info stay null, contact strings
            // stay empty, EffectiveDate stays MinValue and ScreensRequired stays false.
            if (Quote != null)
            {
                alPreferences = Quote.ConfiguratorPreferences;
                alAdditionalDiscounts = Quote.AdditionalDiscounts;
                oShippingInfo = Quote.ShippingInfo;
                sContactName = Quote.clientinfo.ShipName;
                sContactID = Quote.clientinfo.IntegrationID;
                dtEffectiveDate = Quote.GetSpecialHeaderDataDate("EffectiveDate");
                bScreensRequired = Quote.GetSpecialHeaderDataBool("ScreensRequired");
                m_gClientShipID = GetQuoteClientShippingID(Quote);
            }
        }

        /// <summary>
        /// Minimal constructor with no app configuration or quote. It creates an empty clsUser
        /// instead of leaving it null, but UserType, FractionTolerance and DataAccessMode still
        /// keep the private constructor's defaults because the user-reading branch is not run.
        /// </summary>
        public CallConfigurator(ConfiguratorStruct oCS, IDataAccess.IDataAccess oDA, string AppName)
            : this()
        {
            this.oCS = oCS;
            this.oDA = oDA;
            this.AppName = AppName;
            oUser = new clsUser();
            this.ParentWindowHandle = System.IntPtr.Zero;
        }

        // constructor so we can create configurator with basic parameters and set them independently later
        private CallConfigurator()
        {
            sPerformanceData = null;
            m_dtMarkupDate = System.DateTime.Today; // so not every case has to set it if defaulting ok
            this.m_bReadOnly = false;
            oCS = null;
            oDA = null;
            icon = null;
            oUser = null;
            // Fallback units used when neither the app configuration nor a user supplies
            // measurement settings.
            BackEndType = ManufacturerMeasurementTypes.Imperial;
            UserType = ManufacturerMeasurementTypes.Imperial;
            FractionTolerance = MeasurementTypesFractionTolerance.SixtyFour;
            AppName = string.Empty;
            oLDA = null;
            this.DataAccessMode = ConfiguratorDataAccessModes.Local;
            gWindowAndDoorNoAppDomain = System.Guid.Empty;
            m_oQuote = null;
            m_bUseLatestPK = false;
            // The only behavior flag that starts true; the public constructors never change it.
            m_bRespectBrandVersionFilteringRule = true;
            m_oConfiguratorsToVersions = null;
            m_oAppConfig = null;
            alPreferences = null;
            alAdditionalDiscounts = null;
            oShippingInfo = null;
            sContactName = string.Empty;
            sContactID = string.Empty;
            dtEffectiveDate = System.DateTime.MinValue;
            bScreensRequired = false;
            m_gClientShipID = System.Guid.Empty;
            m_bEnableTranslator = false;;
            ParentWindowHandle = System.IntPtr.Zero;
            this.PassingUserPreferences = false;
        }
        #endregion

        /// <summary>
        /// Round-trips the current local time through the "yyyy-MM-dd HH:mm:ss" format to drop
        /// sub-second precision. For example, 14:03:27.845 becomes 14:03:27.000. Because ParseExact
        /// is called without styles, the result's Kind is Unspecified rather than Local.
        /// </summary>
        private static DateTime GetCurrentTime()
        {
            return DateTime.ParseExact(
                DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture),
                "yyyy-MM-dd HH:mm:ss",
                CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Creates a line item from EDI data through the configurator selected by the line item's
        /// configurator class, using the quote's client ID and the line item's brand. When the
        /// configurator reports a new item, it stamps the PK modification time; it then runs
        /// UpdateLIs and applies the quote's managed accessories.
        /// </summary>
        public bool NewEDI(ref clsLineItemMaster oIM, EDIConfiguratorData edidata, ref string ErrorMessage)
        {
            // The wait cursor covers retrieval and setup; both branches reset it to Default just
            // before the configurator call.
            Cursor.Current = Cursors.WaitCursor;

            bool bIsNew = false;
            ConfiguratorStruct cs = this.ObtainConfiguratorStruct(oCS, m_bUseLatestPK, oIM.ConfiguratorClass);
            AppDomain cfg_domain;

            WeltaRia.IConfigurator oConfig;
            WeltaRia.IConfiguratorNoDomain oConfig2;
            this.RetrieveConfigurator(cs, out oConfig2, out oConfig, out cfg_domain);
            try
            {
                if (oConfig != null)
                {
                    this.SetupConfigurator(oConfig, cs, this.GetQuoteClientID(), false, false, false, true, oIM.UnitConfigLastModified,
                                           oIM.BrandID, false, (cfg_domain != null), null, oIM, false, false);

                    // On this branch the line item crosses as a string. The returned string is
                    // loaded into a new clsLineItemMaster, so the caller's ref receives a
                    // different instance from the one passed in.
                    string sIM = oIM.GetSerialization();

                    Cursor.Current = Cursors.Default;

                    bIsNew = oConfig.NewEDILineItemMaster(ref sIM, edidata.GetSerialization(), ref ErrorMessage);

                    //Make sure you get back in a lineitemmaster that are in client's unit system. 
                    oIM = new clsLineItemMaster();
                    oIM.LoadSerialization(sIM);
                }
                else
                {
                    //Remoting config
                    this.SetupConfigurator(oConfig2, cs, this.GetQuoteClientID(), false, false, false, true, oIM.UnitConfigLastModified,
                                           oIM.BrandID, false, false, null, oIM, false, false);
                    Cursor.Current = Cursors.Default;
                    bIsNew = oConfig2.NewEDILineItemMaster(ref oIM, edidata, ref ErrorMessage);
                }
                
                // Runs only if the configurator call returned normally; CleanupIfNeeded in the
                // finally block runs even when it threw.
                this.UpdateStateAfterConfigurator(oConfig2, oConfig, false);
            }
            finally
            {
                this.CleanupIfNeeded(oConfig2, oConfig, cfg_domain);
            }

            // Only line items reported as new get LastPKModification, using second-precision time
            // from GetCurrentTime.
            if (bIsNew && null != oIM)
            {
                oIM.LastPKModification = GetCurrentTime();
            }

            // Runs after cleanup whatever bIsNew is, using the quote's client ID.
            this.UpdateLIs(oIM, GetQuoteClientID(), false, false);

            // Managed accessories are applied only when a quote exists and has at least one of
            // them.
            if(null != m_oQuote && m_oQuote.ManagedAccessories.Count > 0)
            {
                ManagedAccessoryHelpers.SetMangedAccessories(oIM, m_oQuote.ManagedAccessories, m_oQuote);
            }

            return bIsNew;
        }
        
        /// <summary>
        /// Lists windowsets for PK testing with the Primary configurator class, an empty client ID,
        /// DateTime.MinValue and the given brand. On the IConfigurator branch the caller's list is
        /// replaced only when the call succeeds, so on failure the ref keeps whatever it held; the
        /// other branch passes the ref straight through.
        /// </summary>
        public bool GetWindowsetsForPKTesting(
            int brandID,
            ref CommonLibrary.NameValue.NameIDList windowsets)
        {
            bool bSuccess = false;
            ConfiguratorStruct cs = this.ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);
            AppDomain cfg_domain;
            WeltaRia.IConfigurator oConfig;
            WeltaRia.IConfiguratorNoDomain oConfig2;
            this.RetrieveConfigurator(cs, out oConfig2, out oConfig, out cfg_domain);
            try
            {
                if (oConfig != null)
                {
                    SetupConfigurator(oConfig, cs, Guid.Empty, false, false, false, false, DateTime.MinValue,
                                brandID, false, (cfg_domain != null), null);

                    string listxml = null;
                    bSuccess = oConfig.GetWindowsetsForPKTesting(ref listxml);
                    if (bSuccess)
                    {
                        windowsets = new CommonLibrary.NameValue.NameIDList();
                        windowsets.LoadSerialization(listxml);
                    }
                }
                else
                {
                    SetupConfigurator(oConfig2, cs, Guid.Empty, false, false, false, false, DateTime.MinValue,
                            brandID, false, false, null);

                    bSuccess = oConfig2.GetWindowsetsForPKTesting(ref windowsets);
                }

                UpdateStateAfterConfigurator(oConfig2, oConfig, false);
            }
            finally
            {
                CleanupIfNeeded(oConfig2, oConfig, cfg_domain);
            }

            return bSuccess;
        }

        /// <summary>
        /// Same pattern as GetWindowsetsForPKTesting, but it fetches the attribute list as a
        /// PreferenceGroup. On the serialized branch the ref is replaced only on success.
        /// </summary>
        public bool GetAttributeListForPKTesting(
            int brandID,
            ref PreferenceGroup attributes)
        {
            bool bSuccess = false;
            ConfiguratorStruct cs = this.ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);
            AppDomain cfg_domain;
            WeltaRia.IConfigurator oConfig;
            WeltaRia.IConfiguratorNoDomain oConfig2;
            this.RetrieveConfigurator(cs, out oConfig2, out oConfig, out cfg_domain);
            try
            {
                if (oConfig != null)
                {
                    SetupConfigurator(oConfig, cs, Guid.Empty, false, false, false, false, DateTime.MinValue,
                                brandID, false, (cfg_domain != null), null);

                    string listxml = null;
                    bSuccess = oConfig.GetAttributeListForPKTesting(ref listxml);
                    if (bSuccess)
                    {
                        attributes = new PreferenceGroup();
                        attributes.LoadSerialization(listxml);
                    }
                }
                else
                {
                    SetupConfigurator(oConfig2, cs, Guid.Empty, false, false, false, false, DateTime.MinValue,
                            brandID, false, false, null);

                    bSuccess = oConfig2.GetAttributeListForPKTesting(ref attributes);
                }

                UpdateStateAfterConfigurator(oConfig2, oConfig, false);
            }
            finally
            {
                CleanupIfNeeded(oConfig2, oConfig, cfg_domain);
            }

            return bSuccess;
        }

        /// <summary>
        /// Unlike most operations here, this takes the client ID from the caller rather than the
        /// quote, and passes the line item's dealer flag and the nomenclature choice into setup.
        /// </summary>
        public bool CalculateNumberOfStandardFrameSizeAvailable(Guid clientID, int windowsetID,
           clsLineItemMaster lim, bool runNomenclature, ref int numberOfStandardFrameSize)
        {
            bool bSuccess = false;

            ConfiguratorStruct cs = this.ObtainConfiguratorStruct(oCS, m_bUseLatestPK, lim.ConfiguratorClass);
            AppDomain cfg_domain;
            WeltaRia.IConfigurator oConfig;
            WeltaRia.IConfiguratorNoDomain oConfig2;
            this.RetrieveConfigurator(cs, out oConfig2, out oConfig, out cfg_domain);
            try
            {
                if (oConfig != null)
                {
                    this.SetupConfigurator(oConfig, cs, clientID, false, false, false, true, lim.UnitConfigLastModified,
                                           lim.BrandID, lim.IsDealerQuoteLine, (cfg_domain != null), null, lim, runNomenclature, false);

                    bSuccess = oConfig.CalculateNumberOfStandardFrameSizeAvailable(windowsetID, ref numberOfStandardFrameSize);
                }
                else
                {
                    this.SetupConfigurator(oConfig2, cs, clientID, false, false, false, true, lim.UnitConfigLastModified,
                                           lim.BrandID, lim.IsDealerQuoteLine, false, null, lim, runNomenclature, false);

                    bSuccess = oConfig2.CalculateNumberOfStandardFrameSizeAvailable(windowsetID, ref numberOfStandardFrameSize);
                }

                UpdateStateAfterConfigurator(oConfig2, oConfig, false);
            }
            finally
            {
                CleanupIfNeeded(oConfig2, oConfig, cfg_domain);
            }

            return bSuccess;
        }

        /// <summary>
        /// Builds a line item from a standard size and returns the display names for the next size.
        /// When asked, it also returns a multi-level BOM XML and nomenclature test data.
        /// </summary>
        public bool NewLineItemMasterFromStandardSize(int windowsetID,
            GlobalChangeList attributes, ref clsLineItemMaster lim,
            ref string widthDisplayName, ref string heightDisplayName,
            out string nextWidthDisplayName, out string nextHeightDisplayName,
            out GlobalChangesResultInfoList GlobalChangeResults,
            out string bomXML, ref NomenclaturePKTestResultData NomenclatureInfo,
            bool runNomenclature)
        {
            bool bSuccess = false;
            string attributesxml;
            string limxml;
            string globalchangeinfo;

            // The out values are given defaults first, so a failed or skipped call returns null
            // names, a null BOM and an empty result list rather than leaving them unassigned.
            nextWidthDisplayName = null;
            nextHeightDisplayName = null;
 
            GlobalChangeResults = new GlobalChangesResultInfoList();
            bomXML = null;

            ConfiguratorStruct cs = this.ObtainConfiguratorStruct(oCS, m_bUseLatestPK, lim.ConfiguratorClass);
            AppDomain cfg_domain;
            WeltaRia.IConfigurator oConfig;
            WeltaRia.IConfiguratorNoDomain oConfig2;
            this.RetrieveConfigurator(cs, out oConfig2, out oConfig, out cfg_domain);
            try
            {
                if (oConfig != null)
                {
                    this.SetupConfigurator(oConfig, cs, GetQuoteClientID(), false, false, false, true, lim.UnitConfigLastModified, 
                                            lim.BrandID, lim.IsDealerQuoteLine, (cfg_domain != null), null, lim, runNomenclature, false);

                    limxml = lim.GetSerialization();
                    // Null attributes are sent as an empty string on the serialized branch; the
                    // other branch passes the list itself, null included.
                    attributesxml = (null == attributes) ? string.Empty : attributes.GetSerialization();

                    bSuccess = oConfig.NewLineItemMasterFromStandardSize(windowsetID, attributesxml, ref limxml,
                                       ref widthDisplayName, ref heightDisplayName, ref nextWidthDisplayName, ref nextHeightDisplayName, 
                                       out globalchangeinfo);

                    if (bSuccess)
                    {
                        lim = new clsLineItemMaster();
                        lim.LoadSerialization(limxml);

                        // GenerateBOM overwrites limxml, but lim has already been loaded from the
                        // earlier string, so the returned lim does not include BOM changes; only
                        // bomXML reflects them.
                        if (oConfig.GenerateBOM(ref limxml))
                        {
                            clsLineItemMaster bomLIM = new clsLineItemMaster();
                            bomLIM.LoadSerialization(limxml);
                            bomXML = CommonLibrary.ConfiguratorAndEditor.ConfiguratorUtilities.GetMultiLevelBomXml(bomLIM);
                        }

                        if (runNomenclature)
                        {
                            NomenclatureInfo = oConfig.NomenclaturePKTestData;
                        }
                    }

                    // Global change results are loaded even when bSuccess is false, as long as the
                    // configurator returned any text.
                    if (!string.IsNullOrEmpty(globalchangeinfo))
                    {
                        GlobalChangeResults.LoadSerialization(globalchangeinfo);
                    }
                }
                else
                {
                    this.SetupConfigurator(oConfig2, cs, GetQuoteClientID(), false, false, false, true, lim.UnitConfigLastModified,
                                           lim.BrandID, lim.IsDealerQuoteLine, false, null, lim, runNomenclature, false);

                    bSuccess = oConfig2.NewLineItemMasterFromStandardSize(windowsetID, attributes, ref lim,
                                        ref widthDisplayName, ref heightDisplayName, 
                                        ref nextWidthDisplayName, ref nextHeightDisplayName, out GlobalChangeResults);

                    if (bSuccess)
                    {
                        // bomLIM starts as the same reference as lim. If GenerateBOM replaces it
                        // through ref, lim keeps the earlier instance; if GenerateBOM changes it
                        // in place, lim sees those changes.
                        clsLineItemMaster bomLIM = lim;

                        if (oConfig2.GenerateBOM(ref bomLIM))
                        {
                            bomXML = CommonLibrary.ConfiguratorAndEditor.ConfiguratorUtilities.GetMultiLevelBomXml(bomLIM);
                        }

                        if (runNomenclature)
                        {
                            NomenclatureInfo = oConfig2.NomenclaturePKTestData;
                        }
                    }
                }

                UpdateStateAfterConfigurator(oConfig2, oConfig, false);
            }
            finally
            {
                CleanupIfNeeded(oConfig2, oConfig, cfg_domain);
            }

            return bSuccess;
        }

        public bool NewLineItemMasterFromFrameSize(int windowsetID, GlobalChangeList attributes, ref clsLineItemMaster lim,
                                                ref float frameWidth, ref float frameHeight,
                                                out GlobalChangesResultInfoList GlobalChangeResults,
                                                out string bomXML, ref NomenclaturePKTestResultData NomenclatureInfo,
                                                bool runNomenclature)
        {
            bool bIsNew = false;
            GlobalChangeResults = new GlobalChangesResultInfoList();
            bomXML = null;

            ConfiguratorStruct cs = this.ObtainConfiguratorStruct(oCS, m_bUseLatestPK, lim.ConfiguratorClass);
            AppDomain cfg_domain;
            WeltaRia.IConfigurator oConfig;
            WeltaRia.IConfiguratorNoDomain oConfig2;
            this.RetrieveConfigurator(cs, out oConfig2, out oConfig, out cfg_domain);
            try
            {
                if (oConfig2 != null)
                {
                    this.SetupConfigurator(oConfig2, cs, GetQuoteClientID(), false, false, false, true, lim.UnitConfigLastModified,
                                           lim.BrandID, lim.IsDealerQuoteLine, false, null, lim, runNomenclature, false);

                    bIsNew = oConfig2.NewLineItemMasterFromFrameSize(windowsetID, attributes, ref lim, ref frameWidth, ref frameHeight, out GlobalChangeResults);

                    // The BOM and nomenclature data are collected only for a newly created line
                    // item.
                    if (bIsNew == true)
                    {
                        clsLineItemMaster bomLIM = lim;
                        if (oConfig2.GenerateBOM(ref bomLIM))
                        {
                            bomXML = CommonLibrary.ConfiguratorAndEditor.ConfiguratorUtilities.GetMultiLevelBomXml(bomLIM);
                        }

                        if (runNomenclature)
                        {
                            NomenclatureInfo = oConfig2.NomenclaturePKTestData;
                        }
                    }
                }

                UpdateStateAfterConfigurator(oConfig2, oConfig, false);
            }
            finally
            {
                CleanupIfNeeded(oConfig2, oConfig, cfg_domain);
            }

            return bIsNew;
        }


        public bool NewLineItemMasterFromCustomDimension(int windowsetID, GlobalChangeList attributes, ref clsLineItemMaster lim,
            Dictionary<string, string> customDimensionAndAnswers, out GlobalChangesResultInfoList GlobalChangeResults)
        {
            bool bIsNew = false;
            GlobalChangeResults = new GlobalChangesResultInfoList();

            ConfiguratorStruct cs = this.ObtainConfiguratorStruct(oCS, m_bUseLatestPK, lim.ConfiguratorClass);
            AppDomain cfg_domain;
            WeltaRia.IConfigurator oConfig;
            WeltaRia.IConfiguratorNoDomain oConfig2;
            this.RetrieveConfigurator(cs, out oConfig2, out oConfig, out cfg_domain);
            try
            {
                if (oConfig2 != null)
                {
                    this.SetupConfigurator(oConfig2, cs, GetQuoteClientID(), false, false, false, true, lim.UnitConfigLastModified,
                                           lim.BrandID, lim.IsDealerQuoteLine, false, null, lim, false, false);

                    bIsNew = oConfig2.NewLineItemMasterFromCustomDimension(windowsetID, attributes, ref lim, customDimensionAndAnswers, out GlobalChangeResults);
                }

                UpdateStateAfterConfigurator(oConfig2, oConfig, false);
            }
            finally
            {
                CleanupIfNeeded(oConfig2, oConfig, cfg_domain);
            }

            return bIsNew;
        }

        public IEnumerable<string> GetValidWindowCallSizesForWindowset(int windowsetId,
            FrameMeasurementType measurementType, clsLineItemMaster lim)
        {
            IEnumerable<string> retWCSchoices = null;
            ConfiguratorStruct cs = this.ObtainConfiguratorStruct(oCS, m_bUseLatestPK, lim.ConfiguratorClass);
            AppDomain cfg_domain;
            WeltaRia.IConfigurator oConfig;
            WeltaRia.IConfiguratorNoDomain oConfig2;
            this.RetrieveConfigurator(cs, out oConfig2, out oConfig, out cfg_domain);
            try
            {
                if (oConfig2 != null)
                {
                    this.SetupConfigurator(oConfig2, cs, GetQuoteClientID(), false, false, false, true, lim.UnitConfigLastModified,
                                           lim.BrandID, lim.IsDealerQuoteLine, false, null, lim, false, false);

                    retWCSchoices = oConfig2.GetValidWindowCallSizesForWindowset(windowsetId, measurementType, lim);
                }
            }
            finally
            {
                CleanupIfNeeded(oConfig2, oConfig, cfg_domain);
            }

            return retWCSchoices;
        }

        public clsLineItemMaster GetLineItemMasterFromXML(XElement lineElem, out Dictionary<string, PKConversionErrorLevels> errors, Guid clientID)
        {
            errors = new Dictionary<string, PKConversionErrorLevels>();
            var cs = this.ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);
            AppDomain cfg_domain;
            WeltaRia.IConfigurator oConfig;
            WeltaRia.IConfiguratorNoDomain oConfig2; 
            this.RetrieveConfigurator(cs, out oConfig2, out oConfig, out cfg_domain);

            clsLineItemMaster retLI = new clsLineItemMaster();

            try
            {
                if (oConfig2 != null)
                {
                    // DataAccessMode is copied before SetupConfigurator so the configurator is set
                    // up in the same local or remote mode chosen for this object.
                    oConfig2.DataAccessMode = this.DataAccessMode;
                    
                    this.SetupConfigurator(oConfig2, cs, clientID, false, false, false, false, DateTime.Today,
                                           0, false, false, null);

                    retLI = oConfig2.GetLineItemMasterFromXML(lineElem, out errors);
                }
            }
            finally
            {
                CleanupIfNeeded(oConfig2, oConfig, cfg_domain);
            }
            return retLI;
        }
    }
}
