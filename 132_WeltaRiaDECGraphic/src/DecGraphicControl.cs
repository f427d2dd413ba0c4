/*
 * Holds the settings that a DEC graphic session hands to its controls, and a parameter object for
 * a configurator started from combined product selection and DEC validation.
 * DecGraphicConfiguration is a plain holder: its constructor copies the arguments, takes data
 * access and app config from the window group, and leaves every property free to be reassigned on
 * its own afterwards. CombinedProductSelectionAndDECConfiguration forwards nearly all of its
 * arguments to ConfigurationSessionParameters and keeps the form icon, title and parent window
 * handle itself. It also exposes two lookups through the main data access and relays the DXF
 * generation hooks to the programming points.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

using ZALDETIA.ApplicationObject;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using WeltaRia.BusinessLogic;
using WeltaRia.DECGraphic.DecGraphicResources;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Read by the controls in this project. CustomerPriceControl uses WindowGroup, AppConfig,
    /// ApplicationObject, ProgrammingPoints and NoClientStockUnits for pricing, and
    /// DescriptionControl uses WindowGroup for descriptions.
    /// </summary>
    public class DecGraphicConfiguration
    {
        #region Local Variables

        /// <summary>
        /// Taken from the window group at construction. It does not follow WindowGroup if that
        /// property is reassigned later.
        /// </summary>
        private IAppDataAccess m_oIDA;
        private AWindowGroup m_oWG;
        private bool m_bAddingStandard;
        private Icon m_oAppIcon;
        private bool m_bDebug;
        /// <summary>
        /// Also taken from the window group at construction, and likewise does not follow a later
        /// reassignment of WindowGroup.
        /// </summary>
        private ParadigmPlusAppConfig m_oAppConfig;
        private bool m_bAddingWindowsetStandard;
        private clsUser m_oUser;
        private ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus m_eStatus;
        private int m_iPKVersion;
        private bool m_bReadOnly;
        private int m_iTokenID;
        private bool m_bEdit;
        private bool m_bDisableAddDel;

        #endregion

        #region Constructor

        /// <summary>
        /// oWG must not be null, because its DataAccess and ParadigmPlusAppConfig are read here.
        /// DataAccess is cast to IAppDataAccess, which throws InvalidCastException if the object
        /// does not implement it. The other arguments are stored exactly as given.
        /// </summary>
        public DecGraphicConfiguration(
            AWindowGroup oWG,
            bool bAddingStandard,
            NumericDisplayParameters NumericDisplayParameters,
            Icon AppIcon,
            bool debug,
            bool AddingWindowsetStandard,
            clsUser user,
            SpecialOrderStatus status,
            int PKVersion,
            bool ReadOnly,
            int TokenID,
            bool Edit,
            bool DisableAddDel,
            bool preLoad,
            clsApplicationObject appObject,
            WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints,
            bool noClientStockUnits,
            ZALDETIA.CommonLibrary.PerformanceData.ConfigurationSessionPerformanceInfo configurationSessionPerformanceInfo)
        {
            this.m_oIDA = (IAppDataAccess)oWG.DataAccess;
            this.m_oWG = oWG;
            this.m_bAddingStandard = bAddingStandard;
            this.NumericDisplayParameters = NumericDisplayParameters;
            this.m_oAppIcon = AppIcon;
            this.m_bDebug = debug;
            this.m_oAppConfig = oWG.ParadigmPlusAppConfig;
            this.m_bAddingWindowsetStandard = AddingWindowsetStandard;
            this.m_oUser = user;
            this.m_eStatus = status;
            this.m_iPKVersion = PKVersion;
            this.m_bReadOnly = ReadOnly;
            this.m_iTokenID = TokenID;
            this.m_bEdit = Edit;
            this.m_bDisableAddDel = DisableAddDel;
            this.PreLoad = preLoad;
            this.ApplicationObject = appObject;
            this.ProgrammingPoints = programmingPoints;
            this.NoClientStockUnits = noClientStockUnits;
            this.ConfigurationSessionPerformanceInfo = configurationSessionPerformanceInfo;
        }

        #endregion

        #region Properties

        public bool PreLoad { get; set; }

        /// <summary>
        /// Setting this does not change WindowGroup, and setting WindowGroup does not change this.
        /// The two are only sure to match right after construction.
        /// </summary>
        public IAppDataAccess DataAccess
        {
            get { return this.m_oIDA; }
            set { this.m_oIDA = value; }
        }

        public AWindowGroup WindowGroup
        {
            get { return this.m_oWG; }
            set { this.m_oWG = value; }
        }

        public bool AddingStandard
        {
            get { return this.m_bAddingStandard; }
            set { this.m_bAddingStandard = value; }
        }

        public NumericDisplayParameters NumericDisplayParameters { get; set; }

        public Icon AppIcon
        {
            get { return this.m_oAppIcon; }
            set { this.m_oAppIcon = value; }
        }

        public bool Debug
        {
            get { return this.m_bDebug; }
            set { this.m_bDebug = value; }
        }

        /// <summary>
        /// Supplies ShowPromotionalCustomerPricing and InvalidCustomerPriceMessage to
        /// CustomerPriceControl.
        /// </summary>
        public ParadigmPlusAppConfig AppConfig
        {
            get { return this.m_oAppConfig; }
            set { this.m_oAppConfig = value; }
        }

        public bool AddingWindowsetStandard
        {
            get { return this.m_bAddingWindowsetStandard; }
            set { this.m_bAddingWindowsetStandard = value; }
        }

        public clsUser User
        {
            get { return this.m_oUser; }
            set { this.m_oUser = value; }
        }

        public SpecialOrderStatus Status
        {
            get { return this.m_eStatus; }
            set { this.m_eStatus = value; }
        }

        public int PKVersion
        {
            get { return this.m_iPKVersion; }
            set { this.m_iPKVersion = value; }
        }

        public bool ReadOnly
        {
            get { return this.m_bReadOnly; }
            set { this.m_bReadOnly = value; }
        }

        public int TokenID
        {
            get { return this.m_iTokenID; }
            set { this.m_iTokenID = value; }
        }

        public bool Edit
        {
            get { return this.m_bEdit; }
            set { this.m_bEdit = value; }
        }

        public bool DisableAddDel
        {
            get { return this.m_bDisableAddDel; }
            set { this.m_bDisableAddDel = value; }
        }

        /// <summary>
        /// Passed straight to the customer pricing call in CustomerPriceControl, as are
        /// ProgrammingPoints and NoClientStockUnits below.
        /// </summary>
        public ZALDETIA.ApplicationObject.clsApplicationObject ApplicationObject { get; set; }

        public WeltaRia.ProgrammingPoints.AProgrammingPoints ProgrammingPoints { get; set; }
        public bool NoClientStockUnits { get; set; }

        public ZALDETIA.CommonLibrary.PerformanceData.ConfigurationSessionPerformanceInfo ConfigurationSessionPerformanceInfo { get; set; }

        #endregion
    }

    /// <summary>
    /// Parameter to a Configurator launched from Combined EVP and DEC validation.
    /// </summary>
    public class CombinedProductSelectionAndDECConfiguration : WeltaRia.BusinessLogic.ConfigurationSessionParameters
    {
        #region Constructor

        /// <summary>
        /// Arguments go to the base constructor in the same order, except that FormIcon, FormTitle
        /// and ParentWindowHandle are left out and stored on this class. The four trailing base
        /// arguments are fixed to false, null, null and false.
        /// </summary>
        public CombinedProductSelectionAndDECConfiguration(
            clsLineItemMaster BaseLIM,                                           //LIM of the original quote line to use as the base configuration
            clsLineItemMaster EditedLIM,                                               //Configuration parameters when editing an existing quote line
            ConfiguratorAppObject ConfiguratorAppObject,
            clsQuotation Quote,                                    //Quotation configuration
            bool AllowMultiselect,                                  //Whether or not the user may select multiple windows in the configurator
            bool ScreensRequired,                                    //Whether or not screens are being added
            IAppDataAccess MainDataAccess,                                //Main app data access engine
            MultiBrandDataAccess AllDataAccess,                    //Data accesses of all brands
            string Token,                                       //Security token
            System.Drawing.Icon FormIcon,                       //App icon
            string FormTitle,                                   //Form title
            ManufacturerMeasurementTypes DisplayMeasurementType,                 //Unit of measure to display
            float FractionTolerance,                           //Fraction tolerance
            bool KeepOverrideDealerPricing,                    //Whether "Override Dealer Price" checkbox should be maintain its state
            bool KeepOverrideCustomerPricing,
            ConfiguratorVersionInfo versionInfo,                 //Parameter object containing the server time offset and EVP version information
            bool IsDealerQuoteLine,                              //This is true if we are configuring a quote line that was added by a dealer
            int NextMinorLineNumber,                            //Line number of the next Minor Line
            bool NoClientStockUnits, //Indicator to specify if the Records/Window Options tab should not perform client stock unit calculations
            bool AddingStandard,                //Specifies whether we are a mull/window standard.
            bool AddingWindowSetStandard,
            bool ReadOnly,
            ZALDETIA.ApplicationObject.clsApplicationObject CenterpointApplicationObject,
            WeltaRia.ProgrammingPoints.AProgrammingPoints ProgrammingPoints,
            PreferenceGroupList PreferenceGroupsConfiguration,   //List of global preference groups defined in the programming points
            string PreferenceGroupsConfigurationXML,
            ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration CenterpointAppConfig,
            AWindowGroup WindowGroup,
            ZALDETIA.CommonLibrary.PerformanceData.ConfigurationSessionPerformanceInfo configurationSessionPerformanceInfo,
            IntPtr ParentWindowHandle,
            ZALDETIA.CommonLibrary.ClientInfo oClientInfo,
            bool SpecialOrderUnit,
            TouchQuoteParameters touchQuoteParams,
            UserConfigurationChangeManager userConfigurationChanges,
            ZALDETIA.CommonLibrary.ProdNodeImageOverlayRepository overlayImageRepository)
            : base(BaseLIM,
                EditedLIM,
                ConfiguratorAppObject,
                Quote,
                AllowMultiselect,
                ScreensRequired,
                MainDataAccess,
                AllDataAccess,
                Token,
                DisplayMeasurementType,
                FractionTolerance,
                KeepOverrideDealerPricing,
                KeepOverrideCustomerPricing,
                versionInfo,
                IsDealerQuoteLine,
                NextMinorLineNumber,
                NoClientStockUnits,
                AddingStandard,
                AddingWindowSetStandard,
                ReadOnly,
                CenterpointApplicationObject,
                ProgrammingPoints,
                PreferenceGroupsConfiguration,
                PreferenceGroupsConfigurationXML,
                CenterpointAppConfig,
                WindowGroup,
                configurationSessionPerformanceInfo,
                oClientInfo,
                SpecialOrderUnit,
                touchQuoteParams,
                userConfigurationChanges,
                overlayImageRepository,
                false, null, null, false)
        {
            // Set after the base constructor has run, so base code cannot see these three values
            // while it is constructing.
            this.FormIcon = FormIcon;
            this.FormTitle = FormTitle;
            this.ParentWindowHandle = ParentWindowHandle;
        }

        #endregion

        #region Properties

        public System.Drawing.Icon FormIcon { get; set; }

        public string FormTitle { get; set; }

        /// <summary>
        /// Read from base.MainDataAccess on every access rather than cached, so it reflects
        /// whatever data access is current at the time and throws if MainDataAccess is null.
        /// </summary>
        public ParadigmPerformanceList ParadigmPerformanceList { get { return base.MainDataAccess.ParadigmPerformanceList; } }

        /// <summary>
        /// Read in the same way, through the main data access's app config, on every access.
        /// </summary>
        public ZALDETIA.CommonLibrary.Brands.BrandList Brands { get { return base.MainDataAccess.ParadigmPlusAppConfig.Brands; } }

        public IntPtr ParentWindowHandle { get; set; }

        #endregion

        #region DecGraphicControl_BeforeDXFGeneration
        /// <summary>
        /// Does nothing when no programming points are set, and param is then left unchanged.
        /// Otherwise it wraps param together with the application object, runs the before hook, and
        /// copies SkipStandardDXFGeneration back, so the flag reaches the caller's object even if
        /// the hook swaps in a different DXFInfo.
        /// </summary>
        internal void DrawingRenderControl_BeforeDXFGeneration(DorroTo.RenderControl.DXFGenerationInfo param)
        {
            if (this.ProgrammingPoints != null)
            {
                // CenterpointApplicationObject is the base-class member; the constructor passes
                // its argument of that name to the base.
                WeltaRia.ProgrammingPoints.DXFGenerationParameters dxfGenerationArgs = new WeltaRia.ProgrammingPoints.DXFGenerationParameters(CenterpointApplicationObject);
                dxfGenerationArgs.DXFInfo = param;
                this.ProgrammingPoints.BeforeDXFGeneration(dxfGenerationArgs);
                param.SkipStandardDXFGeneration = dxfGenerationArgs.DXFInfo.SkipStandardDXFGeneration;
            }
        }

        #endregion

        #region DecGraphicControl_AfterDXFGeneration
        /// <summary>
        /// Uses the same wrapping as the before handler but runs the after hook, and the skip flag
        /// is still copied back onto param once the hook returns.
        /// </summary>
        internal void DrawingRenderControl_AfterDXFGeneration(DorroTo.RenderControl.DXFGenerationInfo param)
        {
            if (this.ProgrammingPoints != null)
            {
                WeltaRia.ProgrammingPoints.DXFGenerationParameters dxfGenerationArgs = new WeltaRia.ProgrammingPoints.DXFGenerationParameters(CenterpointApplicationObject);
                dxfGenerationArgs.DXFInfo = param;
                this.ProgrammingPoints.AfterDXFGeneration(dxfGenerationArgs);
                param.SkipStandardDXFGeneration = dxfGenerationArgs.DXFInfo.SkipStandardDXFGeneration;
            }
        }
        #endregion
    }
}
