/*
 * Keeps a field for each named visual element of the control, plus an InitializeComponent that
 * creates each element, gives it a Name equal to its field name and subscribes the event handlers
 * defined in the other parts of this partial class. The method only constructs, names and wires
 * elements. It sets no nesting, content or sizes. Every field stays null until InitializeComponent
 * has run. Several containers share one set of mouse, key, focus or scroll handlers, so those
 * handlers must work out from the sender which element raised the event.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;

namespace WeltaRia.DECGraphic
{
    public partial class UXConfiguratorControl : UserControl, IUnitIsCompleteDisplayHost
    {
        #region Named elements

        /// <summary>
        /// The fields are internal, so other code in the same assembly can reach the elements. Each
        /// field is assigned exactly once, in InitializeComponent, and the Name string set there
        /// always equals the field name.
        /// </summary>
        internal Grid gridMain;
        /// <summary>
        /// Built from a custom row definition type rather than a plain RowDefinition; it is the
        /// only row created that way.
        /// </summary>
        internal CombinedProductSelectionAndDECRowDefinition rowTop;
        internal RowDefinition rowMiddle;
        internal RowDefinition rowBelowMiddle;
        internal RowDefinition rowBottom;
        internal ColumnDefinition colLeftSide;
        internal ColumnDefinition colRightSide;
        internal Grid grdTopLeftSide;
        internal Image imgLogo;
        internal Button butClearAnswers;
        internal Border brdTopInfo;
        internal ColumnDefinition colQuoteInfo;
        internal ColumnDefinition colQuantityLabel;
        internal ColumnDefinition colQuantityText;
        internal TextBlock tbTopInfo;
        internal TextBlock tbQuantity;
        internal TextBox txtQuantity;
        internal TextBox txtCommentRoom;
        internal ScrollViewer scrollViewerAccordion;
        internal StackPanel stackPanelAccordion;
        internal WrapPanel panelStopTypeLegend;
        /// <summary>
        /// Five splitters are made from this generic splitter type: this one, splVisualization,
        /// splDrawingAnswers, splAdvancedAnswersAnswers and splAnswersTabs. None of them gets a
        /// handler in InitializeComponent.
        /// </summary>
        internal WeltaRia.UI.GridSplitterGeneric splLeftRight;
        internal Grid gridRightSideDisplay;
        internal RowDefinition rowSecondaryAcceptCancel;
        internal RowDefinition rowQuickCodes;
        internal RowDefinition rowUnitDrawing;
        internal RowDefinition rowDrawingAnswersSplitter;
        internal RowDefinition rowAnswersDisplay;
        internal RowDefinition rowAnswersTabsSplitter;
        internal RowDefinition rowTabs;
        internal ColumnDefinition colMain;
        internal ColumnDefinition colSplitter;
        internal ColumnDefinition colVisualization;
        internal Grid gridSecondaryAcceptCancel;
        internal RowDefinition rowSecondaryAcceptCancelMessage;
        internal RowDefinition rowSecondaryAcceptCancelButtons;
        internal TextBlock tbSecondaryAcceptMessage;
        internal Button butSecondaryRestore;
        internal Grid gridQuickCode;
        internal ColumnDefinition colQuickCodeLabel;
        internal ColumnDefinition colQuickCodeDropdown;
        internal ColumnDefinition colQuickCodeSelect;
        internal Label lblQuickCode;
        /// <summary>
        /// Neither cboQuickCode nor butSelect receives an event handler in InitializeComponent.
        /// </summary>
        internal WeltaRia.UI.QuickCodeComboBox cboQuickCode;
        internal Button butSelect;
        internal Border brdUnitDrawing;
        internal Grid gridUnitDrawing;
        internal RowDefinition rowUnitRender;
        internal RowDefinition rowUnitButtonText;
        internal DrawingContainer ctrlDrawingContainer;
        internal Border brdClickToSelect;
        internal StackPanel stkMullPanel;
        internal Button butCustom;
        internal Button butDeleteUnit;
        internal Button butMullUnit;
        internal Button butMullUnitCopy;
        internal TextBlock textBlockClickToSelect;
        internal StackPanel stkUnderDrawingRightSideButtons;
        internal Button butViewImageLarge;
        internal WeltaRia.UI.GridSplitterGeneric splVisualization;
        internal Border brdVisualization;
        internal WeltaRia.UI.GridSplitterGeneric splDrawingAnswers;
        internal Grid gridAnswersAdvEntry;
        internal RowDefinition rowMainAnswer;
        internal RowDefinition rowAdvancedAnswersTabsSplitter;
        internal RowDefinition rowAdvancedAnswersDisplay;
        internal AnswersSectionBorder brdAnswerEntry;
        internal Grid gridAnswerEntry;
        internal ColumnDefinition colAnswers;
        internal RowDefinition rowAnswersHeader;
        internal RowDefinition rowMain;
        internal RowDefinition rowHitEnter;
        internal Grid gridAnswersHeader;
        /// <summary>
        /// butBack and butNext are created without handlers in InitializeComponent.
        /// </summary>
        internal ImageBasedButton butBack;
        internal ImageBasedButton butNext;
        internal TextBlock tbAnswersHeader;
        internal StackPanel stackPanelSelectedAnswerImages;
        internal TextBlock tbPreviewInfo;
        internal ToggleButton butShowOrCollapseDrawing;
        internal TextBlock textNoItemFocused;
        internal ScrollViewer scrollWrapPanel;
        internal Grid gridAnswerSection;
        internal ColumnDefinition colDiffers;
        internal ColumnDefinition colAnswerEntry;
        internal Button butDiffers;
        internal TextBlock txbDiffers;
        internal WrapPanel wrapPanelItems;
        internal Grid grdDimensionAnswersFull;
        /// <summary>
        /// This grid and grdAnswerCells share the AnswerControlContainer mouse handlers with
        /// wrapPanelItems, and both use gridDimensionAnswers_KeyDown. Only grdAnswerCells also gets
        /// the shared focus handlers and a SizeChanged handler.
        /// </summary>
        internal Grid gridDimensionAnswers;
        internal TextBlock txtDimensionGridWidthHeader;
        internal TextBlock txtDimensionGridHeightHeader;
        internal ItemsControl grdHeaderDefinitions;
        /// <summary>
        /// The two header scroll viewers and GridAnswerScroll all feed
        /// GridAnswerScroll_ScrollChanged. A scroll in any of the three reaches the same handler,
        /// which must use the sender to tell them apart.
        /// </summary>
        internal ScrollViewer GridWidthHeaderScrollBar;
        internal Grid grdWidthHeaders;
        internal ScrollViewer GridHeightHeaderScrollBar;
        internal Grid grdHeightHeaders;
        internal ScrollViewer GridAnswerScroll;
        internal Grid grdAnswerCells;
        internal Grid grdEnterLooksDimensionWorkflow;
        internal TextBlock tbEnterLooksDimensionDisplayName;
        internal WrapPanel wpEnterLooksDimensionItems;
        internal Grid gridTextEntry;
        internal RowDefinition rowAnswerTextEntry;
        internal RowDefinition rowAnswerTextEntryButtons;
        internal RowDefinition rowFeatureSearchTips;
        internal ColumnDefinition colTextButtons;
        internal WrapPanel wrapPanelText;
        internal ObscuredTextBox txtTextEntry;
        internal WrapPanel wrapPanelTextButtons;
        internal Button butAcceptTextEntry;
        internal Button butRestoreTextEntry;
        internal WrapPanel wrapPanelFeatureSearchTips;
        internal Grid gridFeatureSearchTip;
        internal RowDefinition rowFeatureSearchTip1;
        internal RowDefinition rowFeatureSearchTip2;
        internal RowDefinition rowFeatureSearchTip3;
        internal RowDefinition rowFeatureSearchTip4;
        internal ColumnDefinition colFeatureSearchTip;
        internal TextBlock txtFeatureSearchTip;
        internal TextBlock txtFeatureSearchTip1;
        internal TextBlock txtFeatureSearchTip2;
        internal TextBlock txtFeatureSearchTip3;
        internal DockPanel StandardSizeRecommendations;
        /// <summary>
        /// Both checkboxes have separate Checked and Unchecked handlers, so each direction of a
        /// toggle reaches its own method.
        /// </summary>
        internal CheckBox ExcludeLargerThan;
        internal CheckBox ExcludeCustomSizes;
        internal ComboBox FilterTolerances;
        internal ComboBox SortMethod;
        internal ProgressBar pbLooksSearchProgressBar;
        /// <summary>
        /// The items shown here have no fields. The template built in InitializeComponent makes one
        /// WrapPanel per item and attaches RecommendationTile_MouseUp and
        /// RecommendationTile_MouseDown through the factory, so every generated panel gets both
        /// handlers without code touching it.
        /// </summary>
        internal ItemsControl StandardSizeRecommendationAnswers;
        internal Border brdHitEnter;
        internal TextBlock textBlockHitEnter;
        internal Image imgWatermark;
        internal WeltaRia.UI.GridSplitterGeneric splAdvancedAnswersAnswers;
        internal AnswersSectionBorder brdAdvancedAnswerEntry;
        internal Grid gridAdvancedAnswerEntry;
        internal ColumnDefinition colAdvancedAnswers;
        internal ColumnDefinition colAdvancedAnswerSort;
        internal RowDefinition rowAdvancedAnswersHeader;
        internal RowDefinition rowAdvancedAnswersProgress;
        internal RowDefinition rowAdvancedMain;
        internal TextBlock tbAdvancedAnswersHeader;
        internal ComboBox cboAdvancedAnswerSort;
        internal ProgressBar pgbAdvancedAnswerProgress;
        internal ScrollViewer scrollAdvancedWrapPanel;
        internal Grid gridAdvancedAnswerSection;
        internal ColumnDefinition colAdvancedAnswerEntry;
        /// <summary>
        /// Gets its own six handlers (one key, three mouse, two focus) instead of the
        /// AnswerControlContainer set used by wrapPanelItems and grdAnswerCells.
        /// </summary>
        internal StackPanel stackPanelItems;
        internal WeltaRia.UI.GridSplitterGeneric splAnswersTabs;
        internal DockPanel dockPanelBottom;
        internal Button butCancel;
        internal WeltaRia.UI.ProductConfiguratorLabel lblbutCancel;
        internal Button butFinish;
        internal WeltaRia.UI.ProductConfiguratorLabel lblbutFinish;
        internal Button butFinishAndNew;
        internal WeltaRia.UI.ProductConfiguratorLabel lblbutFinishAndNew;
        internal Button butFinishAndCopy;
        internal WeltaRia.UI.ProductConfiguratorLabel lblbutFinishAndCopy;
        internal Button butFinishAndNext;
        internal WeltaRia.UI.ProductConfiguratorLabel lblbutFinishAndNext;
        internal Button butAdditional;
        internal WeltaRia.UI.ProductConfiguratorLabel lblbutAdditional;
        /// <summary>
        /// mnuBOM, mnuPricing, mnuExportUnit and mnuImportUnit are the only menu items created
        /// without a Click handler.
        /// </summary>
        internal ContextMenu butAdditionalContextMenu;
        internal MenuItem mnuBOM;
        internal MenuItem mnuFlatBOM;
        internal MenuItem mnuMultiLevelBOMText;
        internal MenuItem mnuMultiLevelBOMForm;
        internal MenuItem mnuMultiLevelBOMXML;
        internal MenuItem mnuPricing;
        internal MenuItem mnuPricingViewPrice;
        internal MenuItem mnuSavePricingRule;
        internal MenuItem mnuDPRating;
        internal MenuItem mnuPerformanceCounters;
        internal MenuItem mnuNFRCHistory;
        internal MenuItem mnuWindowGroupInformation;
        internal MenuItem mnuSizingCalculations;
        internal MenuItem mnuDescription;
        internal MenuItem mnuExportUnit;
        internal MenuItem mnuExportUnitToFile;
        internal MenuItem mnuExportUnitToClipboard;
        internal MenuItem mnuImportUnit;
        internal MenuItem mnuImportUnitFromFile;
        internal MenuItem mnuImportUnitFromClipboard;
        internal MenuItem mnuCombineGrilleBars;
        internal MenuItem mnuCopyMirrorGrilles;
        internal MenuItem mnuConfiguratorOptions;
        /// <summary>
        /// Its Click goes to mnuViewLastRuleAll_Click, whose name does not follow this field's
        /// name; search by the handler name when tracing it.
        /// </summary>
        internal MenuItem mnuViewAllQAHistoryRules;
        internal Button butHowTo;
        internal TextBlock tbConfiguratorWarningMessage;
        internal AssessmentStripControl assessmentStrip;

        #endregion

        /// <summary>
        /// UserControl_Loaded is subscribed first. Loaded is raised only after the control joins a
        /// loaded visual tree, which is later than this method, so that handler can rely on every
        /// field below being assigned. A second call would replace every element with a new
        /// instance and subscribe Loaded again. dockPanelBottom takes
        /// AccessKeyManager.AccessKeyPressedEvent through AddHandler, because DockPanel exposes no
        /// CLR event for it, so RequireAltKey sees access-key presses that route through the panel.
        /// butAdditional has both a Click handler and a ContextMenuOpening handler.
        /// </summary>
        public void InitializeComponent()
        {
            Loaded += UserControl_Loaded;

            #region Top and left side

            gridMain = new Grid { Name = "gridMain" };
            rowTop = new CombinedProductSelectionAndDECRowDefinition { Name = "rowTop" };
            rowMiddle = new RowDefinition { Name = "rowMiddle" };
            rowBelowMiddle = new RowDefinition { Name = "rowBelowMiddle" };
            rowBottom = new RowDefinition { Name = "rowBottom" };
            colLeftSide = new ColumnDefinition { Name = "colLeftSide" };
            colRightSide = new ColumnDefinition { Name = "colRightSide" };
            grdTopLeftSide = new Grid { Name = "grdTopLeftSide" };
            imgLogo = new Image { Name = "imgLogo" };

            butClearAnswers = new Button { Name = "butClearAnswers" };
            butClearAnswers.Click += butClearAnswers_Click;

            brdTopInfo = new Border { Name = "brdTopInfo" };
            colQuoteInfo = new ColumnDefinition { Name = "colQuoteInfo" };
            colQuantityLabel = new ColumnDefinition { Name = "colQuantityLabel" };
            colQuantityText = new ColumnDefinition { Name = "colQuantityText" };

            tbTopInfo = new TextBlock { Name = "tbTopInfo" };
            tbTopInfo.ToolTipOpening += tbTopInfo_ToolTipOpening;

            tbQuantity = new TextBlock { Name = "tbQuantity" };

            txtQuantity = new TextBox { Name = "txtQuantity" };
            txtQuantity.GotFocus += txtQuantity_GotFocus;
            txtQuantity.PreviewKeyUp += txtQuantity_PreviewKeyUp;
            txtQuantity.TextChanged += txtQuantity_TextChanged;
            txtCommentRoom = new TextBox { Name = "txtCommentRoom" };

            scrollViewerAccordion = new ScrollViewer { Name = "scrollViewerAccordion" };
            stackPanelAccordion = new StackPanel { Name = "stackPanelAccordion" };
            panelStopTypeLegend = new WrapPanel { Name = "panelStopTypeLegend" };
            splLeftRight = new WeltaRia.UI.GridSplitterGeneric { Name = "splLeftRight" };

            #endregion

            #region Right side display

            gridRightSideDisplay = new Grid { Name = "gridRightSideDisplay" };
            rowSecondaryAcceptCancel = new RowDefinition { Name = "rowSecondaryAcceptCancel" };
            rowQuickCodes = new RowDefinition { Name = "rowQuickCodes" };
            rowUnitDrawing = new RowDefinition { Name = "rowUnitDrawing" };
            rowDrawingAnswersSplitter = new RowDefinition { Name = "rowDrawingAnswersSplitter" };
            rowAnswersDisplay = new RowDefinition { Name = "rowAnswersDisplay" };
            rowAnswersTabsSplitter = new RowDefinition { Name = "rowAnswersTabsSplitter" };
            rowTabs = new RowDefinition { Name = "rowTabs" };
            colMain = new ColumnDefinition { Name = "colMain" };
            colSplitter = new ColumnDefinition { Name = "colSplitter" };
            colVisualization = new ColumnDefinition { Name = "colVisualization" };

            gridSecondaryAcceptCancel = new Grid { Name = "gridSecondaryAcceptCancel" };
            rowSecondaryAcceptCancelMessage = new RowDefinition { Name = "rowSecondaryAcceptCancelMessage" };
            rowSecondaryAcceptCancelButtons = new RowDefinition { Name = "rowSecondaryAcceptCancelButtons" };
            tbSecondaryAcceptMessage = new TextBlock { Name = "tbSecondaryAcceptMessage" };

            butSecondaryRestore = new Button { Name = "butSecondaryRestore" };
            butSecondaryRestore.Click += butSecondaryRestore_Click;

            gridQuickCode = new Grid { Name = "gridQuickCode" };
            colQuickCodeLabel = new ColumnDefinition { Name = "colQuickCodeLabel" };
            colQuickCodeDropdown = new ColumnDefinition { Name = "colQuickCodeDropdown" };
            colQuickCodeSelect = new ColumnDefinition { Name = "colQuickCodeSelect" };
            lblQuickCode = new Label { Name = "lblQuickCode" };
            cboQuickCode = new WeltaRia.UI.QuickCodeComboBox { Name = "cboQuickCode" };
            butSelect = new Button { Name = "butSelect" };

            #endregion

            #region Unit drawing

            brdUnitDrawing = new Border { Name = "brdUnitDrawing" };
            gridUnitDrawing = new Grid { Name = "gridUnitDrawing" };
            rowUnitRender = new RowDefinition { Name = "rowUnitRender" };
            rowUnitButtonText = new RowDefinition { Name = "rowUnitButtonText" };
            ctrlDrawingContainer = new DrawingContainer { Name = "ctrlDrawingContainer" };
            brdClickToSelect = new Border { Name = "brdClickToSelect" };
            stkMullPanel = new StackPanel { Name = "stkMullPanel" };

            butCustom = new Button { Name = "butCustom" };
            butCustom.Click += butCustom_Click;

            butDeleteUnit = new Button { Name = "butDeleteUnit" };
            butDeleteUnit.Click += butDeleteUnit_Click;

            butMullUnit = new Button { Name = "butMullUnit" };
            butMullUnit.Click += butMullUnit_Click;

            butMullUnitCopy = new Button { Name = "butMullUnitCopy" };
            butMullUnitCopy.Click += butMullUnitCopy_Click;

            textBlockClickToSelect = new TextBlock { Name = "textBlockClickToSelect" };
            textBlockClickToSelect.ToolTipOpening += textBlockClickToSelect_ToolTipOpening;

            stkUnderDrawingRightSideButtons = new StackPanel { Name = "stkUnderDrawingRightSideButtons" };

            butViewImageLarge = new Button { Name = "butViewImageLarge" };
            butViewImageLarge.Click += butViewImageLarge_Click;

            splVisualization = new WeltaRia.UI.GridSplitterGeneric { Name = "splVisualization" };
            brdVisualization = new Border { Name = "brdVisualization" };
            splDrawingAnswers = new WeltaRia.UI.GridSplitterGeneric { Name = "splDrawingAnswers" };

            #endregion

            #region Answer entry

            gridAnswersAdvEntry = new Grid { Name = "gridAnswersAdvEntry" };
            rowMainAnswer = new RowDefinition { Name = "rowMainAnswer" };
            rowAdvancedAnswersTabsSplitter = new RowDefinition { Name = "rowAdvancedAnswersTabsSplitter" };
            rowAdvancedAnswersDisplay = new RowDefinition { Name = "rowAdvancedAnswersDisplay" };
            brdAnswerEntry = new AnswersSectionBorder { Name = "brdAnswerEntry" };
            gridAnswerEntry = new Grid { Name = "gridAnswerEntry" };
            colAnswers = new ColumnDefinition { Name = "colAnswers" };
            rowAnswersHeader = new RowDefinition { Name = "rowAnswersHeader" };
            rowMain = new RowDefinition { Name = "rowMain" };
            rowHitEnter = new RowDefinition { Name = "rowHitEnter" };
            gridAnswersHeader = new Grid { Name = "gridAnswersHeader" };
            butBack = new ImageBasedButton { Name = "butBack" };
            butNext = new ImageBasedButton { Name = "butNext" };

            tbAnswersHeader = new TextBlock { Name = "tbAnswersHeader" };
            tbAnswersHeader.ContextMenuOpening += tbAnswersHeader_ContextMenuOpening;

            stackPanelSelectedAnswerImages = new StackPanel { Name = "stackPanelSelectedAnswerImages" };
            tbPreviewInfo = new TextBlock { Name = "tbPreviewInfo" };

            butShowOrCollapseDrawing = new ToggleButton { Name = "butShowOrCollapseDrawing" };
            butShowOrCollapseDrawing.Unchecked += butShowOrCollapseDrawing_Unchecked;
            butShowOrCollapseDrawing.Checked += butShowOrCollapseDrawing_Checked;

            textNoItemFocused = new TextBlock { Name = "textNoItemFocused" };
            textNoItemFocused.LostFocus += textNoItemFocused_LostFocus;

            scrollWrapPanel = new ScrollViewer { Name = "scrollWrapPanel" };
            gridAnswerSection = new Grid { Name = "gridAnswerSection" };
            colDiffers = new ColumnDefinition { Name = "colDiffers" };
            colAnswerEntry = new ColumnDefinition { Name = "colAnswerEntry" };

            butDiffers = new Button { Name = "butDiffers" };
            butDiffers.Click += butDiffers_Click;

            txbDiffers = new TextBlock { Name = "txbDiffers" };

            wrapPanelItems = new WrapPanel { Name = "wrapPanelItems" };
            wrapPanelItems.KeyDown += wrapPanelItems_KeyDown;
            wrapPanelItems.MouseUp += AnswerControlContainer_MouseUp;
            wrapPanelItems.MouseDown += AnswerControlContainer_MouseDown;
            wrapPanelItems.MouseMove += AnswerControlContainer_MouseMove;
            wrapPanelItems.GotFocus += AnswerControlContainer_GotFocus;
            wrapPanelItems.LostFocus += AnswerControlContainer_LostFocus;

            #endregion

            #region Dimension answers

            grdDimensionAnswersFull = new Grid { Name = "grdDimensionAnswersFull" };

            gridDimensionAnswers = new Grid { Name = "gridDimensionAnswers" };
            gridDimensionAnswers.MouseUp += AnswerControlContainer_MouseUp;
            gridDimensionAnswers.MouseDown += AnswerControlContainer_MouseDown;
            gridDimensionAnswers.MouseMove += AnswerControlContainer_MouseMove;
            gridDimensionAnswers.KeyDown += gridDimensionAnswers_KeyDown;

            txtDimensionGridWidthHeader = new TextBlock { Name = "txtDimensionGridWidthHeader" };
            txtDimensionGridHeightHeader = new TextBlock { Name = "txtDimensionGridHeightHeader" };
            grdHeaderDefinitions = new ItemsControl { Name = "grdHeaderDefinitions" };

            GridWidthHeaderScrollBar = new ScrollViewer { Name = "GridWidthHeaderScrollBar" };
            GridWidthHeaderScrollBar.ScrollChanged += GridAnswerScroll_ScrollChanged;

            grdWidthHeaders = new Grid { Name = "grdWidthHeaders" };

            GridHeightHeaderScrollBar = new ScrollViewer { Name = "GridHeightHeaderScrollBar" };
            GridHeightHeaderScrollBar.ScrollChanged += GridAnswerScroll_ScrollChanged;

            grdHeightHeaders = new Grid { Name = "grdHeightHeaders" };

            GridAnswerScroll = new ScrollViewer { Name = "GridAnswerScroll" };
            GridAnswerScroll.ScrollChanged += GridAnswerScroll_ScrollChanged;

            grdAnswerCells = new Grid { Name = "grdAnswerCells" };
            grdAnswerCells.MouseUp += AnswerControlContainer_MouseUp;
            grdAnswerCells.MouseDown += AnswerControlContainer_MouseDown;
            grdAnswerCells.KeyDown += gridDimensionAnswers_KeyDown;
            grdAnswerCells.MouseMove += AnswerControlContainer_MouseMove;
            grdAnswerCells.GotFocus += AnswerControlContainer_GotFocus;
            grdAnswerCells.LostFocus += AnswerControlContainer_LostFocus;
            grdAnswerCells.SizeChanged += grdAnswerCells_SizeChanged;

            grdEnterLooksDimensionWorkflow = new Grid { Name = "grdEnterLooksDimensionWorkflow" };
            tbEnterLooksDimensionDisplayName = new TextBlock { Name = "tbEnterLooksDimensionDisplayName" };
            wpEnterLooksDimensionItems = new WrapPanel { Name = "wpEnterLooksDimensionItems" };

            #endregion

            #region Text entry and feature search tips

            gridTextEntry = new Grid { Name = "gridTextEntry" };
            rowAnswerTextEntry = new RowDefinition { Name = "rowAnswerTextEntry" };
            rowAnswerTextEntryButtons = new RowDefinition { Name = "rowAnswerTextEntryButtons" };
            rowFeatureSearchTips = new RowDefinition { Name = "rowFeatureSearchTips" };
            colTextButtons = new ColumnDefinition { Name = "colTextButtons" };
            wrapPanelText = new WrapPanel { Name = "wrapPanelText" };
            txtTextEntry = new ObscuredTextBox { Name = "txtTextEntry" };
            wrapPanelTextButtons = new WrapPanel { Name = "wrapPanelTextButtons" };

            butAcceptTextEntry = new Button { Name = "butAcceptTextEntry" };
            butAcceptTextEntry.Click += butAcceptTextEntry_Click;

            butRestoreTextEntry = new Button { Name = "butRestoreTextEntry" };
            butRestoreTextEntry.Click += butRestoreTextEntry_Click;

            wrapPanelFeatureSearchTips = new WrapPanel { Name = "wrapPanelFeatureSearchTips" };
            gridFeatureSearchTip = new Grid { Name = "gridFeatureSearchTip" };
            rowFeatureSearchTip1 = new RowDefinition { Name = "rowFeatureSearchTip1" };
            rowFeatureSearchTip2 = new RowDefinition { Name = "rowFeatureSearchTip2" };
            rowFeatureSearchTip3 = new RowDefinition { Name = "rowFeatureSearchTip3" };
            rowFeatureSearchTip4 = new RowDefinition { Name = "rowFeatureSearchTip4" };
            colFeatureSearchTip = new ColumnDefinition { Name = "colFeatureSearchTip" };
            txtFeatureSearchTip = new TextBlock { Name = "txtFeatureSearchTip" };
            txtFeatureSearchTip1 = new TextBlock { Name = "txtFeatureSearchTip1" };
            txtFeatureSearchTip2 = new TextBlock { Name = "txtFeatureSearchTip2" };
            txtFeatureSearchTip3 = new TextBlock { Name = "txtFeatureSearchTip3" };

            #endregion

            #region Standard size recommendations

            StandardSizeRecommendations = new DockPanel { Name = "StandardSizeRecommendations" };

            ExcludeLargerThan = new CheckBox { Name = "ExcludeLargerThan" };
            ExcludeLargerThan.Unchecked += ExcludeLargerThan_Unchecked;
            ExcludeLargerThan.Checked += ExcludeLargerThan_Checked;

            ExcludeCustomSizes = new CheckBox { Name = "ExcludeCustomSizes" };
            ExcludeCustomSizes.Checked += ExcludeCustomSizes_Checked;
            ExcludeCustomSizes.Unchecked += ExcludeCustomSizes_Unchecked;

            FilterTolerances = new ComboBox { Name = "FilterTolerances" };
            FilterTolerances.SelectionChanged += FilterTolerances_SelectionChanged;

            SortMethod = new ComboBox { Name = "SortMethod" };
            SortMethod.SelectionChanged += SortMethod_SelectionChanged;

            pbLooksSearchProgressBar = new ProgressBar { Name = "pbLooksSearchProgressBar" };

            StandardSizeRecommendationAnswers = new ItemsControl { Name = "StandardSizeRecommendationAnswers" };
            FrameworkElementFactory recommendationTile = new FrameworkElementFactory(typeof(WrapPanel));
            recommendationTile.AddHandler(UIElement.MouseUpEvent, new MouseButtonEventHandler(RecommendationTile_MouseUp));
            recommendationTile.AddHandler(UIElement.MouseDownEvent, new MouseButtonEventHandler(RecommendationTile_MouseDown));
            StandardSizeRecommendationAnswers.ItemTemplate = new DataTemplate { VisualTree = recommendationTile };

            brdHitEnter = new Border { Name = "brdHitEnter" };
            textBlockHitEnter = new TextBlock { Name = "textBlockHitEnter" };
            imgWatermark = new Image { Name = "imgWatermark" };

            #endregion

            #region Advanced answers

            splAdvancedAnswersAnswers = new WeltaRia.UI.GridSplitterGeneric { Name = "splAdvancedAnswersAnswers" };
            brdAdvancedAnswerEntry = new AnswersSectionBorder { Name = "brdAdvancedAnswerEntry" };
            gridAdvancedAnswerEntry = new Grid { Name = "gridAdvancedAnswerEntry" };
            colAdvancedAnswers = new ColumnDefinition { Name = "colAdvancedAnswers" };
            colAdvancedAnswerSort = new ColumnDefinition { Name = "colAdvancedAnswerSort" };
            rowAdvancedAnswersHeader = new RowDefinition { Name = "rowAdvancedAnswersHeader" };
            rowAdvancedAnswersProgress = new RowDefinition { Name = "rowAdvancedAnswersProgress" };
            rowAdvancedMain = new RowDefinition { Name = "rowAdvancedMain" };
            tbAdvancedAnswersHeader = new TextBlock { Name = "tbAdvancedAnswersHeader" };

            cboAdvancedAnswerSort = new ComboBox { Name = "cboAdvancedAnswerSort" };
            cboAdvancedAnswerSort.SelectionChanged += cboAdvancedAnswerSort_SelectionChanged;

            pgbAdvancedAnswerProgress = new ProgressBar { Name = "pgbAdvancedAnswerProgress" };
            scrollAdvancedWrapPanel = new ScrollViewer { Name = "scrollAdvancedWrapPanel" };
            gridAdvancedAnswerSection = new Grid { Name = "gridAdvancedAnswerSection" };
            colAdvancedAnswerEntry = new ColumnDefinition { Name = "colAdvancedAnswerEntry" };

            stackPanelItems = new StackPanel { Name = "stackPanelItems" };
            stackPanelItems.KeyDown += stackPanelItems_KeyDown;
            stackPanelItems.MouseUp += stackPanelItems_MouseUp;
            stackPanelItems.MouseDown += stackPanelItems_MouseDown;
            stackPanelItems.MouseMove += stackPanelItems_MouseMove;
            stackPanelItems.GotFocus += stackPanelItems_GotFocus;
            stackPanelItems.LostFocus += stackPanelItems_LostFocus;

            splAnswersTabs = new WeltaRia.UI.GridSplitterGeneric { Name = "splAnswersTabs" };

            #endregion

            #region Bottom buttons

            dockPanelBottom = new DockPanel { Name = "dockPanelBottom" };
            dockPanelBottom.AddHandler(AccessKeyManager.AccessKeyPressedEvent, new AccessKeyPressedEventHandler(RequireAltKey));

            butCancel = new Button { Name = "butCancel" };
            butCancel.Click += butCancel_Click;
            lblbutCancel = new WeltaRia.UI.ProductConfiguratorLabel { Name = "lblbutCancel" };

            butFinish = new Button { Name = "butFinish" };
            butFinish.Click += butFinish_Click;
            lblbutFinish = new WeltaRia.UI.ProductConfiguratorLabel { Name = "lblbutFinish" };

            butFinishAndNew = new Button { Name = "butFinishAndNew" };
            butFinishAndNew.Click += butFinishAndNew_Click;
            lblbutFinishAndNew = new WeltaRia.UI.ProductConfiguratorLabel { Name = "lblbutFinishAndNew" };

            butFinishAndCopy = new Button { Name = "butFinishAndCopy" };
            butFinishAndCopy.Click += butFinishAndCopy_Click;
            lblbutFinishAndCopy = new WeltaRia.UI.ProductConfiguratorLabel { Name = "lblbutFinishAndCopy" };

            butFinishAndNext = new Button { Name = "butFinishAndNext" };
            butFinishAndNext.Click += butFinishAndNext_Click;
            lblbutFinishAndNext = new WeltaRia.UI.ProductConfiguratorLabel { Name = "lblbutFinishAndNext" };

            butAdditional = new Button { Name = "butAdditional" };
            butAdditional.Click += butAdditional_Click;
            butAdditional.ContextMenuOpening += butAdditionalContextMenu_ContextMenuOpening;
            lblbutAdditional = new WeltaRia.UI.ProductConfiguratorLabel { Name = "lblbutAdditional" };

            #endregion

            #region Additional menu

            butAdditionalContextMenu = new ContextMenu { Name = "butAdditionalContextMenu" };
            mnuBOM = new MenuItem { Name = "mnuBOM" };

            mnuFlatBOM = new MenuItem { Name = "mnuFlatBOM" };
            mnuFlatBOM.Click += mnuFlatBOM_Click;

            mnuMultiLevelBOMText = new MenuItem { Name = "mnuMultiLevelBOMText" };
            mnuMultiLevelBOMText.Click += mnuMultiLevelBOMText_Click;

            mnuMultiLevelBOMForm = new MenuItem { Name = "mnuMultiLevelBOMForm" };
            mnuMultiLevelBOMForm.Click += mnuMultiLevelBOMForm_Click;

            mnuMultiLevelBOMXML = new MenuItem { Name = "mnuMultiLevelBOMXML" };
            mnuMultiLevelBOMXML.Click += mnuMultiLevelBOMXML_Click;

            mnuPricing = new MenuItem { Name = "mnuPricing" };

            mnuPricingViewPrice = new MenuItem { Name = "mnuPricingViewPrice" };
            mnuPricingViewPrice.Click += mnuPricingViewPrice_Click;

            mnuSavePricingRule = new MenuItem { Name = "mnuSavePricingRule" };
            mnuSavePricingRule.Click += mnuSavePricingRule_Click;

            mnuDPRating = new MenuItem { Name = "mnuDPRating" };
            mnuDPRating.Click += mnuDPRating_Click;

            mnuPerformanceCounters = new MenuItem { Name = "mnuPerformanceCounters" };
            mnuPerformanceCounters.Click += mnuPerformanceCounters_Click;

            mnuNFRCHistory = new MenuItem { Name = "mnuNFRCHistory" };
            mnuNFRCHistory.Click += mnuNFRCHistory_Click;

            mnuWindowGroupInformation = new MenuItem { Name = "mnuWindowGroupInformation" };
            mnuWindowGroupInformation.Click += mnuWindowGroupInformation_Click;

            mnuSizingCalculations = new MenuItem { Name = "mnuSizingCalculations" };
            mnuSizingCalculations.Click += mnuSizingCalculations_Click;

            mnuDescription = new MenuItem { Name = "mnuDescription" };
            mnuDescription.Click += mnuDescription_Click;

            mnuExportUnit = new MenuItem { Name = "mnuExportUnit" };

            mnuExportUnitToFile = new MenuItem { Name = "mnuExportUnitToFile" };
            mnuExportUnitToFile.Click += mnuExportUnitToFile_Click;

            mnuExportUnitToClipboard = new MenuItem { Name = "mnuExportUnitToClipboard" };
            mnuExportUnitToClipboard.Click += mnuExportUnitToClipboard_Click;

            mnuImportUnit = new MenuItem { Name = "mnuImportUnit" };

            mnuImportUnitFromFile = new MenuItem { Name = "mnuImportUnitFromFile" };
            mnuImportUnitFromFile.Click += mnuImportUnitFromFile_Click;

            mnuImportUnitFromClipboard = new MenuItem { Name = "mnuImportUnitFromClipboard" };
            mnuImportUnitFromClipboard.Click += mnuImportUnitFromClipboard_Click;

            mnuCombineGrilleBars = new MenuItem { Name = "mnuCombineGrilleBars" };
            mnuCombineGrilleBars.Click += mnuCombineGrilleBars_Click;

            mnuCopyMirrorGrilles = new MenuItem { Name = "mnuCopyMirrorGrilles" };
            mnuCopyMirrorGrilles.Click += mnuCopyMirrorGrilles_Click;

            mnuConfiguratorOptions = new MenuItem { Name = "mnuConfiguratorOptions" };
            mnuConfiguratorOptions.Click += mnuConfiguratorOptions_Click;

            mnuViewAllQAHistoryRules = new MenuItem { Name = "mnuViewAllQAHistoryRules" };
            mnuViewAllQAHistoryRules.Click += mnuViewLastRuleAll_Click;

            #endregion

            butHowTo = new Button { Name = "butHowTo" };
            butHowTo.Click += butHowTo_Click;

            tbConfiguratorWarningMessage = new TextBlock { Name = "tbConfiguratorWarningMessage" };
            tbConfiguratorWarningMessage.ToolTipOpening += tbConfiguratorWarningMessage_ToolTipOpening;

            assessmentStrip = new AssessmentStripControl { Name = "assessmentStrip" };
        }
    }
}
