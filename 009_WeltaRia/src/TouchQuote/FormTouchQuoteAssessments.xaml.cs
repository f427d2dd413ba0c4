/*
 * Hosts the assessments window that moves a user between a project list, project information, a
 * project's quote list and the assessment line grid for one quote. After construction the caller
 * must invoke one of the three Initialize* entry points. Each one records the calling context
 * (test harness, CenterPoint or TouchQuote), the quote and the configurator info, then runs
 * Initialize, which loads the user's title bar color and watermark and applies every style. Views
 * are swapped into brdContentView through SetContentView. ShowAssessmentViewForQuoteAsync
 * validates brands, loads brand product configuration and handles PK updates before it shows the
 * grid. Guids of opened projects and quotes are tracked so that ReleaseCurrentProject can unlock
 * them.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.ExceptionServices;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Threading;
using ZALDETIA.ApplicationObject;
using ZALDETIA.AutoloaderLib;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using WeltaRia.ProgrammingPoints;
using WeltaRia.ThreadManager;
using WeltaRia.CenterpointResources;
using ConfiguratorStruct = ZALDETIA.CommonLibrary.ConfiguratorStruct;
using Form = System.Windows.Forms.Form;
using MessageBoxButtons = System.Windows.Forms.MessageBoxButtons;
using UserControl = System.Windows.Controls.UserControl;

namespace WeltaRia.TouchQuote
{
    using Window = System.Windows.Window;
    /// <summary>
    /// Interaction logic for FormTouchQuoteAssessments.xaml
    /// </summary>
    public partial class FormTouchQuoteAssessments : WPFWindowWrapper, IAssessmentConfiguratorController, ITouchQuoteForWindowHost
    {
        #region Constants
        //The default color scheme, in case a license doesn't have a color scheme customization
        private const string DEFAULT_TITLE_BAR_RGB = "4DBDFB";

        /// <summary>
        /// Static, so every instance of this window reads the same dictionary; Initialize has
        /// EnsureStyleDictionaryBuilt prepare it before any GetStyle lookup uses it.
        /// </summary>
        private static ResourceDictionary FormStyles { get; set; }
        
        #endregion
        
        #region Locals
        //Might become properties
        public ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oCurrentProject = null;
        /// <summary>
        /// Reset to false by ReleaseCurrentProject whenever the current project is released.
        /// </summary>
        public System.Boolean m_IsNewProject = false;
        internal WBCProjectForTQForWindows m_oCurrentProjectListObject = null;
        //the reason why we have m_oCurrentProject and m_oQuote is m_oCurrentProject is the current Project being displayed or viewed and m_oQuote is a "file pointer" to a quote/assessment that exists in the project
        public ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote = null;
        //The base application object, used to access the database and authentication
        public clsApplicationObject AppObject { get; private set; }

        //Keeps track of what projects and quotes we have opened, so we can unlock or delete things
        private List<Guid> m_oCurrentlyOpenProjectsAndQuotes = new List<Guid>();
        /// <summary>
        /// Cleared together with m_oCurrentlyOpenProjectsAndQuotes in ReleaseCurrentProject, so
        /// both lists always describe the same open project.
        /// </summary>
        private List<Guid> m_oNewQuotesInsideThisProject = new List<Guid>();
        private List<UserControl> m_oCurrentlyDisplayingModalUserControls = new List<UserControl>();
        /// <summary>
        /// Set to -1 by the test harness and TouchQuote initializers; only the CenterPoint
        /// initializer takes a caller-supplied value.
        /// </summary>
        private float CustomerDiscount { get; set; }
        
        //
        // Programming Points
        //
        private AProgrammingPoints m_oProgrammingPoints = null;
        public AProgrammingPoints ProgrammingPoints
        {
            get
            {
                return m_oProgrammingPoints;
            }
        }

        //
        // Whether this interface has been read-only.
        // It is only used in the CenterPoint context
        //
        public bool IsReadOnly { get; set; }

        //
        // UI Configuration
        //

        public bool ApplicationIsDisabled
        {
            get
            {
                // Hard-coded, so callers of this property never see the application as disabled.
                return false; 
            }
        }
        
        /// <summary>
        /// The window and door configurator used to build CallConfigurator instances; the
        /// CenterPoint and TouchQuote initializers replace it with the first configurator of type 0
        /// from local data.
        /// </summary>
        public ConfiguratorStruct m_oWindowAndDoorConfiguratorInfo = null;

        /// <summary>
        /// Brands whose IDs are sent to GetAssessmentGridConfiguration; refilled by
        /// InitializeBrandInformationAsync whenever the quote's client differs from
        /// m_gClientIDForBrandInfo.
        /// </summary>
        public List<Brand> m_oNomenclatureBrandInfo = null;

        public TouchQuoteAssessmentsContext ApplicationContext { get; private set; }
        ConfiguratorDataAccessModes m_eDataAccessMode;
        public int m_iCompiledPKDLLType = 0;
        public IntPtr m_iParentWindowHandle = IntPtr.Zero;

        /// <summary>
        /// Cache key for m_oNomenclatureBrandInfo: the client ID whose brands are currently loaded,
        /// so quotes from the same client reuse the list without calling the configurator again.
        /// </summary>
        private Guid m_gClientIDForBrandInfo;

        /// <summary>
        /// Set only by SetContentView when a non-null view is shown; ShowProjectInformationView
        /// copies it into m_ePreviousFormView before switching.
        /// </summary>
        private CurrentFormView m_eCurrentFormView;
        private CurrentFormView m_ePreviousFormView;

        private DispatcherTimer FormSizeTimer;

        //Whether the quote line has been changed
        public bool QuoteIsDirty
        {
            get
            {
                // Delegates to the grid control, so it reflects the grid's state even when another
                // view is displayed.
                return ctlGrid.QuoteIsDirty;
            }
        }
        
        //The results of the dialog, which IAssessmentConfiguratorController needs upon close.
        public bool SaveRequested { get; private set; }
        private Form MyParentForm { get; set; }
        private clsLineItemMaster ConfiguratorReturnedLine { get; set; }
        private Exception ConfiguratorReturnedException { get; set; }
        private bool FormIsLoaded { get; set; }

        //The manager object that handles threads and async communication with the PK and online services
        private ThreadManager.ThreadManager m_oThreadManager;

        //This field is used to return the user to the quoting application the user is returning to.
        //It's only used when the new Quoting List/Assessment Screens is enabled
        public QuotingApplicationUI? NextQuotingAppUI { get; private set; }

        private bool InTouchMode;
        private ImageSource BrandedWatermarkSource;
        private string m_sTitleBarColor;
        /// <summary>
        /// Not read or written anywhere in the code shown here.
        /// </summary>
        private bool HasBeenShown;
        #endregion

        #region Controls
        /// <summary>
        /// Created once in the constructor and reused for every quote;
        /// ShowAssessmentViewForQuoteAsync reinitializes it with InitializeForQuote each time
        /// instead of creating a new grid.
        /// </summary>
        ucTouchQuoteAssessmentGrid ctlGrid = null;
        UserControl ctlProjectList = null;
        UserControl ctlProjectQuotes = null;
        #endregion

        #region UI Properties
        /// <summary>
        /// Applied to grdSlideOut.Width in Initialize only when greater than zero; otherwise the
        /// slide-out keeps the width from its XAML.
        /// </summary>
        public double SlideOutWidthAbsolute
        {
            get
            {
                return (double)GetValue(SlideOutWidthAbsoluteProperty);
            }
            set
            {
                SetValue(SlideOutWidthAbsoluteProperty, value);
            }
        }

        public double SlideOutWidthPercentage
        {
            get
            {
                return (double)GetValue(SlideOutWidthPercentageProperty);
            }
            set
            {
                SetValue(SlideOutWidthPercentageProperty, value);
            }
        }

        /// <summary>
        /// Passed as the icon color to every menu tile that Initialize sets up.
        /// </summary>
        public Color ActiveIconColor
        {
            get
            {
                return (Color)GetValue(ActiveIconColorProperty);
            }
            set
            {
                SetValue(ActiveIconColorProperty, value);
            }
        }

        public Color InactiveIconColor
        {
            get
            {
                return (Color)GetValue(InactiveIconColorProperty);
            }
            set
            {
                SetValue(InactiveIconColorProperty, value);
            }
        }

        public Color ProjectInformationIconColor
        {
            get
            {
                return (Color)GetValue(ProjectInformationIconColorProperty);
            }
            set
            {
                SetValue(ProjectInformationIconColorProperty, value);
            }
        }

        public DateTime ApplicationStartupDate { get; private set; }

        public Stopwatch ApplicationStopwatch { get; private set; }

        public object SpinnerUIProperties
        {
            get
            {
                // Builds a new SpinnerUIProperties from the current dependency property values on
                // each read, so later changes to those properties show up on the next read.
                return new SpinnerUIProperties(OptionSpinnerOptionHeight, OptionSpinnerSelectedFontSize,
                    OptionSpinnerFontSizeDecreaseMultiplier, OptionSpinnerEdgeTextColor,
                    OptionSpinnerUITimerMilliseconds, OptionSpinnerWaitUpdateValueFromUIMilliseconds,
                    OptionSpinnerOffsetShiftFactor, OptionSpinnerHorizontalPadding, OptionSpinnerHorizontalMargin);
            }
        }

        public int OptionSpinnerUITimerMilliseconds
        {
            get
            {
                return (int)GetValue(OptionSpinnerUITimerMillisecondsProperty);
            }
            set
            {
                SetValue(OptionSpinnerUITimerMillisecondsProperty, value);
            }
        }

        public int OptionSpinnerWaitUpdateValueFromUIMilliseconds
        {
            get
            {
                return (int)GetValue(OptionSpinnerWaitUpdateValueFromUIMillisecondsProperty);
            }
            set
            {
                SetValue(OptionSpinnerWaitUpdateValueFromUIMillisecondsProperty, value);
            }
        }

        public double OptionSpinnerOffsetShiftFactor
        {
            get
            {
                return (double)GetValue(OptionSpinnerOffsetShiftFactorProperty);
            }
            set
            {
                SetValue(OptionSpinnerOffsetShiftFactorProperty, value);
            }
        }

        public double OptionSpinnerOptionHeight
        {
            get
            {
                return (double)GetValue(OptionSpinnerOptionHeightProperty);
            }
            set
            {
                SetValue(OptionSpinnerOptionHeightProperty, value);
            }
        }

        public double OptionSpinnerHorizontalPadding
        {
            get
            {
                return (double)GetValue(OptionSpinnerHorizontalPaddingProperty);
            }
            set
            {
                SetValue(OptionSpinnerHorizontalPaddingProperty, value);
            }
        }

        public double OptionSpinnerHorizontalMargin
        {
            get
            {
                return (double)GetValue(OptionSpinnerHorizontalMarginProperty);
            }
            set
            {
                SetValue(OptionSpinnerHorizontalMarginProperty, value);
            }
        }

        public Color OptionSpinnerEdgeTextColor
        {
            get
            {
                return (Color)GetValue(OptionSpinnerEdgeTextColorProperty);
            }
            set
            {
                SetValue(OptionSpinnerEdgeTextColorProperty, value);
            }
        }

        public double OptionSpinnerSelectedFontSize
        {
            get
            {
                return (double)GetValue(OptionSpinnerSelectedFontSizeProperty);
            }
            set
            {
                SetValue(OptionSpinnerSelectedFontSizeProperty, value);
            }
        }

        public double OptionSpinnerFontSizeDecreaseMultiplier
        {
            get
            {
                return (double)GetValue(OptionSpinnerFontSizeDecreaseMultiplierProperty);
            }
            set
            {
                SetValue(OptionSpinnerFontSizeDecreaseMultiplierProperty, value);
            }
        }
        #endregion

        #region Construction
        public FormTouchQuoteAssessments()
        {
            // InitializeComponent runs again in each Initialize* method, so those methods must
            // follow this constructor on the same instance.
            InitializeComponent();

            ApplicationStartupDate = DateTime.Now;
            // Started here so elapsed time is measured from construction, alongside
            // ApplicationStartupDate.
            ApplicationStopwatch = new Stopwatch();
            ApplicationStopwatch.Start();

            // The result is passed to the grid and scroll viewer here and to project information
            // views later, so touch behavior is fixed for the lifetime of the window.
            InTouchMode = UIHelper.IsTouchEnabledMachine();

            //The user control had to be created (and will be recreated) after this constructor returns.
            //But the XAML will will in some things that require an instance on load.
            grdSlideOut.Children.Remove(spProjectInfo);
            // A WPF element can have only one logical parent, so spProjectInfo must be removed
            // from grdSlideOut before it can become the scroll viewer's content.
            scrollProjectInfo.SetScrollViewerContent(spProjectInfo);

            // Grid row actions are routed back to this window's EditRow, EditMullRow and
            // EditRowConfiguration handlers.
            ctlGrid = new ucTouchQuoteAssessmentGrid(InTouchMode);
            ctlGrid.OnInitiateEditAssessment += EditRow;
            ctlGrid.OnInitiateEditMullAssessment += EditMullRow;
            ctlGrid.OnInitiateEditConfiguration += EditRowConfiguration;
            // Created empty here so InitializeForPKTestHarness can Add its brand directly to it.
            m_oNomenclatureBrandInfo = new List<Brand>();
        }
        #endregion

        #region Initialization
        /// <summary>
        /// Entry point for the configurator test harness: the caller supplies the quote,
        /// configurator and single brand, and this method skips the configurator lookup the other
        /// entry points perform.
        /// </summary>
        public void InitializeForPKTestHarness(
            clsApplicationObject AppObject,
            clsQuotation Quote,
            AProgrammingPoints ProgrammingPoints,
            ZALDETIA.CommonLibrary.ConfiguratorStruct ConfiguratorInfo,
            Brand BrandInfo,
            ConfiguratorDataAccessModes DataAccessMode,
            int CompiledPKDLLType,
            Form MyParentForm, 
            IntPtr ParentWindowHandle)
        {
            InitializeComponent();

            this.AppObject = AppObject;
            m_oQuote = Quote;
            this.CustomerDiscount = -1;
            m_oProgrammingPoints = ProgrammingPoints;
            ApplicationContext = TouchQuoteAssessmentsContext.ConfiguratorTestHarness;

            this.m_oWindowAndDoorConfiguratorInfo = ConfiguratorInfo;
            // Writes assembly, class and PK DLL type into the ConfiguratorInfo object the caller
            // passed in, since the field holds that same reference.
            this.m_oWindowAndDoorConfiguratorInfo.AssemblyName = "Configurator.dll";
            this.m_oWindowAndDoorConfiguratorInfo.ClassName = "WeltaRia.WindowAndDoorConfigurator";
            this.m_oWindowAndDoorConfiguratorInfo.CompiledPKDLLType = CompiledPKDLLType;

            // InitializeBrandInformationAsync never reloads brands in the test harness context, so
            // this one brand is the whole list used for grid configuration.
            m_oNomenclatureBrandInfo.Add(BrandInfo);

            m_eDataAccessMode = DataAccessMode;
            m_iCompiledPKDLLType = CompiledPKDLLType;
            m_iParentWindowHandle = ParentWindowHandle;

            this.MyParentForm = MyParentForm;

            Initialize();
            // Runs after Initialize so the save button stays collapsed whatever styling Initialize
            // applies to it.
            btnBottomSave.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// Entry point when hosted from CenterPoint: it keeps the caller's quote, read-only flag
        /// and customer discount, then swaps in the local sizing configurator.
        /// </summary>
        public void InitializeForCenterPoint(
            clsApplicationObject AppObject,
            clsQuotation Quote, 
            AProgrammingPoints ProgrammingPoints,
            ZALDETIA.CommonLibrary.ConfiguratorStruct ConfiguratorInfo,
            Form MyParentForm,
            IntPtr ParentWindowHandle,
            bool IsReadOnly,
            float CustomerDiscount)
        {
            InitializeComponent();

            this.AppObject = AppObject;
            m_oQuote = Quote;
            this.CustomerDiscount = CustomerDiscount;
            m_oProgrammingPoints = ProgrammingPoints;
            ApplicationContext = TouchQuoteAssessmentsContext.CenterPoint;

            // Stored first as a fallback; the loop below overwrites it if a type 0 configurator
            // exists, so the exception below fires only when both are null.
            m_oWindowAndDoorConfiguratorInfo = ConfiguratorInfo;
            m_iParentWindowHandle = ParentWindowHandle;

            this.MyParentForm = MyParentForm;

            this.IsReadOnly = IsReadOnly;

            List<ConfiguratorStruct> oBrandList;
            ConfiguratorStruct oConfigStruct;

            // For CenterpointUI, we only want the sizing configurator.  So we're just going to delve in and grab
            // it

            m_oNomenclatureBrandInfo = new List<Brand> ();

            // Takes the first configurator whose ConfiguratorType is 0; any later type 0 entries
            // are ignored because of the break.
            oBrandList = AppObject.LocalDataAccess.GetAllConfigurators(true, false);
            for (int i = 0; i < oBrandList.Count; i++)
            {
                oConfigStruct = oBrandList[i];

                if (oConfigStruct.ConfiguratorType == 0)
                {
                    this.m_oWindowAndDoorConfiguratorInfo = oConfigStruct;
                    break;
                }
            }

            if (this.m_oWindowAndDoorConfiguratorInfo == null)
            {
                throw new ApplicationException(CenterpointResources.Strings.TouchQuoteMissingPKExceptionMessage);
            }

            // Runs only after a configurator has been resolved, because Initialize and later brand
            // loading depend on it.
            Initialize();
        }

        /// <summary>
        /// Entry point for standalone TouchQuote: no quote, parent form or window handle is
        /// supplied, and editing is always allowed.
        /// </summary>
        public void InitializeForTouchQuote(
            clsApplicationObject AppObject,
            AProgrammingPoints ProgrammingPoints)
        {
            InitializeComponent();

            this.AppObject = AppObject;
            m_oQuote = null;
            CustomerDiscount = -1;
            m_oProgrammingPoints = ProgrammingPoints;
            ApplicationContext = TouchQuoteAssessmentsContext.TouchQuote;
            m_iParentWindowHandle = IntPtr.Zero;
            MyParentForm = null;

            IsReadOnly = false;

            List<ConfiguratorStruct> oBrandList;
            ConfiguratorStruct oConfigStruct;

            // For TouchQuote, we only want the sizing configurator.  So we're just going to delve in and grab
            // it

            oBrandList = AppObject.LocalDataAccess.GetAllConfigurators(true, false);
            // Unlike the CenterPoint path, no caller-supplied configurator is stored first. If no
            // type 0 configurator is found, the field keeps whatever it held before, which is null
            // on a freshly constructed window, and the check below throws.
            for (int i = 0; i < oBrandList.Count; i++)
            {
                oConfigStruct = oBrandList[i];

                if (oConfigStruct.ConfiguratorType == 0)
                {
                    this.m_oWindowAndDoorConfiguratorInfo = oConfigStruct;
                    break;
                }
            }

            if (this.m_oWindowAndDoorConfiguratorInfo == null)
            {
                throw new ApplicationException(CenterpointResources.Strings.TouchQuoteMissingPKExceptionMessage);
            }

            Initialize();
        }

        /// <summary>
        /// Returns the assessment grid configuration for the quote's brands, or null after telling
        /// the user that no products are available. The brand list is rebuilt only when the quote
        /// belongs to a different client than the cached one. For example, two quotes from the same
        /// client in a row reuse the list, and a quote from another client triggers GetBrands
        /// again.
        /// </summary>
        private async Task<List<AssessmentTQGridConfiguration>> InitializeBrandInformationAsync(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
        {
            //The test harness supplies its own brand
            if (ApplicationContext != TouchQuoteAssessmentsContext.ConfiguratorTestHarness)
            {
                //Same client, so reused the cached information
                if (m_oNomenclatureBrandInfo == null || quote.ClientID != m_gClientIDForBrandInfo)
                {
                    BrandList oConfiguratorBrandList = new BrandList();

                    // A separate CallConfigurator is built with the brands pop-up and sizing web
                    // context only to fetch brands; the grid configuration below comes from
                    // GetCallConfigurator.
                    CallConfigurator oSizingPackageCaller = new CallConfigurator(m_oWindowAndDoorConfiguratorInfo, AppObject, ProgrammingPoints, quote, null);
                    oSizingPackageCaller.WebContext = WebConfiguratorContext.BrandsPopUpAndSizing;

                    oConfiguratorBrandList = oSizingPackageCaller.GetBrands(oConfiguratorBrandList, false, true);
                    // Cleared only after GetBrands returns, so if GetBrands throws, the previous
                    // client's brands stay in place along with the old cache key.
                    m_oNomenclatureBrandInfo.Clear();

                    // With real catalogs every brand that does not define nomenclature is kept;
                    // otherwise only the first brand that does define nomenclature is kept, which
                    // gives at most one brand.
                    if (AppObject.AppConfig.TouchQuoteUsesRealCatalogs)
                    {
                        foreach (Brand oBrand in oConfiguratorBrandList)
                        {
                            if (!oBrand.DefinesNomenclature)
                            {
                                m_oNomenclatureBrandInfo.Add(oBrand);
                            }
                        }
                    }
                    else
                    {
                        //We defaults to these, because it's better than getting nothing back
                        foreach (Brand oBrand in oConfiguratorBrandList)
                        {
                            if (oBrand.DefinesNomenclature)
                            {
                                m_oNomenclatureBrandInfo.Add(oBrand);
                                break;
                            }
                        }
                    }

                    // Updated only after the list is rebuilt, so a failure before this point
                    // forces a reload on the next call.
                    m_gClientIDForBrandInfo = quote.ClientID;
                }
            }
            
            //This is no per quote or client, different brand lists are involved
            List<AssessmentTQGridConfiguration> oTQProducts = null;
            // With an empty brand list no configurator call is made, and oTQProducts stays null
            // and falls into the no-products branch.
            if (m_oNomenclatureBrandInfo.Count > 0)
            {
                oTQProducts = GetCallConfigurator(GetWindowHandle().Handle, quote)
                    .GetAssessmentGridConfiguration(m_oNomenclatureBrandInfo.Select(x => x.BrandID).ToList());
            }

            //If there are no products here, show  that
            if (oTQProducts == null || oTQProducts.Count == 0 || oTQProducts.Select(x => x.Products).ToList().Count == 0)
            {
                await ShowMessageBoxAsync(CenterpointResources.Strings.NoAvailableProductsForAssessments, MessageBoxButtons.OK);
                // TouchQuote keeps its window open after this message; the other contexts go
                // through RunPostUploadFinishLogic before null is returned.
                if (ApplicationContext != TouchQuoteAssessmentsContext.TouchQuote)
                {
                    RunPostUploadFinishLogic(false, true);
                }
                return null;
            }

            return oTQProducts;
        }

        /// <summary>
        /// Loads the per-user UI settings and applies all window, header, slide-out and menu
        /// styles; it needs AppObject and ApplicationContext to be set, which every Initialize*
        /// entry point does first.
        /// </summary>
        private void Initialize()
        {
            string sSettingsPath = AppObject.AppConfig.DebugAppPath;

            //Try to load the configuration we need
            string sUnusedText = null;
            // The UI configuration call returns text and data values that this window does not
            // use.
            byte[] aUnusedData = null;
            byte[] brandWatermark = null;
            AppObject.LocalDataAccess.LoadTouchQuoteUIConfiguration(
                AppObject.User.UserID,
                out m_sTitleBarColor,
                out sUnusedText,
                out aUnusedData,
                out brandWatermark);

            if (m_sTitleBarColor == null)
            {
                // Falls back to the default color when the user has no stored title bar color, so
                // EnsureStyleDictionaryBuilt always gets a value.
                m_sTitleBarColor = DEFAULT_TITLE_BAR_RGB;
            }

            if (brandWatermark != null)
            {
                // Any failure to decode the stored watermark bytes is swallowed, and
                // BrandedWatermarkSource keeps its previous value, null on first load.
                try
                {
                    MemoryStream oMs = new MemoryStream(brandWatermark);
                    oMs.Position = 0;
                    BitmapImage oBi = new BitmapImage();
                    oBi.BeginInit();
                    oBi.StreamSource = oMs;
                    oBi.EndInit();
                    // Freezing makes the image read-only and usable from threads other than the
                    // one that created it.
                    oBi.Freeze();
                    BrandedWatermarkSource = oBi;
                }
                catch
                {

                }
            }

            // The main menu button starts visible only in the TouchQuote context; SetContentView
            // recalculates its visibility on each later view change.
            SetHeaderButtonsVisibility(ApplicationContext == TouchQuoteAssessmentsContext.TouchQuote);

            ctlGrid.HostForm = this;
            ctlGrid.ProgrammingPoints = m_oProgrammingPoints;
            ctlGrid.dpBottomRightButtons = dpBottomRightButtons;
            ctlGrid.btnBottomCancel = btnBottomCancel;
            
            // The style dictionary has to exist before the GetStyle calls below, which all read
            // FormStyles.
            EnsureStyleDictionaryBuilt(sSettingsPath, m_sTitleBarColor);
            Style = UIHelper.GetStyle(StyleTarget.Window, "AssessmentsMain", FormStyles);

            if (SlideOutWidthAbsolute > 0)
            {
                grdSlideOut.Width = SlideOutWidthAbsolute;
            }

            //Topmost bar with the user's company color
            rectTopLine.Style = UIHelper.GetStyle(StyleTarget.Rectangle, "FormHeader", FormStyles);
            btnMainMenu.Style = UIHelper.GetStyle(StyleTarget.Button, "FormMenus", FormStyles);
            tbQuoteName.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "QuoteName", FormStyles);
            rowFormHeader.Style = UIHelper.GetStyle(StyleTarget.RowDefinition, "FormHeader", FormStyles);
            
            //Bottom of window homes
            btnBottomFinish.Style = UIHelper.GetStyle(StyleTarget.Button, "Checkmark", FormStyles);
            btnBottomNew.Style = UIHelper.GetStyle(StyleTarget.Button, "Add", FormStyles);
            btnBottomSave.Style = UIHelper.GetStyle(StyleTarget.Button, "Save", FormStyles);
            
            //Slide out info
            scrollProjectInfo.Initialize(UIHelper.GetStyle(StyleTarget.Window, "TouchScrollViewerInlineSlideOut", FormStyles),
                InTouchMode);

            //Fixed options
            spFixedOptions.Style = UIHelper.GetStyle(StyleTarget.StackPanel, "FixedSlideOutOptions", FormStyles);
            brdFixedOptions.Style = UIHelper.GetStyle(StyleTarget.Border, "FixedSlideOutOptions", FormStyles);

            //No project information
            grdSlideOut.Style = UIHelper.GetStyle(StyleTarget.Grid, "SlideOut", FormStyles);
            brdSlideOutNoContent.Style = UIHelper.GetStyle(StyleTarget.Border, "SlideOutNoContent", FormStyles);

            //Application info
            spApplicationName.Style = UIHelper.GetStyle(StyleTarget.StackPanel, "SlideOutApplicationName", FormStyles);
            imgApplicationName.Style = UIHelper.GetStyle(StyleTarget.Image, "SlideOutApplicationName", FormStyles);
            tbApplicationName.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "SlideOutApplicationName", FormStyles);
            brdApplicationName.Style = UIHelper.GetStyle(StyleTarget.Border, "SlideOutApplicationName", FormStyles);

            // Passes the watermark, which may still be null, to the grid's background image.
            ctlGrid.imgDataGridBackground.BrandedSource = BrandedWatermarkSource;
            ctlGrid.SetStyles(FormStyles);

            //Menu visibilty
            mnuRunCenterpoint.Visibility = AppObject.User.ValidateSecurity(
                "UseTouchQuoteForWindowsAndCenterpointApplications") ? Visibility.Visible : Visibility.Collapsed;

            //Menu Text
            ProcessMenuTileButton(mnuLinePricing, CenterpointResources.Strings.TouchQuoteSlideOutLinePrices,
                null, "LinePrices", 1, ActiveIconColor);
            ProcessMenuTileButton(mnuPresentationMode, CenterpointResources.Strings.TouchQuoteSlideOutPresentationMode,
                null, "PresentationMode", 1, ActiveIconColor);
            ProcessMenuTileButton(mnuQuickLinks, CenterpointResources.Strings.TouchQuoteSlideOutQuickLinks,
                null, "QuickLinks", 1, ActiveIconColor);
            // The CenterPoint tile is labelled with the configured application name and passes
            // null where the other tiles pass an icon key.
            ProcessMenuTileButton(mnuRunCenterpoint, AppObject.AppConfig.ApplicationName,
                null, null, 1, ActiveIconColor);
            ProcessMenuTileButton(mnuHelp, CenterpointResources.Strings.TouchQuoteSlideOutHelp,
                null, "Help", 1, ActiveIconColor);
            ProcessMenuTileButton(mnuLogout, CenterpointResources.Strings.TouchQuoteSlideOutLogout,
                null, "Logout", 1, ActiveIconColor);
        }
        #endregion

        #region Initialization functions
        /// <summary>
        /// Unlocks every project and quote opened in this session and forgets them. If nothing is
        /// tracked it only resets m_IsNewProject. It needs m_oThreadManager to be set whenever any
        /// ids are tracked.
        /// </summary>
        private void ReleaseCurrentProject()
        {
            m_IsNewProject = false;
            if (m_oCurrentlyOpenProjectsAndQuotes.Count > 0)
            {
                // The manufacturer check comes before the unlock, so for manufacturers the ids
                // stay tracked and locked when the exception is thrown.
                if (AppObject.User.Manufacturer)
                {
                    //Manufacturers should not be able to save or open quotes
                    throw new InvalidOperationException();
                }
                AppObject.LocalDataAccess.UnlockQuotes(m_oCurrentlyOpenProjectsAndQuotes, AppObject.LocalDataAccess.UserID);
                m_oCurrentlyOpenProjectsAndQuotes.Clear();
                m_oNewQuotesInsideThisProject.Clear();
                m_oThreadManager.ClearQuoteLists();
            }
        }

        private void SetHeaderButtonsVisibility(bool Visible)
        {
            Visibility oMainMenuVisibility = Visible ? Visibility.Visible : Visibility.Collapsed;
            btnMainMenu.Visibility = oMainMenuVisibility;
        }

        /// <summary>
        /// Replaces the displayed view. Passing null marks the current view as no longer displaying
        /// and empties the border. Passing a view requires a non-null ViewType, since casting a
        /// null nullable enum throws InvalidOperationException.
        /// </summary>
        private void SetContentView(ITouchQuoteForWindowsViewControl ViewControl, CurrentFormView? ViewType)
        {
            if (ViewControl == null)
            {
                if (brdContentView.Child is ITouchQuoteForWindowsViewControl curViewControl)
                {
                    curViewControl.IsDisplaying = false;
                }
            }
            else
            {
                // Casting the nullable to CurrentFormView throws when ViewType is null, so callers
                // that pass a view must also pass its type.
                CurrentFormView ViewTypeValue = (CurrentFormView)ViewType;

                ViewControl.IsDisplaying = true;

                // Header visibility is recomputed for every new view, so a modal view in
                // TouchQuote hides the main menu button and a non-modal one shows it again.
                SetHeaderButtonsVisibility(ShowUpperLeftButton(ViewControl, ViewTypeValue));
                m_eCurrentFormView = ViewTypeValue;
            }

            // The cast assumes every view control passed here is a UIElement; any other type
            // throws InvalidCastException.
            brdContentView.Child = (UIElement)ViewControl;
        }

        /// <summary>
        /// Decides whether the main menu button is shown: never outside TouchQuote, always for the
        /// presentations view, and otherwise only when the view is not modal.
        /// </summary>
        private bool ShowUpperLeftButton(ITouchQuoteForWindowsViewControl ViewControl, CurrentFormView ViewType)
        {
            //There was a weird post-save state where the project list was showing and 
            //we we were at the Assessments + TouchQuote context. But now that it's 
            //possible to do things like create a TouchQuote project as a Dealer,
            //both contexts could be hiding this with this code, just because
            //of the initial state. And showing the button doesn't casue problems
            //because of the state validation we're doing for initial entry states.
            if (ApplicationContext != TouchQuoteAssessmentsContext.TouchQuote)
            {
                return false;
            }
            else if (ViewType == CurrentFormView.Presentations)
            {
                return true;
            }

            return !ViewControl.IsModal;
        }
        #endregion

        #region Helper Functions
        //Used when loading or creating a project
        private void ShowProjectListView()
        {
            ResetOnViewChange();

            //Clear out the view data
            m_oCurrentProject = null;
            // Both current project references are cleared so that no later view reads a project
            // from before the list was shown.
            m_oCurrentProjectListObject = null;

            SetContentView((ITouchQuoteForWindowsViewControl)ctlProjectList, CurrentFormView.ProjectList);
            UpdateFloatingButtons();
        }

        private void ShowProjectInformationView(bool ForNewProject)
        {
            ResetOnViewChange();

            // Recorded before SetContentView changes m_eCurrentFormView, so the view the user came
            // from is kept.
            m_ePreviousFormView = m_eCurrentFormView;

            // A new project has no name yet, so the header shows a fixed resource string and the
            // information control gets a null project.
            tbQuoteName.Text = ForNewProject ? CenterpointResources.Strings.TQ4WinNewProjectHeader : m_oCurrentProject.ProjectName;

            SetContentView(new ucTouchQuoteAssessmentProjectInformation(FormStyles,
                ForNewProject ? null : m_oCurrentProject,
                AppObject,
                this,
                InTouchMode), CurrentFormView.ProjectInformation);
            UpdateFloatingButtons();
        }

        private void ShowQuoteListViewForCurrentProject()
        {
            ResetOnViewChange();

            // Points m_oQuote at the project itself, because the quote list control reads the
            // current project through it.
            m_oQuote = m_oCurrentProject; // m_oCurrentProject required by ucTouchQuoteProjectQuotes

            SetContentView((ITouchQuoteForWindowsViewControl)ctlProjectQuotes, CurrentFormView.QuoteList);
            UpdateFloatingButtons();
        }

        /// <summary>
        /// Loads a quote into the assessment grid and returns false when any step stops it. The
        /// checks run in order: a null quote, brand validation in TouchQuote only, brand product
        /// configuration, then PK updates. Because ResetOnViewChange and the view swap come after
        /// every check, a failed load leaves the current view unchanged.
        /// </summary>
        private async Task<bool> ShowAssessmentViewForQuoteAsync(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
        {
            if (quote == null)
            {
                await ShowMessageBoxAsync(CenterpointResources.Strings.FailedToLoadQuote, MessageBoxButtons.OK);
                return false;
            }

            if (ApplicationContext == TouchQuoteAssessmentsContext.TouchQuote)
            {
                if (!await ValidateAllowableBrandsAsync(quote))
                {
                    return false;
                }
            }

            var brandToPk = await InitializeBrandInformationAsync(quote);
            if (brandToPk == null)
            {
                return false;
            }

            bool needsClosingUpdate = false;
            // TouchQuote always asks for a PK update; the other contexts ask only when the quote
            // reports that it needs one.
            if (ApplicationContext == TouchQuoteAssessmentsContext.TouchQuote || quote.NeedsTouchQuotePKUpdates())
            {
                // A null result means no update took place and loading continues normally. True
                // continues with needsClosingUpdate set, which is passed to the grid. False aborts
                // the load.
                var updatePkResult = HandleUpdatePK(quote);
                if (updatePkResult != null)
                {
                    if (updatePkResult.Value)
                    {
                        needsClosingUpdate = true;
                    }
                    else
                    {
                        return false;
                    }
                }
            }

            ResetOnViewChange();

            m_oQuote = quote;
            // The same grid instance is reinitialized for each quote, together with the brand
            // product configuration, the closing-update flag and whether prices are hidden.
            ctlGrid.InitializeForQuote(quote, brandToPk, needsClosingUpdate, ShouldHidePriceInGrid());
            
            tbQuoteName.Text = quote.QuotationName;

            SetContentView(ctlGrid, CurrentFormView.AssessmentLineGrid);

            UpdateFloatingButtons();

            return true;
        }
        #endregion
    }
}
