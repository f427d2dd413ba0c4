/*
 * Runs a modal question-and-answer configurator for a window group. The constructor builds the
 * question sections, or for non-nomenclature brands a list of steps, and opens on the first
 * question that needs an answer. Each answer is applied to AssessmentWindowGroup, multiple-choice
 * answers on a worker thread. The world logic and Q&A are then rebuilt, the same question is found
 * again, and auto-advance picks the next stop. While a configured window group is present and not
 * rejected, changes are copied into it and differences become messages. A GDI+ drawing is copied
 * into shared memory for display, and finishing turns a window group into a line item and sets
 * FinishedResetEvent.
 */
using System;
using Task = System.Threading.Tasks.Task;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Reflection;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Interop;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.CommonLibrary.UI;
using ZALDETIA.CommonLibrary.PerformanceData;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using ZALDETIA.Errorhandler;
using ZALDETIA.GeneralUI;
using GeneralUIResources = ZALDETIA.GeneralUI.GeneralUIResources;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using StepHelper = WeltaRia.BusinessLogic.StepHelper;
using System.Xml;
using System.Windows.Markup;
using AProgrammingPoints = WeltaRia.ProgrammingPoints.AProgrammingPoints;
using WeltaRia.TouchQuote;
using WeltaRia.UI;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// User control that is the product assessment configurator. This class is the code behind that you will want to change.
    /// </summary>
    public partial class AssessmentConfigurator : UserControl, IAssessmentConfigurator, IModalUserControl
    {
        /// <summary>
        /// Lock object for every read and write of the static AssessmentStyles, since all instances
        /// of this control share that one dictionary.
        /// </summary>
        private static readonly object m_oStyleLocker = new object();

        /// <summary>
        /// Page-protection and map-access flags passed to FileSystemHelper.CreateFileMapping and
        /// MapViewOfFile when UpdateDrawingBitmap sets up the shared pixel memory.
        /// </summary>
        private const uint PAGE_READWRITE = 0x04;
        private const uint FILE_MAP_ALL_ACCESS = 0xF001F;
        /// <summary>
        /// Passed as the file handle to CreateFileMapping, following the Win32 convention for an
        /// unnamed memory section that is not tied to a file on disk.
        /// </summary>
        private static readonly IntPtr INVALID_HANDLE_VALUE = new IntPtr(-1);

        #region MemberVariables
        /// <summary>
        /// The configured unit that the assessment is compared against and that answers are copied
        /// into. It is null when the caller supplied none, and PerformFinishLogicAsync replaces it
        /// with an auto-built or cloned group.
        /// </summary>
        public AWindowGroup ConfiguredWindowGroup;
        /// <summary>
        /// Fixed in the constructor from whether a configured group was passed in.
        /// PerformFinishLogicAsync uses it to decide whether a nomenclature finish must auto-build
        /// a new configured group.
        /// </summary>
        public bool ConfigurationWasPreviouslyPresent;
        /// <summary>
        /// Once true, CalculateMessages, ComputeMessages, CalculateDrawing and
        /// PostApplyAnswerRefreshLogic treat the configured group as absent. It is set when a
        /// product-selection answer fails validation, and cleared at finish only if auto-build
        /// yields a group.
        /// </summary>
        public bool ConfiguredWindowGroupIsRejected;

        /// <summary>
        /// The window group that every answer is applied to. Its DataAccess.IsNomenclatureBrand
        /// flag chooses between the section flow and the step flow throughout the class.
        /// </summary>
        public AWindowGroup AssessmentWindowGroup;
        /// <summary>
        /// The window set chosen by product selection. HandleProductSelectionSelected replaces it,
        /// and a change from one non-null set to another drops the cached step sets.
        /// </summary>
        public AWindowset AssessmentWindowSet;
        public int? CurrentQuestionGroupOrder;

        public CombinedProductSelectionAndDECConfiguration m_oProductConfiguratorConfiguration;
        public Brand m_oAssessmentBrand;
        
        /// <summary>
        /// When _activeSteps is null the control runs in section mode, otherwise in step mode; most
        /// handlers branch on that test. UpdateQandA fills both fields only for non-nomenclature
        /// brands whose window set has windows.
        /// </summary>
        private AvailableStepSetInformation _possibleStepSet;
        private StepSetInformation _activeSteps;

        /// <summary>
        /// Makes Form_Loaded do its first drawing and focus work only once, even if the control is
        /// loaded again.
        /// </summary>
        private bool HasBeenLoaded;
        /// <summary>
        /// The section requested by the caller (ID, name or special column type). While any of
        /// these is set, auto-advance stops at every question of that section, not only at
        /// unanswered ones. RevertSectionSpecificAutoAdvanceBehavior clears them.
        /// </summary>
        public Guid ContextSectionID;
        public string ContextSectionName;
        private string ContextStepName;
        public AssessmentTQSpecialColumnType ContextSpecialSectionType;
        /// <summary>
        /// Set when the notes dialog reports changes. PerformFinishLogicAsync writes NewNotesData
        /// into the saved line only when this flag is true, so opening the dialog without edits
        /// keeps the existing notes.
        /// </summary>
        private bool HasChangedNotes;
        private string NewNotesData;
        /// <summary>
        /// Product ID taken from the edited line, or from the base line for a new one. It feeds
        /// step lookup and product-tree restrictions.
        /// </summary>
        private int ProductId;
        private IAssessmentConfiguratorController AssessmentConfiguratorController;
        private ITouchQuoteForWindowHost HostForm;
        private clsLineItem m_oEditedLI;
        private List<ZALDETIA.ApplicationConfiguration.NoteRuntimeInformation> m_oNoteRuntimeInformation;
        /// <summary>
        /// Height of three text lines in the answer tile font. It is measured on the first tile and
        /// then reused as the text limit for every tile.
        /// </summary>
        private double? m_dAnswerMaxTextHeight;
        /// <summary>
        /// Size of the current drawing buffers. UserControl_LayoutUpdated compares it with the
        /// layout size to decide whether the buffers must be rebuilt.
        /// </summary>
        private int m_iDrawingWidth;
        private int m_iDrawingHeight;
        /// <summary>
        /// GDI+ bitmap that RenderDrawing paints into. Its pixels are then copied into the mapped
        /// view below.
        /// </summary>
        private Bitmap m_oDrawingSource;
        /// <summary>
        /// Handle of the shared memory section and the pointer to its mapped view. Both are sized
        /// width × height × 4 bytes for Bgr32.
        /// </summary>
        private IntPtr m_iDrawingFileMapping;
        private IntPtr m_iDrawingMapViewOfFile;
        /// <summary>
        /// WPF bitmap that reads the same memory section. Calling Invalidate makes it pick up
        /// freshly copied pixels without allocating a new image.
        /// </summary>
        private InteropBitmap m_oDrawingTarget;
        /// <summary>
        /// Blank spacer added as the last answer tile. When shown, it lets the final row scroll
        /// clear of the close button.
        /// </summary>
        private System.Windows.Shapes.Rectangle m_oBelowAnswerEmptySpaceForButtons;
        /// <summary>
        /// Toggled by clicking a message button. It switches between a single summary button and
        /// the full message list when there is more than one message.
        /// </summary>
        private bool IsDisplayingMessages;
        /// <summary>
        /// The last prime list drawn. It is kept so a layout resize can redraw at the new size
        /// without recalculating the drawing.
        /// </summary>
        private ArrayList m_oLatestPrimes;
        private List<AssessmentConfiguratorMessage> m_oCurrentMessages;
        /// <summary>
        /// Set on the first layout pass. HandleClickOutsideBounds ignores clicks until then.
        /// </summary>
        private bool m_bLayoutUpdated;
        /// <summary>
        /// Bgr32 is 32 bits per pixel, so every byte count and stride in the drawing code is width
        /// × 4 per row.
        /// </summary>
        private System.Windows.Media.PixelFormat m_oPixelFormat;
        #endregion

        #region Properties
        private static ResourceDictionary AssessmentStyles { get; set; } //Static because we can share one between multiple instances of this control

        /// <summary>
        /// Static image directories set by ApplyStyles in each constructor, so the most recently
        /// built instance decides their values.
        /// </summary>
        public static string CurrentImagesDirectory { get; set; }
        public static string CurrentBrandImagesDirectory { get; set; }
        public static string CenterPointImagesDirectory { get; set; }
        private NumericDisplayParameters NumericDisplayParameters { get; set; }

        /// <summary>
        /// ID caches passed into Q&amp;A generation so repeated rebuilds reuse identifiers.
        /// SetInDECMode replaces them with empty dictionaries.
        /// </summary>
        private Dictionary<Guid, Dictionary<Guid, Guid>> WindowSetDimensionCache { get; set; }
        private Dictionary<Guid, Dictionary<int, Guid>> WindowSetStaticPropIDs { get; set; }

        private ItemBusinessLogic ItemBusinessLogic { get; set; }
        private AddFormBusinessLogic AddFormBusinessLogic { get; set; }
        private BusinessLogicLayoutQuestions BusinessLogicLayoutQuestions { get; set; }
        
        /// <summary>
        /// Product-selection section, created once and reused. UpdateQandA inserts it at index 0 of
        /// AllSections on every rebuild, and AllProductSelectionQuestionsAnswered relies on that
        /// position.
        /// </summary>
        private QuestionSectionInformation ProductSelectionSectionInformation { get; set; }
        /// <summary>
        /// Rebuilt from scratch by UpdateQandA after each applied answer. Question and section
        /// objects are then new, so older references must be found again with FindSection or
        /// FindQuestion.
        /// </summary>
        private List<QuestionSectionInformation> AllSections { get; set; }
        /// <summary>
        /// The first section whose type is Dimensions, or null. It is compared by reference to tell
        /// whether a section is the dimensions section.
        /// </summary>
        private QuestionSectionInformation DimensionsSection { get; set; }

        /// <summary>
        /// Drawings available for the current group, and the one being shown. CurrentDrawingNumber
        /// selects a drawing by DrawMeNumber; CurrentDrawingIndex holds its DisplayOrder for the
        /// previous and next buttons.
        /// </summary>
        private DrawingSectionList CurrentDrawings { get; set; }
        private DrawingSection CurrentDrawing { get; set; }
        private int CurrentDrawingNumber { get; set; }
        private int CurrentDrawingIndex { get; set; }

        /// <summary>
        /// Current navigation position. In step mode CurrentStep drives the display; in section
        /// mode CurrentSection does. CurrentQuestion is the question whose answers or text box are
        /// showing.
        /// </summary>
        private QuestionSectionInformation CurrentSection { get; set; }
        private StepInformation CurrentStep { get; set; }
        private QuestionInformation CurrentQuestion { get; set; }
        /// <summary>
        /// Question for which HandleAnswerPrompt last acted. It is used to avoid reopening the
        /// number prompt when focus returns to the same question after the prompt closes.
        /// </summary>
        private QuestionInformation LastQuestion { get; set; }

        private Dictionary<Guid, Dictionary<Guid, Guid>> WrappingQuestionCache { get; set; }
        private Dictionary<Guid, Dictionary<Guid, Guid>> WrappingCategoryCache { get; set; }

        /// <summary>
        /// Tip-to-tip dimension ID cache passed into Q&amp;A generation. SetInDECMode assigns it a
        /// fresh dictionary.
        /// </summary>
        private Dictionary<int, Guid> WindowGroupTipToTipDimensionIDs { get; set; }

        /// <summary>
        /// Preference maps handed to Q&amp;A generation. They start empty here.
        /// </summary>
        private IDictionary<string, clsPreferences> DimensionPreferences { get; set; }
        private IDictionary<string, clsPreferences> NonDimensionPreferences { get; set; }

        /// <summary>
        /// Product tree built lazily by MakeFullProductTree and kept for the life of the control.
        /// </summary>
        private ProductTreeInfo FullProductTree { get; set; }
        /// <summary>
        /// -1 means no step context. It is set only when the caller's requested step is found.
        /// </summary>
        private int ContextStepID = -1;

        /// <summary>
        /// The line produced by a successful finish. It stays null after a cancel, a read-only
        /// close or a failed save.
        /// </summary>
        public clsLineItemMaster AcceptedLine { get; set; }

        public bool ForEdit { get; set; }
        public AssessmentModes AssessmentMode { get; set; }
        /// <summary>
        /// True when, at start, no question needed stopping at, so the opening view fell back to
        /// the very first question.
        /// </summary>
        public bool AllQuestionWhereAnsweredAtStart { get; set; }
        
        /// <summary>
        /// FormIsClosed is set once finishing or cancelling completes. FormIsClosing is set when
        /// the close button is pressed, and it blocks the answer prompt from opening during close.
        /// </summary>
        public bool FormIsClosed { get; set; }
        public bool FormIsClosing { get; set; }
        private bool AnswerTextInFocus { get; set; }
        public bool FormIsAccepted { get; set; }

        /// <summary>
        /// Created unsignaled. It is set once the control finishes or is cancelled, and is also
        /// exposed as ResetEvent for the modal host.
        /// </summary>
        public ManualResetEvent FinishedResetEvent { get; set; }

        /// <summary>
        /// The messages that belong to the current section or step, filtered by ComputeMessages
        /// from the full list. RefreshMessagesList and RefreshQuestionLevelIcons read it.
        /// </summary>
        public List<AssessmentConfiguratorMessage> MessagesHoldingArea { get; set; }
        #endregion

        #region Constructors
        /// <summary>
        /// Builds the control in a fixed order: business logic objects, world logic on both groups,
        /// styles, caches, notes, Q&amp;A, and finally the first section to show. UpdateQandA must
        /// run before any lookup, because FindSection, FindStep and GetFirstAutoAdvanceQuestion
        /// read the collections it builds.
        /// </summary>
        public AssessmentConfigurator(AWindowGroup AssessmentWindowGroup, AWindowset AssessmentWindowSet, CombinedProductSelectionAndDECConfiguration ProductConfiguratorConfiguration, Guid SelectedSectionID, string SelectedSectionName, AssessmentTQSpecialColumnType SelectedSpecialColumnType, bool forEdit, AWindowGroup ConfiguredWindowGroup, IAssessmentConfiguratorController AssessmentConfiguratorController, AssessmentModes assessmentMode)
        {
            // The pixel format is set before anything else, because every later drawing buffer
            // size is derived from it.
            m_oPixelFormat = System.Windows.Media.PixelFormats.Bgr32;
            InitializeComponent();

            // Each panel is removed from the grid before being handed to a custom scroll viewer,
            // because a WPF element can have only one logical parent.
            grdMain.Children.Remove(spQuestions);
            svQuestions.SetScrollViewerContent(spQuestions);
            grdAnswerInfo.Children.Remove(wrapPanelAnswers);
            scrollViewerAnswersOrQuestions.SetScrollViewerContent(wrapPanelAnswers);
            grdSectionNavigationAndMessages.Children.Remove(spMessages);
            svMessages.SetScrollViewerContent(spMessages);

            bool touchEnabled = UIHelper.IsTouchEnabledMachine();

            this.AssessmentConfiguratorController = AssessmentConfiguratorController;
            // The controller must also implement ITouchQuoteForWindowHost; otherwise this cast
            // throws InvalidCastException and construction fails.
            HostForm = (ITouchQuoteForWindowHost)AssessmentConfiguratorController;

            // Starts unsignaled; PerformFinishLogicAsync or DoCancel sets it.
            FinishedResetEvent = new ManualResetEvent(false);

            ForEdit = forEdit;
            AssessmentMode = assessmentMode;

            // All three business-logic helpers are built from the same configuration data access
            // and app objects, so answers, product selection and layout questions work on one
            // shared data set.
            this.ItemBusinessLogic = new ItemBusinessLogic(ProductConfiguratorConfiguration.AllDataAccess, ProductConfiguratorConfiguration.ConfiguratorAppConfig, ProductConfiguratorConfiguration.CenterpointApplicationObject);
            this.AddFormBusinessLogic = new AddFormBusinessLogic(ProductConfiguratorConfiguration.AllDataAccess, ProductConfiguratorConfiguration.ConfiguratorAppObject, true);
            this.BusinessLogicLayoutQuestions = new BusinessLogicLayoutQuestions(ProductConfiguratorConfiguration.ConfiguratorAppObject, true);

            this.AssessmentWindowGroup = AssessmentWindowGroup;
            this.AssessmentWindowSet = AssessmentWindowSet;
            this.ConfiguredWindowGroup = ConfiguredWindowGroup;
            this.ConfigurationWasPreviouslyPresent = (ConfiguredWindowGroup != null);

            this.m_oProductConfiguratorConfiguration = ProductConfiguratorConfiguration;

            // World logic runs on both window groups so their limitations and drawing state are
            // current before the Q&A is generated. A soft error is shown, but construction
            // continues.
            Exception SoftError;
            if (AssessmentWindowGroup != null && AssessmentWindowSet != null)
            {
                this.PerformUpdateTheWorldLogicOnWindowGroup(AssessmentWindowGroup, false, true, out SoftError);
                if (SoftError != null) ShowErrorHandlerForm(SoftError);
            }
            if (ConfiguredWindowGroup != null)
            {
                this.PerformUpdateTheWorldLogicOnWindowGroup(ConfiguredWindowGroup, false, true, out SoftError);
                if (SoftError != null) ShowErrorHandlerForm(SoftError);
            }
            DimensionPreferences = new Dictionary<string, clsPreferences>();
            NonDimensionPreferences = new Dictionary<string, clsPreferences>();
            // If several brands share the current brand ID the last one wins; if none match,
            // m_oAssessmentBrand stays null.
            foreach (Brand oBrand in m_oProductConfiguratorConfiguration.Brands)
            {
                if (oBrand.BrandID == this.AssessmentWindowGroup.DataAccess.CurrentBrandID)
                {
                    m_oAssessmentBrand = oBrand;
                }
            }
            this.m_oBelowAnswerEmptySpaceForButtons = new System.Windows.Shapes.Rectangle();
            m_oBelowAnswerEmptySpaceForButtons.Fill = System.Windows.Media.Brushes.White;

            // Combines the display measurement type with the backend measurement type and fraction
            // tolerance. Answers are later formatted and parsed through these settings.
            ManufacturerMeasurementTypes oManufacturerMeasurementType = AssessmentWindowGroup.DataAccess.BackendMeasurementType;
            NumericDisplayParameters = new NumericDisplayParameters(m_oProductConfiguratorConfiguration.DisplayMeasurementType,
                                                                    oManufacturerMeasurementType,
                                                                    m_oProductConfiguratorConfiguration.FractionTolerance);

            IsDisplayingMessages = false;
            this.MessagesHoldingArea = new List<AssessmentConfiguratorMessage>();

            // The shared style dictionary must exist before ApplyStyles, because ApplyStyles
            // throws when AssessmentStyles is null.
            EnsureStyleDictionaryBuilt(AssessmentConfiguratorController.TitleBarColor);
            ApplyStyles(touchEnabled);

            WindowSetDimensionCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();
            WindowSetStaticPropIDs = new Dictionary<Guid, Dictionary<int, Guid>>();

            WrappingCategoryCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();
            WrappingQuestionCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();

            txtAnswerTextEntry.IsEnabled = !m_oProductConfiguratorConfiguration.ReadOnly;
            
            // When editing, the first line item of the edited master supplies the starting notes
            // and the product ID; a new line takes its product ID from the base line.
            clsLineItemMaster oEditedLIM = this.m_oProductConfiguratorConfiguration.EditedLIM;
            this.m_oEditedLI = (oEditedLIM == null) ? null : (clsLineItem)oEditedLIM.LineItems[0];
            
            if (m_oEditedLI != null)
            {
                NewNotesData = this.m_oEditedLI.LINotes;
                ProductId = oEditedLIM.TouchQuote.ProductId;
            }
            else
            {
                ProductId = m_oProductConfiguratorConfiguration.BaseLIM.TouchQuote.ProductId;
            }

            // The notes button is shown only when some note carries an image, and its icon then
            // reflects whether notes text is present.
            bool bAnyNoteHasImage = false;
            AProgrammingPoints.GetLineItemNotesForDisplay(
                this.m_oProductConfiguratorConfiguration.ProgrammingPoints,
                this.m_oProductConfiguratorConfiguration.CenterpointApplicationObject,
                this.m_oProductConfiguratorConfiguration.Quote,
                this.m_oEditedLI,
                true,
                out this.m_oNoteRuntimeInformation,
                out bAnyNoteHasImage);
            this.btnNotes.Visibility = bAnyNoteHasImage ? Visibility.Visible : Visibility.Collapsed;
            if (bAnyNoteHasImage) RefreshNotesImage();

            tbLineNumber.Text = (this.m_oProductConfiguratorConfiguration.EditedLIM != null)
                                ? string.Format(DecGraphicResources.Strings.TQ4WinEditLine, this.m_oProductConfiguratorConfiguration.EditedLIM.NumberForDisplay)
                                : DecGraphicResources.Strings.TQ4WinNewLine;

            // Builds AllSections and, for non-nomenclature groups with windows, the active steps
            // that the lookups below depend on.
            UpdateQandA();

            // Nomenclature groups use the section flow. The requested section supplies its first
            // question; if nothing is found, the first question that needs stopping at is used.
            if (AssessmentWindowGroup.IsTouchQuoteNomenclature(true))
            {
                // We need to Find the section that the user requested
                QuestionSectionInformation foundSection = null;
                QuestionInformation foundQuestion = null;
                // A requested section counts only if it yields at least one question; an empty
                // section leaves foundSection null and falls back.
                if (SelectedSectionID != Guid.Empty || !string.IsNullOrEmpty(SelectedSectionName) || SelectedSpecialColumnType != AssessmentTQSpecialColumnType.None)
                {
                    QuestionSectionInformation requestedSection = this.FindSection(SelectedSectionID, SelectedSectionName, (SelectedSpecialColumnType == AssessmentTQSpecialColumnType.DimensionColumn));
                    if (requestedSection != null)
                    {
                        foreach (QuestionInformation oQuestion in requestedSection.EnumerateQuestions())
                        {
                            foundQuestion = oQuestion;
                            foundSection = requestedSection;
                            break;
                        }
                    }
                }

                // GetFirstAutoAdvanceQuestion returns false when no question needs stopping at. In
                // that case it still hands back the very first question, and
                // AllQuestionWhereAnsweredAtStart becomes true.
                if (foundSection == null)
                {
                    // Determine the first question to display
                    AllQuestionWhereAnsweredAtStart = (this.GetFirstAutoAdvanceQuestion(out foundSection, out foundQuestion) == false);
                }
                else
                {
                    // The caller's context is stored only when the requested section was actually
                    // found, so later auto-advance keeps stopping inside it.
                    this.ContextSectionID = SelectedSectionID;
                    this.ContextSectionName = SelectedSectionName;
                    this.ContextSpecialSectionType = SelectedSpecialColumnType;
                }
                // Messages are calculated before DisplaySection, because DisplaySection calls
                // ComputeMessages with m_oCurrentMessages.
                this.m_oCurrentMessages = this.CalculateMessages(null, null);
                this.DisplaySection(foundSection, null, foundQuestion);
            }
            else
            {
                // Step flow. FindStep is given ID -1, so a step matches either by that ID or by
                // case-insensitive display name.
                StepInformation foundSectionForSteps = null;
                {
                    QuestionInformation foundQuestion = null;
                    if (SelectedSectionID != Guid.Empty || !string.IsNullOrEmpty(SelectedSectionName) || SelectedSpecialColumnType != AssessmentTQSpecialColumnType.None)
                    {
                        StepInformation requestedSection = this.FindStep(-1, SelectedSectionName);
                        if (requestedSection != null)
                        {
                            foreach (QuestionInformation oQuestion in requestedSection.Questions)
                            {
                                foundQuestion = oQuestion;
                                foundSectionForSteps = requestedSection;
                                break;
                            }
                        }
                    }

                    if (foundSectionForSteps == null)
                    {
                        // Determine the first question to display
                        AllQuestionWhereAnsweredAtStart = (this.GetFirstAutoAdvanceQuestion(out foundSectionForSteps, out foundQuestion) == false);
                    }
                    else
                    {
                        // The context stores the found step's own ID, so later lookups match by ID
                        // even if display names change.
                        this.ContextStepID = foundSectionForSteps.ID;
                        this.ContextStepName = SelectedSectionName;   
                    }
                    // As in the section branch, messages must be ready before the step is
                    // displayed.
                    this.m_oCurrentMessages = this.CalculateMessages(null, null);
                    this.DisplaySection(null, foundSectionForSteps, foundQuestion);
                }
            }
        }
        #endregion

        #region UIMethods
        /// <summary>
        /// Picks the filled or empty notes icon from whether NewNotesData is empty, and tints it
        /// white.
        /// </summary>
        private void RefreshNotesImage()
        {
            string source = "pack://application:,,,/GeneralUI;Component/resources/" + (string.IsNullOrEmpty(this.NewNotesData) ? "NoNotes" : "Notes") + ".png";
            this.btnNotes.ImageSource = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon(source, Colors.White);
        }

        /// <summary>
        /// A non-null step selects the step flow. Otherwise SectionToDisplay is used and must be
        /// non-null, since its name is read right away.
        /// </summary>
        private void DisplaySection(QuestionSectionInformation SectionToDisplay, StepInformation stepInfo, QuestionInformation QuestionToSelect)
        {
            if (stepInfo == null)
            {
                this.DisplaySectionStandard(SectionToDisplay, QuestionToSelect);
            }
            else
            {
                this.DisplaySectionSteps(stepInfo, QuestionToSelect);
            }
        }
        
        /// <summary>
        /// Rebuilds the question column for one step, shows the chosen question's answers,
        /// refreshes icons and messages, and then rebuilds the step navigation bar from
        /// _activeSteps.
        /// </summary>
        private void DisplaySectionSteps(StepInformation SectionToDisplay, QuestionInformation QuestionToSelect)
        {
            btnQuestionGroup.QuestionText = SectionToDisplay.DisplayName;
            this.CurrentStep = SectionToDisplay;

            // Old question buttons are discarded; new ones are created for the step's current
            // question objects.
            spQuestions.Children.Clear();
            int iCount = 0;
            QuestionOrQuestionGroupButton oSelectedQuestionButton = null;
            QuestionInformation FirstQuestion = null;
            QuestionOrQuestionGroupButton oFirstQuestionButton = null;
            //Iterate over all questions
            foreach (QuestionInformation QuestionInfo in SectionToDisplay.Questions)
            {
                QuestionOrQuestionGroupButton oNextQuestionControl = new QuestionOrQuestionGroupButton();
                oNextQuestionControl.IsQuestionGroup = false;
                oNextQuestionControl.Template = (ControlTemplate)this.Resources["ctrlQuestionOrQuestionGroupButton"];
                SetQuestionOrGroupStyles(oNextQuestionControl, AssessmentStyles, true);
                oNextQuestionControl.Tag = QuestionInfo;
                oNextQuestionControl.QuestionText = QuestionInfo.QuestionText;
                oNextQuestionControl.AnswerText = QuestionInfo.AnswerText;

                oNextQuestionControl.Click += new RoutedEventHandler(oNextQuestionButton_Click);
                spQuestions.Children.Add(oNextQuestionControl);
                // The first question's button is remembered for the single-question case below.
                if (FirstQuestion == null)
                {
                    FirstQuestion = QuestionInfo;
                    oFirstQuestionButton = oNextQuestionControl;
                }
                // Matching is by reference. If QuestionToSelect is not in this step, no button is
                // highlighted, but its answers are still shown.
                if (QuestionToSelect == QuestionInfo)
                {
                    oSelectedQuestionButton = oNextQuestionControl;
                }
                iCount++;
            }
            // With exactly one question, the header itself shows that question and its answer, and
            // the button is collapsed. For example, a step holding only "Color" shows "Color" and
            // its answer in the header, while a step with three questions shows the step name
            // above three buttons. With zero questions the first button is never touched.
            bool bAsGroupHeader = (iCount == 1);
            if (bAsGroupHeader)
            {
                oFirstQuestionButton.Visibility = Visibility.Collapsed;
                btnQuestionGroup.QuestionText = oFirstQuestionButton.QuestionText;
                btnQuestionGroup.AnswerText = oFirstQuestionButton.AnswerText;
            }
            btnQuestionGroup.IsSelected = bAsGroupHeader;
            SetQuestionOrGroupStyles(btnQuestionGroup, AssessmentStyles, bAsGroupHeader);
            // QuestionToSelect must be non-null here, because its text is read immediately.
            this.DisplayQuestionAnswerInformation(oSelectedQuestionButton, QuestionToSelect, this.ProductSelectionSectionInformation);
            this.RefreshQuestionLevelIcons();
            this.ComputeMessages(m_oCurrentMessages);

            // clear out section nav...
            spSectionNavigation.Children.Clear();
            foreach (SectionNavigationButton currentButton in spSectionNavigation.Children)
            {
                currentButton.Click -= new RoutedEventHandler(this.SectionNavigationButton_Click);
            }

            {
                bool pastTheCurrentSection = false;
                SectionNavigationButton scroll = null;
                int sectionIndex = 0;

                List<StepInformation> sections = _activeSteps.Steps;
                foreach (StepInformation section in sections)
                {
                    SectionNavigationButton newButton = new SectionNavigationButton();
                    // Only the first two words of a name are kept, one per line. For example,
                    // "Glass Options Extra" shows as "Glass" over "Options"; a one-word name shows
                    // as is.
                    string[] sectionNameSplit = section.DisplayName.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                    newButton.SectionName = (sectionNameSplit.Length == 0) ? string.Empty : ((sectionNameSplit.Length == 1) ? sectionNameSplit[0] : sectionNameSplit[0] + Environment.NewLine + sectionNameSplit[1]);
                    newButton.HasNext = (sectionIndex < sections.Count - 1);
                    newButton.HasPrevious = (sectionIndex > 0);

                    // The flag flips on the current step itself, so every later step gets
                    // AfterCurrent and every earlier one gets BeforeCurrent.
                    bool isCurrentSection = section == this.CurrentStep;
                    if (isCurrentSection) pastTheCurrentSection = true;
                    newButton.IsCurrent = isCurrentSection;

                    // A step counts as completed when none of its questions would stop
                    // auto-advance.
                    bool allQuestionsAnswered = true;
                    foreach (QuestionInformation qi in section.Questions)
                    {
                        if (this.StopAtQuestionForAutoAdvance(qi))
                        {
                            allQuestionsAnswered = false;
                            break;
                        }
                    }
                    newButton.IsCompleted = allQuestionsAnswered;

                    newButton.BeforeCurrent = (!isCurrentSection && !pastTheCurrentSection);
                    newButton.AfterCurrent = (!isCurrentSection && pastTheCurrentSection);

                    if (isCurrentSection) 
                        scroll = newButton;

                    newButton.Template = (ControlTemplate)this.Resources["ctSectionButton"];
                    newButton.Style = UIHelper.GetStyle(StyleTarget.Button, "SectionNavigation", AssessmentStyles);


                    newButton.Tag = section;
                    newButton.Click += new RoutedEventHandler(SectionNavigationButton_Click);
                    spSectionNavigation.Children.Add(newButton);

                    sectionIndex++;
                }

                // Scrolls the navigation so the current step's button is visible.
                if (scroll != null)
                    scroll.BringIntoView();
            }
        }

        /// <summary>
        /// Section-mode twin of DisplaySectionSteps. It iterates AllSections, and draws navigation
        /// only when there is more than one section; otherwise it shows a prompt to select a
        /// product.
        /// </summary>
        private void DisplaySectionStandard(QuestionSectionInformation SectionToDisplay, QuestionInformation QuestionToSelect)
        {
            btnQuestionGroup.QuestionText = SectionToDisplay.SectionName;
            this.CurrentSection = SectionToDisplay;

            spQuestions.Children.Clear();
            int iCount = 0;
            QuestionOrQuestionGroupButton oSelectedQuestionButton = null;
            QuestionInformation FirstQuestion = null;
            QuestionOrQuestionGroupButton oFirstQuestionButton = null;
            //Iterate over all questions
            foreach (QuestionInformation QuestionInfo in SectionToDisplay.EnumerateQuestions())
            {
                QuestionOrQuestionGroupButton oNextQuestionControl = new QuestionOrQuestionGroupButton();
                oNextQuestionControl.IsQuestionGroup = false;
                oNextQuestionControl.Template = (ControlTemplate)this.Resources["ctrlQuestionOrQuestionGroupButton"];
                SetQuestionOrGroupStyles(oNextQuestionControl, AssessmentStyles, true);
                oNextQuestionControl.Tag = QuestionInfo;
                oNextQuestionControl.QuestionText = QuestionInfo.QuestionText;
                                
                oNextQuestionControl.AnswerText = QuestionInfo.AnswerText;

                oNextQuestionControl.Click += new RoutedEventHandler(oNextQuestionButton_Click);
                spQuestions.Children.Add(oNextQuestionControl);
                if (FirstQuestion == null)
                {
                    FirstQuestion = QuestionInfo;
                    oFirstQuestionButton = oNextQuestionControl;
                }
                if (QuestionToSelect == QuestionInfo)
                {
                    oSelectedQuestionButton = oNextQuestionControl;
                }
                iCount++;
            }
            // As in step mode, a single question is promoted into the header and its own button is
            // collapsed.
            bool bAsGroupHeader = (iCount == 1);
            if (bAsGroupHeader)
            {
                oFirstQuestionButton.Visibility = Visibility.Collapsed;
                btnQuestionGroup.QuestionText = oFirstQuestionButton.QuestionText;
                btnQuestionGroup.AnswerText = oFirstQuestionButton.AnswerText;
            }
            btnQuestionGroup.IsSelected = bAsGroupHeader;
            SetQuestionOrGroupStyles(btnQuestionGroup, AssessmentStyles, bAsGroupHeader);
            this.DisplayQuestionAnswerInformation(oSelectedQuestionButton, QuestionToSelect, this.ProductSelectionSectionInformation);
            this.RefreshQuestionLevelIcons();
            this.ComputeMessages(m_oCurrentMessages);

            // clear out section nav...
            spSectionNavigation.Children.Clear();
            foreach (SectionNavigationButton currentButton in spSectionNavigation.Children)
            {
                currentButton.Click -= new RoutedEventHandler(this.SectionNavigationButton_Click);
            }

            bool pastTheCurrentSection = false;

            // When only the product-selection section exists, a prompt text block replaces the
            // navigation.
            if (AllSections.Count > 1)
            {
                SectionNavigationButton scroll = null;
                
                for (int sectionIndex = 0; sectionIndex <= AllSections.Count - 1; sectionIndex++)
                {
                    QuestionSectionInformation section = AllSections[sectionIndex];

                    SectionNavigationButton newButton = new SectionNavigationButton();
                    string[] sectionNameSplit = section.SectionName.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                    newButton.SectionName = (sectionNameSplit.Length == 0) ? string.Empty : ((sectionNameSplit.Length == 1) ? sectionNameSplit[0] : sectionNameSplit[0] + Environment.NewLine + sectionNameSplit[1]);
                    newButton.HasNext = (sectionIndex < AllSections.Count - 1);
                    newButton.HasPrevious = (sectionIndex > 0);

                    bool isCurrentSection = section == this.CurrentSection;
                    if (isCurrentSection) pastTheCurrentSection = true;
                    newButton.IsCurrent = isCurrentSection;

                    bool allQuestionsAnswered = true;
                    foreach (QuestionInformation qi in section.EnumerateQuestions())
                    {
                        if (this.StopAtQuestionForAutoAdvance(qi))
                        {
                            allQuestionsAnswered = false;
                            break;
                        }
                    }
                    newButton.IsCompleted = allQuestionsAnswered;

                    newButton.BeforeCurrent = (!isCurrentSection && !pastTheCurrentSection);
                    newButton.AfterCurrent = (!isCurrentSection && pastTheCurrentSection);

                    if (isCurrentSection) scroll = newButton;

                    newButton.Template = (ControlTemplate)this.Resources["ctSectionButton"];
                    newButton.Style = UIHelper.GetStyle(StyleTarget.Button, "SectionNavigation", AssessmentStyles);

                    newButton.Tag = section;
                    newButton.Click += new RoutedEventHandler(SectionNavigationButton_Click);
                    spSectionNavigation.Children.Add(newButton);
                }

                if (scroll != null) scroll.BringIntoView();
            }
            else
            {
                var badUXPromptForProduct = new System.Windows.Controls.TextBlock()
                {
                    Style = UIHelper.GetStyle(StyleTarget.TextBlock, "SelectProduct", AssessmentStyles),
                    Text = DecGraphicResources.Strings.PleaseSelectYourProduct
                };
                spSectionNavigation.Children.Add(badUXPromptForProduct);
            }
        }

        /// <summary>
        /// Classifies how far configuration has gone. If the group has any window the state is
        /// UnitSelection. If it has window sets but no windows, the state is ComboSelection, unless
        /// this is the layout-selection question and the given window set already holds windows
        /// (then UnitSelection). With neither, it stays NoSelection.
        /// </summary>
        private CurrentConfiguratorState DetermineState(QuestionInformation question, AWindowset windowset)
        {
            CurrentConfiguratorState currentState = CurrentConfiguratorState.NoSelection;

            // if a combo haven't been selected yet, state should be new and BusinessLogicQandA will create a AWindowset, this only needs to be changed if there is already a AWindowset
            if (this.AssessmentWindowGroup.WindowCount() > 0)
            {
                currentState = CurrentConfiguratorState.UnitSelection;
            }
            else if (this.AssessmentWindowGroup.WindowSets.Count > 0)
            {
                if (question.QuestionClass == QuestionClass.ProductSelectionLayoutSelection && windowset != null && windowset.Windows.Count > 0)
                {
                    currentState = CurrentConfiguratorState.UnitSelection;
                }
                else
                {
                    currentState = CurrentConfiguratorState.ComboSelection;
                }
            }

            return currentState;
        }

        /// <summary>
        /// The button's Tag type tells the two flows apart. Pending text is saved first. If the
        /// save rebuilt the Q&amp;A, the clicked section object is stale and is found again by ID
        /// and name; otherwise the tag is used directly. The section context is cleared, and the
        /// first question of the new section is shown.
        /// </summary>
        private async void SectionNavigationButton_Click(object sender, RoutedEventArgs e)
        {
            string sSectionName;
            if (((SectionNavigationButton)sender).Tag is QuestionSectionInformation)
            {
                QuestionSectionInformation oChosenSection = (QuestionSectionInformation)((SectionNavigationButton)sender).Tag;
                if (oChosenSection != this.CurrentSection)
                {
                    // ID, name and dimension flag are captured before saving, because saving can
                    // replace every section object.
                    Guid gSectionID = oChosenSection.UniqueIdentifier;
                    sSectionName = oChosenSection.SectionName;
                    bool IsDimensionsSection = (oChosenSection == this.DimensionsSection);
                    var tskSaveText = TrySaveTextEntryFieldAsync();
                    var result = await tskSaveText;
                    bool bRet = result.Item1;
                    // Item1 is false only when the text box held a changed value that made no
                    // change when applied; navigation then stops so the user stays on that entry.
                    if (bRet == false) return;
                    QuestionSectionInformation foundSection = null;
                    if (result.Item2 == true)
                    {
                        foundSection = this.FindSection(gSectionID, sSectionName, IsDimensionsSection);
                    }
                    else
                    {
                        foundSection = oChosenSection;
                    }

                    if (foundSection != null)
                    {
                        RevertSectionSpecificAutoAdvanceBehavior();

                        QuestionInformation firstQuestion = null;
                        foreach (QuestionInformation question in foundSection.EnumerateQuestions())
                        {
                            firstQuestion = question;
                            break;
                        }
                        this.DisplaySection(foundSection, null, firstQuestion);
                    }
                }
            }
            else
            {
                // Step-mode path; the step is found again by ID and then by name when the save
                // refreshed the Q&A.
                StepInformation oChosenSection = (StepInformation)((SectionNavigationButton)sender).Tag;
                if (oChosenSection != this.CurrentStep)
                {
                    int gSectionID = oChosenSection.ID;
                    sSectionName = oChosenSection.DisplayName;
                    var tskSaveText = TrySaveTextEntryFieldAsync();
                    var result = await tskSaveText;
                    bool bRet = result.Item1;
                    if (bRet == false) return;
                    StepInformation foundSection = null;
                    if (result.Item2 == true)
                    {
                        foundSection = this.FindStep(gSectionID, sSectionName);
                    }
                    else
                    {
                        foundSection = oChosenSection;
                    }

                    if (foundSection != null)
                    {
                        RevertSectionSpecificAutoAdvanceBehavior();

                        QuestionInformation firstQuestion = null;
                        foreach (QuestionInformation question in foundSection.Questions)
                        {
                            firstQuestion = question;
                            break;
                        }
                        this.DisplaySectionSteps(foundSection, firstQuestion);
                    }
                }
            }
        }

        /// <summary>
        /// Clears both the section and the step context, so auto-advance stops only at questions
        /// that need an answer.
        /// </summary>
        private void RevertSectionSpecificAutoAdvanceBehavior()
        {
            this.ContextSectionID = Guid.Empty;
            this.ContextSectionName = string.Empty;
            this.ContextStepID = -1;
            this.ContextStepName = string.Empty;
            this.ContextSpecialSectionType = AssessmentTQSpecialColumnType.None;
        }

        /// <summary>
        /// Builds style keys by name. DisplayAsQuestion true gives "QuestionNameSelected",
        /// "QuestionNameNotSelected", "QuestionAnswer", and rows "Question" and "QuestionSpacing";
        /// false gives the matching "Group" keys.
        /// </summary>
        private void SetQuestionOrGroupStyles(QuestionOrQuestionGroupButton Button, ResourceDictionary Styles, bool DisplayAsQuestion)
        {
            Button.Style = UIHelper.GetStyle(StyleTarget.Button, "QuestionOrGroup", AssessmentStyles);
            Button.ImageStyle = UIHelper.GetStyle(StyleTarget.Image, "QuestionOrGroup", AssessmentStyles);
            
            Button.QuestionTextStyleSelected = UIHelper.GetStyle(StyleTarget.TextBlock, (DisplayAsQuestion ? "QuestionName" : "GroupName") + "Selected", AssessmentStyles);
            Button.QuestionTextStyleNotSelected = UIHelper.GetStyle(StyleTarget.TextBlock, (DisplayAsQuestion ? "QuestionName" : "GroupName") + "NotSelected", AssessmentStyles);

            Button.AnswerTextStyle = UIHelper.GetStyle(StyleTarget.TextBlock, DisplayAsQuestion ? "QuestionAnswer" : "GroupAnswer", AssessmentStyles);

            Button.AnswerRowStyle = UIHelper.GetStyle(StyleTarget.RowDefinition, DisplayAsQuestion ? "Question" : "Group", AssessmentStyles);
            Button.SpacingRowStyle = UIHelper.GetStyle(StyleTarget.RowDefinition, DisplayAsQuestion ? "QuestionSpacing" : "GroupSpacing", AssessmentStyles);
        }

        /// <summary>
        /// Switches to another question. Pending text is saved first. If that rebuilt the Q&amp;A,
        /// the question is found again and its whole section or step is redisplayed; otherwise only
        /// the answer panel changes to the clicked question.
        /// </summary>
        private async void oNextQuestionButton_Click(object sender, RoutedEventArgs e)
        {
            QuestionOrQuestionGroupButton oQuestionButton = (QuestionOrQuestionGroupButton)sender;
            if (oQuestionButton.Tag is QuestionInformation)
            {
                QuestionInformation oQuestion = (QuestionInformation)oQuestionButton.Tag;
                if (oQuestion != null)
                {
                    if (oQuestion != CurrentQuestion)
                    {
                        // Section name and dimension flag are taken before saving, since
                        // FindQuestion needs the values from before the rebuild.
                        bool IsDimension;
                        string sSectionName;
                        if (this._activeSteps == null)
                        {
                            IsDimension = (this.CurrentSection == this.DimensionsSection);
                            sSectionName = this.CurrentSection.SectionName;
                        }
                        else
                        {
                            IsDimension = false;
                            sSectionName = this.CurrentStep.DisplayName;
                        }
                        var tskSaveText = TrySaveTextEntryFieldAsync();
                        var result = await tskSaveText;
                        bool bRet = result.Item1;
                        if (bRet == false) return;
                        if (result.Item2 == true)
                        {
                            QuestionSectionInformation newSection;
                            StepInformation sameStep;
                            oQuestion = this.FindQuestion(oQuestion.UniqueIdentifier, IsDimension, oQuestion.QuestionClass, oQuestion.QuestionText, sSectionName, oQuestion.Windowset, out newSection, out sameStep);
                            if (oQuestion != null)
                            {
                                this.DisplaySection(newSection, sameStep, oQuestion);
                            }
                        }
                        else
                        {
                            this.DisplayQuestionAnswerInformation(oQuestionButton, oQuestion, this.ProductSelectionSectionInformation);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Fills the answer area for one question. Integer and Float types get the text box. The
        /// class numbered 501, or any other typed question, gets the answer tiles. An untyped
        /// question of another class gets neither. The chosen button is highlighted, and
        /// CurrentQuestion is updated last.
        /// </summary>
        private void DisplayQuestionAnswerInformation(QuestionOrQuestionGroupButton QuestionButton, QuestionInformation Question, QuestionSectionInformation SectionToDisplay)
        {
            this.tbCurrentQuestionName.Text = Question.QuestionText;
            bool DisplayTextField = (Question.QuestionType != null && (Question.QuestionType == QuestionTypes.Integer || Question.QuestionType == QuestionTypes.Float));
            this.txtAnswerTextEntry.Visibility = (DisplayTextField) ? Visibility.Visible : Visibility.Collapsed;
            this.tbCurrentQuestionName.Visibility = (DisplayTextField) ? Visibility.Visible : Visibility.Collapsed;

            QuestionInformation oWrappingQuestion = null;
            bool DisplayMultiChoiceList;
            // Class 501 always shows tiles, even when its type is numeric, so both the text box
            // and the tiles can be visible together.
            if ((int)Question.QuestionClass == 501)
            {
                oWrappingQuestion = Question;
                DisplayMultiChoiceList = true;
            }
            else
            {
                if (Question.QuestionType == null)
                {
                    DisplayMultiChoiceList = false;
                }
                else
                {
                    if (DisplayTextField)
                    {
                        DisplayMultiChoiceList = false;
                    }
                    else
                    {
                        oWrappingQuestion = Question;
                        DisplayMultiChoiceList = true;
                    }
                }
            }
            this.scrollViewerAnswersOrQuestions.Visibility = DisplayMultiChoiceList ? Visibility.Visible : Visibility.Collapsed;
            this.wrapPanelAnswers.Children.Clear();

            bool MultiChoiceIsProductSelection;
            // Product-selection tiles come from the product tree instead of the ordinary answer
            // list.
            if ((int)Question.QuestionClass == 501 || BusinessLogicNomenclature.AssessmentQuestionIsProductSelection(Question.Question, this.AssessmentWindowGroup))
            {
                MultiChoiceIsProductSelection = true;
            }
            else
            {
                MultiChoiceIsProductSelection = false;
            }
            // The combo warning is shown when the current step has ID 0, the brand is not
            // nomenclature, and the group holds more than one window set.
            bool bTwoCombosInEditMode = (this.CurrentStep != null && this.CurrentStep.ID == 0
                && AssessmentWindowGroup.DataAccess.IsNomenclatureBrand == false
                && AssessmentWindowGroup.WindowSets.Count > 1);
            this.tbComboUnitsWarning.Visibility = (bTwoCombosInEditMode) ? Visibility.Visible : Visibility.Collapsed;

            // Loads the filtered answer into the box and selects it. Focus is requested on the
            // next layout pass, after the box has been laid out following its visibility change;
            // the handler removes itself so it runs once.
            if (DisplayTextField)
            {
                this.txtAnswerTextEntry.Text = this.GetAllowedCharactersFromAnswer(Question.AnswerText);
                this.txtAnswerTextEntry.SelectAll();
                this.txtAnswerTextEntry.IsEnabled = !Question.IsLocked;
                EventHandler dOnLayoutUpdated = null;
                dOnLayoutUpdated = new EventHandler((a, b) =>
                    {
                        this.txtAnswerTextEntry.LayoutUpdated -= dOnLayoutUpdated;
                        Keyboard.Focus(txtAnswerTextEntry);
                    });
                this.txtAnswerTextEntry.LayoutUpdated += dOnLayoutUpdated;
                
            }
            else
            {
                UIHelper.HideTouchKeyboard();
            }

            if (DisplayMultiChoiceList)
            {
                AnswerTag selectedAnswerTag = null;
                bool DisplayUnansweredAnswer = AssessmentWindowGroup.ParadigmPlusAppConfig.DisplayUnansweredAnswer;
                bool CreateDummyAnswerTags = false;
                List<AssessmentConfiguratorMultiChoiceAnswer> CreatedMultiChoiceAnswers = new List<AssessmentConfiguratorMultiChoiceAnswer>();

                AnswerTagList newAnswers;
                // Non-nomenclature product selection gets its answers and selected tag from the
                // product tree, limited by SectionToDisplay.
                if (MultiChoiceIsProductSelection == true && AssessmentWindowGroup.DataAccess.IsNomenclatureBrand == false)
                {
                    // Not using this right now
                    CurrentConfiguratorState currentState = this.DetermineState(oWrappingQuestion, this.AssessmentWindowSet);
                    List<QuickCode> productSelectionQuickCodes = new List<QuickCode>();

                    newAnswers = ItemBusinessLogic.GetAnswersForProductSelectionQuestion(oWrappingQuestion, out selectedAnswerTag, this.FullProductTree, productSelectionQuickCodes, m_oProductConfiguratorConfiguration.AllDataAccess, SectionToDisplay);
                }
                else
                {
                    // Other questions get their answers from BusinessLogicQandA, with no dummy
                    // tags and with the unanswered choice shown only if the app config asks for
                    // it.
                    newAnswers = new AnswerTagList(BusinessLogicQandA.GetAnswersForQuestion(oWrappingQuestion, out selectedAnswerTag, DisplayUnansweredAnswer, this.NumericDisplayParameters, this.AssessmentWindowGroup, CreateDummyAnswerTags, m_oProductConfiguratorConfiguration.AllDataAccess));
                }
                
                foreach (AnswerTag oNextAnswerTag in newAnswers)
                {
                    AssessmentConfiguratorMultiChoiceAnswer oNextAnswerControl = new AssessmentConfiguratorMultiChoiceAnswer();
                    oNextAnswerControl.Click += new RoutedEventHandler(oNextAnswerControl_Click);
                    oNextAnswerControl.Template = (ControlTemplate)this.Resources["ctrlAssessmentConfiguratorMultiChoiceAnswer"];
                    oNextAnswerControl.SetStyles(AssessmentStyles);
                    oNextAnswerControl.AnswerTag = oNextAnswerTag;
                    
                    // Measured once from three "lg" lines, which contain both a tall and a
                    // descending letter. This caps every tile's text at three full lines in that
                    // tile's font.
                    if (!this.m_dAnswerMaxTextHeight.HasValue)
                    {
                        this.m_dAnswerMaxTextHeight = new System.Windows.Media.FormattedText(
                            "lg" + Environment.NewLine + "lg" + Environment.NewLine + "lg"
                            , System.Globalization.CultureInfo.CurrentCulture
                            , System.Windows.FlowDirection.LeftToRight
                            , new Typeface((System.Windows.Media.FontFamily)oNextAnswerControl.GetValue(Control.FontFamilyProperty) 
                                        , (System.Windows.FontStyle)oNextAnswerControl.GetValue(Control.FontStyleProperty) 
                                        , (System.Windows.FontWeight)oNextAnswerControl.GetValue(Control.FontWeightProperty) 
                                        , (System.Windows.FontStretch)oNextAnswerControl.GetValue(Control.FontStretchProperty))
                            , (double)oNextAnswerControl.GetValue(Control.FontSizeProperty)
                            , System.Windows.Media.Brushes.Black).Height;
                    }
                    oNextAnswerControl.TextMaxHeight = m_dAnswerMaxTextHeight.Value;

                    // In read-only mode, only the tile matching the current answer keeps a cursor,
                    // signalling that the other tiles do nothing.
                    if (m_oProductConfiguratorConfiguration.ReadOnly && !string.Equals(oNextAnswerTag.AnswerText, Question.AnswerText))
                    {
                        oNextAnswerControl.Cursor = null;
                    }
                    // When the text box is also showing (class 501 with a numeric type), selection
                    // is by matching answer text; otherwise it is by identity with the tag the
                    // answer query returned.
                    if (DisplayTextField)
                    {
                        oNextAnswerControl.Selected = string.Equals(oNextAnswerTag.AnswerText, Question.AnswerText);
                    }
                    else
                    {
                        oNextAnswerControl.Selected = (oNextAnswerTag == selectedAnswerTag);
                    }

                    string sAnswer = oNextAnswerTag.AnswerText;

                    // For nomenclature product selection with auto-build on, each tile gets a
                    // second line with the match count from SetNomenclatureResultCount, when one
                    // is returned.
                    if (MultiChoiceIsProductSelection == true 
                        && AssessmentWindowGroup.DataAccess.IsNomenclatureBrand == true
                        && this.m_oProductConfiguratorConfiguration.ConfiguratorAppConfig.AutoBuildAssessmentConfiguration)
                    {
                        bool isExactResult;
                        string resultCountString;
                        
                        UXConfiguratorControl.SetNomenclatureResultCount(Question, oNextAnswerControl.AnswerTag, AssessmentWindowGroup, null, m_oProductConfiguratorConfiguration.AllDataAccess, NomenclatureRoles.ExactMatch, out isExactResult, out resultCountString);
                        if (resultCountString != null)
                            sAnswer = sAnswer + Environment.NewLine + resultCountString;
                    }

                    oNextAnswerControl.Text = sAnswer;
                    wrapPanelAnswers.Children.Add(oNextAnswerControl);
                    CreatedMultiChoiceAnswers.Add(oNextAnswerControl);
                }

                // Images are loaded only after every tile exists.
                foreach (AssessmentConfiguratorMultiChoiceAnswer x in CreatedMultiChoiceAnswers)
                {
                    DisplayImageInForeground(x);
                }
            }
            // The spacer always goes last and starts collapsed; UserControl_LayoutUpdated decides
            // later whether it is needed.
            if (wrapPanelAnswers.Children.Count > 0)
            {
                wrapPanelAnswers.Children.Add(this.m_oBelowAnswerEmptySpaceForButtons);
                this.m_oBelowAnswerEmptySpaceForButtons.Visibility = Visibility.Collapsed;
            }

            // Only the button passed in is highlighted; a null button leaves all of them
            // unselected.
            foreach (QuestionOrQuestionGroupButton oNextChildControl in spQuestions.Children)
            {
                oNextChildControl.IsSelected = (oNextChildControl == QuestionButton);
            }

            // Answer handlers and text saving read CurrentQuestion, so it changes only after the
            // panel matches it.
            this.CurrentQuestion = Question;

            this.scrollViewerAnswersOrQuestions.ScrollViewer.ScrollToVerticalOffset(0);
        }

        private async void oNextAnswerControl_Click(object sender, RoutedEventArgs e)
        {
            AssessmentConfiguratorMultiChoiceAnswer oNextAnswerControl = (AssessmentConfiguratorMultiChoiceAnswer)sender;

            await AnswerMultiChoiceQuestion(oNextAnswerControl);
        }
        
        /// <summary>
        /// Applies the clicked tile. The question and section header are stored first, because
        /// applying rebuilds the Q&amp;A. In read-only mode nothing is applied, and auto-advance
        /// happens only when the clicked answer equals the current one. Otherwise the work runs on
        /// a worker thread, followed by auto-advance, messages and drawing on the UI thread. Always
        /// returns true.
        /// </summary>
        private async Task<bool> AnswerMultiChoiceQuestion(AssessmentConfiguratorMultiChoiceAnswer SelectedAnswer)
        {
            bool SelectedAnswerIsSelected;
            AnswerTag oSelectedAnswerTag;
            AssessmentQuestionInfoForReselection oQuestionInfoForReselection = new AssessmentQuestionInfoForReselection();
            oQuestionInfoForReselection.QuestionInformation = this.CurrentQuestion;
            if (this._activeSteps == null)
            {
                oQuestionInfoForReselection.SectionHeaderText = this.CurrentSection.SectionName;
                oQuestionInfoForReselection.SectionIsDimensions = (this.CurrentSection.SectionType == QuestionSectionType.Dimensions);
            }
            else
            {
                oQuestionInfoForReselection.SectionHeaderText = this.CurrentStep.DisplayName;
            }
            List<AssessmentConfiguratorMessage> oCalculatedMessages = null;
            ArrayList oDrawingPrimes = null;
            QuestionInformation questionAfterChange;
            QuestionSectionInformation sectionAfterChange;
            StepInformation stepAfterChange;
            bool doAutoAdvance;
            if (this.m_oProductConfiguratorConfiguration.ReadOnly)
            {
                doAutoAdvance = string.Equals(this.CurrentQuestion.AnswerText, SelectedAnswer.AnswerTag.AnswerText);
                questionAfterChange = this.CurrentQuestion;
                sectionAfterChange = this.CurrentSection;
                stepAfterChange = this.CurrentStep;
            }
            else
            {
                // The tile's properties are read on the UI thread before Task.Run, because WPF
                // controls may only be touched from the thread that created them.
                SelectedAnswerIsSelected = SelectedAnswer.Selected;
                oSelectedAnswerTag = SelectedAnswer.AnswerTag;

                AssessmentConfiguratorController.ShowThreadedMessage(DecGraphicResources.Strings.TQ4WinApplyingAnswer);

                Exception SoftError;
                // Results travel back in an eight-slot array: 0 question, 1 section, 2
                // auto-advance, 3 soft error, 4 messages, 5 primes, 6 thrown exception, 7 step. On
                // an exception, slot 2 is set to false so the bool unboxing below still works.
                object[] oResult = await Task.Run(() =>
                        {
                            object[] returnState = new object[8];
                            try
                            {
                                QuestionInformation sameQuestion;
                                StepInformation sameStep;
                                QuestionSectionInformation sameSection;
                                bool autoAdvance;
                                Exception softError;
                                List<AssessmentConfiguratorMessage> messages;
                                ArrayList primes;
                                MultiChoiceQuestionApplyAnswerBackgroundLogic(SelectedAnswerIsSelected, oSelectedAnswerTag, oQuestionInfoForReselection, out autoAdvance, out sameQuestion, out sameSection, out softError, out messages, out primes, out sameStep);
                                returnState[0] = sameQuestion;
                                returnState[1] = sameSection;
                                returnState[2] = autoAdvance;
                                returnState[3] = softError;
                                returnState[4] = messages;
                                returnState[5] = primes;
                                returnState[6] = null;
                                returnState[7] = sameStep;
                            }
                            catch (Exception ex)
                            {
                                returnState[0] = null;
                                returnState[1] = null;
                                returnState[2] = false;
                                returnState[3] = null;
                                returnState[4] = null;
                                returnState[5] = null;
                                returnState[6] = ex;
                                returnState[7] = null;
                            }
                            return returnState;
                        });

                questionAfterChange = (QuestionInformation)oResult[0];
                sectionAfterChange = (QuestionSectionInformation)oResult[1];
                doAutoAdvance = (bool)oResult[2];
                SoftError = (Exception)oResult[3];
                oCalculatedMessages = (List<AssessmentConfiguratorMessage>)oResult[4];
                oDrawingPrimes = (ArrayList)oResult[5];
                Exception criticalError = (Exception)oResult[6];
                stepAfterChange = (StepInformation)oResult[7];

                AssessmentConfiguratorController.HideThreadedMessage();

                // A soft error is shown in preference to a thrown exception when both exist.
                if (SoftError != null || criticalError != null)
                {
                    ShowErrorHandlerForm(SoftError ?? criticalError);
                }
            }

            // Auto-advance chooses the step or section variant from whether step mode is active
            // after the rebuild.
            if (doAutoAdvance)
            {
                if (this._activeSteps == null)
                {
                    await AutoAdvanceFromSpecifiedQuestionAsync(questionAfterChange, sectionAfterChange, true);
                }
                else
                {
                    await AutoAdvanceFromSpecifiedQuestionForStepsAsync(questionAfterChange, stepAfterChange, true);
                }
            }

            // These run after auto-advance, so the freshly calculated messages replace those
            // DisplaySection showed from the older m_oCurrentMessages.
            if (oCalculatedMessages != null)
            {
                this.ComputeMessages(oCalculatedMessages);
            }
            if (oDrawingPrimes != null)
            {
                this.UpdateDrawing(oDrawingPrimes);  
            }

            return true;
        }

        /// <summary>
        /// Regenerates AllSections. If the window set has windows, it works out selected objects
        /// and visual indicators, builds generation parameters from the caches, and generates
        /// either assessment or DEC-mode sections. For non-nomenclature it also prepends product
        /// selection and recomputes the active steps. Without windows, only the product-selection
        /// section exists.
        /// </summary>
        private void UpdateQandA()
        {
            if (this.AssessmentWindowSet != null &&
                this.AssessmentWindowSet.Windows.Count > 0)
            {
                // Looks like we have an updated assessment set
                List<Guid> oExpandedQuestionGroupIDs;
                List<Guid> oExpandedQuestionIDs;
                WindowList oSelectedWindows;
                List<Guid> oExpandedDecModeMulls;
                MullList oExpandedMultilineMulls;
                List<Guid> oSelectedMullIDs;
                MullList oAllMulls;

                // The selections computed here feed both the visual-indicator step and the
                // generation parameters below.
                BusinessLogicQandA.DetermineSelectedObjects(false,
                    this.AssessmentWindowGroup,
                    null,
                    out oExpandedQuestionGroupIDs,
                    out oExpandedQuestionIDs,
                    out oSelectedWindows,
                    out oExpandedDecModeMulls,
                    out oExpandedMultilineMulls,
                    out oSelectedMullIDs,
                    out oAllMulls);
                Dictionary<Guid, VisualIndicator> oWindowShowOnDrawing;
                Dictionary<AWindow, VisualIndicator> oSelectedWindowDisplay;
                Dictionary<AWindowset, VisualIndicator> oWindowsetDisplay;
                BusinessLogicQandA.DetermineVisualIndicators(out oWindowShowOnDrawing, out oSelectedWindowDisplay, out oWindowsetDisplay, oSelectedWindows, oExpandedMultilineMulls, oAllMulls);
                GenerateDecModeQandAParams oParams = new GenerateDecModeQandAParams(oExpandedQuestionGroupIDs,
                        oSelectedWindows,
                        this.AssessmentWindowGroup,
                        this.DimensionPreferences,
                        this.NonDimensionPreferences,
                        this.WindowGroupTipToTipDimensionIDs,
                        true,
                        oExpandedQuestionIDs,
                        this.WindowSetStaticPropIDs,
                        this.NumericDisplayParameters,
                        this.WindowSetDimensionCache,
                        new List<Guid>(),
                        oSelectedWindowDisplay,
                        oWindowShowOnDrawing,
                        oExpandedMultilineMulls,
                        oAllMulls,
                        new Dictionary<int, Guid>(),
                        new Dictionary<int, Guid>(),
                        -1,
                        this.WrappingQuestionCache,
                        this.WrappingCategoryCache,
                        m_oProductConfiguratorConfiguration.User,
                        false,// we get default prefs already
                        false,// OnlyFillWndInfoWrapping should always be false in the graphical configurator.
                        false,
                        false, // Don't use answer temno
                        false, // Don't use add remove prefs
                        false // Don't use QC template prefs
                        );
                if (this.AssessmentWindowGroup.DataAccess.IsNomenclatureBrand)
                {
                    this.AllSections = BusinessLogicQandA.GenerateAssessmentQandA(oParams);
                }
                else
                {
                    this.AllSections = BusinessLogicQandA.GenerateDECModeQandA(oParams);
                }

                // Found again on every rebuild, because the section objects are new.
                this.DimensionsSection = null;
                foreach (QuestionSectionInformation section in this.AllSections)
                {
                    if (section.SectionType == QuestionSectionType.Dimensions)
                    {
                        this.DimensionsSection = section;
                        break;
                    }
                }
                if (this.AssessmentWindowGroup.DataAccess.IsNomenclatureBrand == false)
                {
                    this.MakeFullProductTree();
                    // Built only once; every later rebuild inserts the same object at index 0.
                    if (this.ProductSelectionSectionInformation == null)
                    {
                        this.ProductSelectionSectionInformation = this.CreateProductSelectionSection(FullProductTree.ProductTree, this.ProductSelectionSectionInformation == null);
                    }
                    this.AllSections.Insert(0, this.ProductSelectionSectionInformation);

                    // Possible steps stay cached until product selection changes the window set or
                    // SetInDECMode reloads them.
                    if (this._possibleStepSet == null)
                    {
                        this._possibleStepSet = BusinessLogicDEC.GetStepsForConfiguration(this.AssessmentWindowGroup, null, this.ProductId);
                    }
                    // Active steps are recomputed from the new sections each time, so step
                    // questions are the same objects as those in AllSections.
                    this._activeSteps = StepHelper.GetActiveStepsFromQandA(this.AllSections, this._possibleStepSet, true, null);

                    // The step with ID 0 becomes current only when none has been chosen yet.
                    if (this.CurrentStep == null)
                    {
                        this.CurrentStep = this._activeSteps.GetStepByID(0);
                    }
                }
            }
            else
            {
                this.MakeFullProductTree();
                if (this.ProductSelectionSectionInformation == null)
                {
                    this.ProductSelectionSectionInformation = this.CreateProductSelectionSection(FullProductTree.ProductTree, this.ProductSelectionSectionInformation == null);
                }
                this.AllSections = new List<QuestionSectionInformation>();
                this.AllSections.Add(this.ProductSelectionSectionInformation);
            }
        }

        /// <summary>
        /// Passing true sends null as the existing section, so a fresh section is built; false
        /// refreshes the stored one. The window-present flag is WindowCount() &gt; 0.
        /// </summary>
        private QuestionSectionInformation CreateProductSelectionSection(TreeNodeList ProductTreeToUse, bool CreateNewProductSelectionSection)
        {
            return BusinessLogicQandA.RefreshProductSelectionQuestions(CreateNewProductSelectionSection ? null : this.ProductSelectionSectionInformation,
                                                                       ProductTreeToUse,
                                                                       (AssessmentWindowGroup.WindowCount() > 0),
                                                                       false,
                                                                       this.AssessmentWindowSet,
                                                                       0,
                                                                       this.AssessmentWindowGroup, m_oProductConfiguratorConfiguration.AllDataAccess,
                                                                       false,
                                                                       0,
                                                                       0);
        }

        /// <summary>
        /// Builds the product tree once. The restriction map depends on whether this is an edit or
        /// a new line; it filters the tree and is stored with it in ProductTreeInfo.
        /// </summary>
        private void MakeFullProductTree()
        {
            if (this.FullProductTree == null)
            {
                bool oRestrictedNodeFound;
                Dictionary<int, HashSet<int>> restrictionForTouchQuote = ConfigurationSessionHelper.GetRestrictToWindowSetsForTouchQuote(true,
                                                  m_oProductConfiguratorConfiguration,
                                                  this.ForEdit ? ConfigurationSessionContexts.LinkedProductSelection_Assessment_EditModeLine : ConfigurationSessionContexts.LinkedProductSelection_Assessment_NewLine,
                                                  AssessmentWindowGroup,
                                                  AssessmentWindowGroup.DataAccess.IsNomenclatureBrand == false,
                                                  this.ProductId,
                                                  out oRestrictedNodeFound);
                TreeNodeList newTreeNodeList = ItemBusinessLogic.GetProductTree(m_oProductConfiguratorConfiguration.Token, false, true, false, restrictionForTouchQuote, false, oRestrictedNodeFound, 0);

                this.FullProductTree = ProductTreeInfo.CreateForMainConfiguratorDecMode(newTreeNodeList, restrictionForTouchQuote);
            }
        }

        /// <summary>
        /// Scans sections and questions in order and returns the first question
        /// StopAtQuestionForAutoAdvance accepts, with true. If none is accepted, it returns the
        /// very first question and false; empty input gives nulls and false. For example, with A{q1
        /// answered} and B{q2 unanswered} the result is B, q2, true, and with everything answered
        /// it is A, q1, false.
        /// </summary>
        public bool GetFirstAutoAdvanceQuestion(out QuestionSectionInformation Section, out QuestionInformation Question)
        {
            QuestionSectionInformation FirstSection = null;
            QuestionInformation FirstQuestion = null;
            Section = null;
            Question = null;
            foreach (QuestionSectionInformation oNextSection in this.AllSections)
            {
                foreach (QuestionInformation oNextQuestion in oNextSection.EnumerateQuestions())
                {
                    if (FirstQuestion == null)
                    {
                        FirstSection = oNextSection;
                        FirstQuestion = oNextQuestion;
                    }
                    if (this.StopAtQuestionForAutoAdvance(oNextQuestion))
                    {
                        Section = oNextSection;
                        Question = oNextQuestion;
                        break;
                    }
                }
                if (Question != null)
                {
                    break;
                }
            }

            if (Question == null)
            {
                Section = FirstSection;
                Question = FirstQuestion;
                return false;
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// The same search over _activeSteps.Steps, so it needs step mode to be active.
        /// </summary>
        public bool GetFirstAutoAdvanceQuestion(out StepInformation Section, out QuestionInformation Question)
        {
            StepInformation FirstSection = null;
            QuestionInformation FirstQuestion = null;
            Section = null;
            Question = null;
            foreach (StepInformation oNextSection in this._activeSteps.Steps)
            {
                foreach (QuestionInformation oNextQuestion in oNextSection.Questions)
                {
                    if (FirstQuestion == null)
                    {
                        FirstSection = oNextSection;
                        FirstQuestion = oNextQuestion;
                    }
                    if (this.StopAtQuestionForAutoAdvance(oNextQuestion))
                    {
                        Section = oNextSection;
                        Question = oNextQuestion;
                        break;
                    }
                }

                if (Question != null)
                {
                    break;
                }
            }

            if (Question == null)
            {
                Section = FirstSection;
                Question = FirstQuestion;
                return false;
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// Finds a question again after a rebuild, in up to three passes. First it tries GUID plus
        /// question text, then GUID alone, then text with section rules. Dimension questions are
        /// looked for only in DimensionsSection. The step holding the result is also returned when
        /// step sets exist. Returns null when nothing matches.
        /// </summary>
        public QuestionInformation FindQuestion(Guid GuidIdentifier, bool IsDimension, QuestionClass QuestionClass, string QuestionDisplayName, string SectionHeader, AWindowset Windowset, out QuestionSectionInformation FoundSection, out StepInformation oSameStep)
        {
            QuestionInformation requestedQuestion = null;
            FoundSection = null;
            // An empty GUID skips straight to the text-based pass.
            if (GuidIdentifier != Guid.Empty)
            {
                foreach (QuestionSectionInformation oNextSection in this.AllSections)
                {
                    foreach (QuestionInformation oNextQuestion in oNextSection.EnumerateQuestions())
                    {
                        if (oNextQuestion.UniqueIdentifier == GuidIdentifier && oNextQuestion.QuestionText == QuestionDisplayName)
                        {
                            FoundSection = oNextSection;
                            requestedQuestion = oNextQuestion;
                            break;
                        }
                    }
                    if (requestedQuestion != null) break;
                }
                // Falls back to GUID alone when the text changed, for example after a numeric
                // answer changed a displayed label.
                if (requestedQuestion == null)
                {
                    foreach (QuestionSectionInformation oNextSection in this.AllSections)
                    {
                        foreach (QuestionInformation oNextQuestion in oNextSection.EnumerateQuestions())
                        {
                            if (oNextQuestion.UniqueIdentifier == GuidIdentifier)
                            {
                                FoundSection = oNextSection;
                                requestedQuestion = oNextQuestion;
                                break;
                            }
                        }
                        if (requestedQuestion != null) break;
                    }
                }
            }
            if (requestedQuestion == null)
            {
                foreach (QuestionSectionInformation oNextSection in this.AllSections)
                {
                    bool IsDimensionSection = (oNextSection == this.DimensionsSection);
                    foreach (QuestionInformation oNextQuestion in oNextSection.EnumerateQuestions())
                    {
                        if (IsDimension)
                        {
                            if (IsDimensionSection)
                            {
                                // Don't check only the display name, because if both windowsets exist they have the same backend name but different question class
                                if (QuestionClassStatic.IsWindowSetDimensionType(oNextQuestion.QuestionClass))
                                {
                                    // Window-set dimension questions must match class, text and
                                    // the window set's name, so Windowset must be non-null on this
                                    // path.
                                    if (oNextQuestion.QuestionClass == QuestionClass && QuestionDisplayName == oNextQuestion.QuestionText && Windowset.Name == oNextQuestion.Windowset.Name)
                                    {
                                        requestedQuestion = oNextQuestion;
                                    }
                                }
                                else if ((string.IsNullOrEmpty(SectionHeader) || SectionHeader == oNextSection.SectionName) && QuestionDisplayName == oNextQuestion.QuestionText)
                                {
                                    requestedQuestion = oNextQuestion;
                                }
                            }
                        }
                        else if (string.IsNullOrEmpty(SectionHeader) || SectionHeader == oNextSection.SectionName)
                        {
                            if (QuestionDisplayName == oNextQuestion.QuestionText)
                            {
                                requestedQuestion = oNextQuestion;
                            }
                        }
                        if (requestedQuestion != null)
                        {
                            FoundSection = oNextSection;
                            break;
                        }
                    }
                    if (requestedQuestion != null) break;
                }
            }
            // A step is found only when both the active and possible step sets exist; otherwise
            // oSameStep stays null.
            oSameStep = null;
            if (requestedQuestion != null && this._activeSteps != null && this._possibleStepSet != null)
            {
                oSameStep = this._activeSteps.FindStepForQuestion(requestedQuestion);
            }
            return requestedQuestion;
        }

        private int GetAssessmentBrandID()
        {
            return AssessmentWindowGroup.DataAccess.CurrentBrandID;
        }

        /// <summary>
        /// Stores the full list as current and filters it for the current page. In the dimensions
        /// section only dimension messages are kept; elsewhere only messages whose Question belongs
        /// to the current step or section. Without a usable configured group, the list is cleared
        /// and hidden. The buttons and icons are then rebuilt.
        /// </summary>
        private void ComputeMessages(List<AssessmentConfiguratorMessage> CalculatedMessages)
        {
            this.m_oCurrentMessages = CalculatedMessages;

            Visibility Display = System.Windows.Visibility.Collapsed;
            this.MessagesHoldingArea.Clear();
            if (this.ConfiguredWindowGroup != null && this.ConfiguredWindowGroupIsRejected == false)
            {
                HashSet<Question> CurrentSectionQuestions = null;
                // The step is checked first, so in step mode its questions define the filter even
                // when CurrentSection is also set.
                if (this.CurrentStep != null)
                {
                    CurrentSectionQuestions = new HashSet<Question>();
                    foreach (QuestionInformation QuestionInfo in this.CurrentStep.Questions)
                    {
                        if (QuestionInfo.Question != null && !CurrentSectionQuestions.Contains(QuestionInfo.Question))
                        {
                            CurrentSectionQuestions.Add(QuestionInfo.Question);
                        }
                    }
                }
                else if (this.CurrentSection != null && this.CurrentSection.SectionType != QuestionSectionType.Dimensions)
                {
                    CurrentSectionQuestions = new HashSet<Question>();
                    foreach (QuestionInformation QuestionInfo in this.CurrentSection.EnumerateQuestions())
                    {
                        if (QuestionInfo.Question != null && !CurrentSectionQuestions.Contains(QuestionInfo.Question))
                        {
                            CurrentSectionQuestions.Add(QuestionInfo.Question);
                        }
                    }
                }

                // The dimensions test always reads CurrentSection, even in step mode.
                foreach (AssessmentConfiguratorMessage OneMessage in CalculatedMessages)
                {
                    bool AddThisLimitation;
                    if (this.CurrentSection != null && this.CurrentSection.SectionType == QuestionSectionType.Dimensions)
                    {
                        AddThisLimitation = (OneMessage.Dimension != null);
                    }
                    else
                    {
                        AddThisLimitation = CurrentSectionQuestions.Contains(OneMessage.Question);
                    }
                    if (AddThisLimitation)
                    {
                        MessagesHoldingArea.Add(OneMessage);
                    }
                }
                if (MessagesHoldingArea.Count > 0)
                {
                    Display = System.Windows.Visibility.Visible;
                }
            }
            else
            {
                ClearMessages();
            }
            this.svMessages.Visibility = Display;
            RefreshMessagesList(null, null);
            this.RefreshQuestionLevelIcons();
        }

        /// <summary>
        /// Gathers messages from three sources: limitations of the configured group; failed
        /// nomenclature limitations, marked Aggregate and linked to their Question or Dimension;
        /// and answer, dimension and product mismatches between the two groups. Null lists, as
        /// passed by the constructor, mean nothing has failed.
        /// </summary>
        private List<AssessmentConfiguratorMessage> CalculateMessages(DimensionList FailedDimensions, QAPairList FailedAnswers)
        {
            List<AssessmentConfiguratorMessage> CalculatedMessages = new List<AssessmentConfiguratorMessage>();
            
            ArrayList CalculatedLimitations;
            if (this.ConfiguredWindowGroup != null && this.ConfiguredWindowGroupIsRejected == false)
            {
                CalculatedLimitations = this.ConfiguredWindowGroup.CalcAllLimitations(false, false, false, true);
                if (CalculatedLimitations != null)
                {
                    foreach (Limitations OneLimitation in CalculatedLimitations)
                    {
                        CalculatedMessages.Add(new AssessmentConfiguratorMessage(OneLimitation, null, null));
                    }
                }
            }

            LimitationList oFailedLimitations = null;
            BusinessLogicDEC.ConstructFailedNomenclatureLimitations(AssessmentWindowGroup, FailedDimensions, FailedAnswers, ref oFailedLimitations);
            if (oFailedLimitations != null)
            {
                foreach (Limitations OneLimitation in oFailedLimitations)
                {
                    OneLimitation.LimitationLevel = LimitationLevels.Aggregate;
                    CalculatedMessages.Add(new AssessmentConfiguratorMessage(OneLimitation, OneLimitation.ReferenceToSource as Question, OneLimitation.ReferenceToSource as Dimension));
                }
            }

            List<Tuple<QuestionGroup, Question>> mismatches = null;
            List<Dimension> dimensionMismatches = null;
            AssessmentWindowSetMismatchType setMismatch = AssessmentWindowSetMismatchType.None;
            if (this.ConfiguredWindowGroup != null && this.ConfiguredWindowGroupIsRejected == false)
            {
                BusinessLogicNomenclature.DetermineAssessmentQAndAMismatches(this.ConfiguredWindowGroup,
                                                                             this.AssessmentWindowGroup,
                                                                             out mismatches,
                                                                             out dimensionMismatches,
                                                                             out setMismatch,
                                                                             null);
                // A mismatch is skipped when a failed answer has the same group and question
                // backend names, because the failed limitation added above already reports it.
                foreach (Tuple<QuestionGroup, Question> oQuestion in mismatches)
                {
                    bool ProcessThisMismatch = false;
                    if (FailedAnswers != null)
                    {
                        foreach (QAPair oFailedAnswer in FailedAnswers)
                        {
                            if (string.Equals(oFailedAnswer.GroupBackendName, oQuestion.Item1.BackendName)
                                && string.Equals(oFailedAnswer.QuestionBackendName, oQuestion.Item2.BackendName))
                            {
                                ProcessThisMismatch = true;
                                break;
                            }
                        }
                    }
                    if (ProcessThisMismatch == false)
                        CalculatedMessages.Add(new AssessmentConfiguratorMessage(String.Format(GeneralUIResources.Strings.TQ4WinMismatchQuestionOrDimensionMessage,
                            oQuestion.Item2.DisplayName,
                            oQuestion.Item2.CurrentAnswer.DisplayName),
                            LimitationLevels.Aggregate, oQuestion.Item2, null));
                }
                foreach (Dimension oDimension in dimensionMismatches)
                {
                    // Dimension text uses the current answer's name for multiple choice, and the
                    // numeric value otherwise.
                    if (FailedDimensions == null || FailedDimensions.Contains(oDimension) == false)
                    {
                        CalculatedMessages.Add(new AssessmentConfiguratorMessage(
                            String.Format(GeneralUIResources.Strings.TQ4WinMismatchQuestionOrDimensionMessage,
                                oDimension.DisplayName,
                                oDimension.IsMultiChoice() ? oDimension.CurrentAnswer.DisplayName : oDimension.Value.ToString()),
                            LimitationLevels.Aggregate, null, oDimension));       
                    }                    
                }
                if (setMismatch != AssessmentWindowSetMismatchType.None)
                {
                    CalculatedMessages.Add(new AssessmentConfiguratorMessage(GeneralUIResources.Strings.TQ4WinMismatchUnmappedProduct, LimitationLevels.Aggregate, null, null));
                }
            }
            return CalculatedMessages;
        }

        /// <summary>
        /// Flags each question button as mismatched when any held message refers to its Question by
        /// reference. Every button, including the header, is marked MissingConfiguration when no
        /// configured group exists; the header is never marked mismatched. Every child of
        /// spQuestions must carry a QuestionInformation tag.
        /// </summary>
        private void RefreshQuestionLevelIcons()
        {
            bool missingConfiguration = (this.ConfiguredWindowGroup == null);
            bool mismatch;
            foreach (QuestionOrQuestionGroupButton oChildQuestionButton in this.spQuestions.Children)
            {
                mismatch = false;
                QuestionInformation questionInfo = (QuestionInformation)oChildQuestionButton.Tag;
                foreach (AssessmentConfiguratorMessage OneMessage in MessagesHoldingArea)
                {
                    if (OneMessage.Question == questionInfo.Question)
                    {
                        mismatch = true;
                        break;
                    }
                }
                oChildQuestionButton.MissingConfiguration = missingConfiguration;
                oChildQuestionButton.HasMismatch = mismatch;

            }
            this.btnQuestionGroup.MissingConfiguration = missingConfiguration;
            this.btnQuestionGroup.HasMismatch = false;
        }
        #endregion

        #region BusinessLogicMethods
        /// <summary>
        /// Applies typed text. It stores reselection info, filters the text, records the edit, and
        /// applies it. On any change it runs the full post-apply refresh; otherwise it returns the
        /// current positions. Auto-advance follows a change, or an apply that asked for it when
        /// PerformAutoAdvance is true: Enter passes true, while saving before navigation passes
        /// false.
        /// </summary>
        private void HandleAcceptTextEntry(QuestionInformation QuestionInfo, string NewValue, bool PerformAutoAdvance, out bool bDoAutoAdvance, out bool RefreshedQuestions, out Exception SoftError, out QuestionInformation oSameQuestion, out QuestionSectionInformation oSameSection, out List<AssessmentConfiguratorMessage> CalculatedMessages, out ArrayList DrawingPrimes, out StepInformation sameStep)
        {
            RefreshedQuestions = false;
            SoftError = null;
            CalculatedMessages = null;
            DrawingPrimes = null;

            AssessmentQuestionInfoForReselection oQuestionInfoForReselection = new AssessmentQuestionInfoForReselection();
            oQuestionInfoForReselection.QuestionInformation = QuestionInfo;
            // In step mode the dimensions flag stays false, because only the step name is
            // recorded.
            if (this.CurrentStep != null)
            {
                oQuestionInfoForReselection.SectionHeaderText = this.CurrentStep.DisplayName;
            }
            else
            {
                oQuestionInfoForReselection.SectionHeaderText = this.CurrentSection.SectionName;
                oQuestionInfoForReselection.SectionIsDimensions = (this.CurrentSection == this.DimensionsSection);
            }

            // Remove weird characters that are allowed only in portal/configurator modes
            NewValue = GetAllowedCharactersFromAnswer(NewValue);

            // Records this edit in the user configuration changes before the answer is applied.
            ConfigurationSessionHelper.TrackEditsForGlobalChanges(
                this.m_oProductConfiguratorConfiguration.UserConfigurationChanges
                , this.m_oProductConfiguratorConfiguration.AllDataAccess
                , this.CurrentQuestion
                , true
                , NewValue
                , false
                , null
                , this.AssessmentWindowGroup
                , false
                , true);

            bool bChangesMade = false;
            bool bGenericChangesMade = false;
            bool bAttemptAutoAdvance = false;

            TimedInfoOperation oTimedInfoOperation = TimedInfoOperation.NoTimingEntry;
            string sResultCounts = string.Empty;

            BusinessLogicQandA.ApplyTextNonProductSelectionAnswer(QuestionInfo, NewValue, ref bChangesMade, ref bGenericChangesMade, ref oTimedInfoOperation, ref sResultCounts, new DimensionList(), this.AssessmentWindowGroup, this.NumericDisplayParameters, null, null, -1, ref bAttemptAutoAdvance, default(AnsweredBy), null);

            oSameQuestion = null;
            oSameSection = null;

            // RefreshedQuestions tells callers that section and question objects were replaced.
            if (bChangesMade == true) 
            {
                PostApplyAnswerRefreshLogic(bGenericChangesMade,
                                            oQuestionInfoForReselection,
                                            true,
                                            false,
                                            oQuestionInfoForReselection.SectionIsDimensions,
                                            out oSameQuestion,
                                            out oSameSection,
                                            out SoftError,
                                            out CalculatedMessages,
                                            out DrawingPrimes, out sameStep);

                RefreshedQuestions = true;
            }
            else
            {
                oSameQuestion = this.CurrentQuestion;
                oSameSection = this.CurrentSection;
                sameStep = this.CurrentStep;
            }
            bDoAutoAdvance = bChangesMade == true || (bAttemptAutoAdvance == true && PerformAutoAdvance);
        }
        /// <summary>
        /// Chooses the group to draw: the assessment group for non-nomenclature, the configured
        /// group for nomenclature. A null or rejected group gives an empty list. A missing drawing
        /// or DrawMeNumber 0 gives the default primes; any other drawing is drawn first and its own
        /// primes returned.
        /// </summary>
        private ArrayList CalculateDrawing()
        {
            this.CurrentDrawings = null;
            this.CurrentDrawing = null;
            ArrayList oDrawingPrimes;
            AWindowGroup oWindowgroupForDrawing;
            if (this.AssessmentWindowGroup.DataAccess.IsNomenclatureBrand == false)
            {
                oWindowgroupForDrawing = this.AssessmentWindowGroup;
            }
            else
            {
                // Use the configured unit for the drawing when in nomenclature mode.
                oWindowgroupForDrawing = this.ConfiguredWindowGroup;
            }

            if (oWindowgroupForDrawing != null && this.ConfiguredWindowGroupIsRejected == false)
            {
                CurrentDrawings = BusinessLogicDEC.GetAvailableDrawingsForDEC(oWindowgroupForDrawing, null, true);

                this.CurrentDrawing = this.CurrentDrawings.FindByDrawMeNumber(this.CurrentDrawingNumber);

                if (this.CurrentDrawing == null || this.CurrentDrawing.DrawMeNumber == 0)
                {
                    oDrawingPrimes = oWindowgroupForDrawing.GetPrimeContainers(false);
                }
                else
                {
                    oWindowgroupForDrawing.DrawMe(this.CurrentDrawing);
                    oDrawingPrimes = oWindowgroupForDrawing.GetPrimeContainers(this.CurrentDrawing);
                }
            }
            else
            {
                oDrawingPrimes = new ArrayList();
            }
            return oDrawingPrimes;
        }
        /// <summary>
        /// Full refresh. It computes primes, sizes the buffers from the layout, and draws. It does
        /// nothing when there is nothing to draw or before layout gives a positive size.
        /// </summary>
        private void UpdateDrawing()
        {
            ArrayList oDrawingPrimes = this.CalculateDrawing();
            if (oDrawingPrimes != null && oDrawingPrimes.Count > 0)
            {
                int iWidth;
                int iHeight;
                GetDrawingSize(out iWidth, out iHeight);
                if (iHeight > 0 && iWidth > 0)
                {
                    this.UpdateDrawingBitmap(iWidth, iHeight);
                    this.UpdateDrawing(oDrawingPrimes);
                }
            }
        }
        /// <summary>
        /// Renders primes into the GDI+ bitmap with the configured colours, then copies its pixels
        /// into the mapped view and invalidates the WPF bitmap. new Bitmap(w, h) uses 32 bits per
        /// pixel, the same as Bgr32, so rows line up. For example, 400×300 copies 400 × 300 × 32 /
        /// 8 = 480000 bytes. UpdateDrawingBitmap must have run first.
        /// </summary>
        private void UpdateDrawing(ArrayList Primes)
        {
            // Stored even when empty, so a later resize redraws the same state.
            m_oLatestPrimes = Primes;
            if (Primes != null && Primes.Count > 0)
            {
                RenderParams oParams = new RenderParams(0f, 0f, 0f, 0, default(PointF), false, false, false);
                oParams.WindowFillOption = this.m_oProductConfiguratorConfiguration.ConfiguratorAppConfig.DrawingWindowFillOption;
                oParams.WindowFillInnerColor = this.m_oProductConfiguratorConfiguration.ConfiguratorAppConfig.DrawingWindowFillInnerColor;
                oParams.WindowFillOuterColor = this.m_oProductConfiguratorConfiguration.ConfiguratorAppConfig.DrawingWindowFillOuterColor;
                oParams.WindowFillWithHotColor = this.m_oProductConfiguratorConfiguration.ConfiguratorAppConfig.DrawingWindowFillWithHotColor;
                oParams.BackgroundColor = this.m_oProductConfiguratorConfiguration.ConfiguratorAppConfig.DrawingBackgroundColor;
                oParams.LineColorInsteadOfWhite = this.m_oProductConfiguratorConfiguration.ConfiguratorAppConfig.DrawingLineColorInsteadOfWhite;

                RenderDrawing oRD = new RenderDrawing();
                oRD.PrimeContainers = Primes;

                using (Graphics g = Graphics.FromImage(m_oDrawingSource))
                {
                    oRD.DrawOnMe(g, this.m_oDrawingSource.Width, this.m_oDrawingSource.Height, false, false, this.m_oProductConfiguratorConfiguration.ConfiguratorAppConfig.DrawingBackgroundColor, null, oParams);
                }

                BitmapData oBitmapData = m_oDrawingSource.LockBits(new System.Drawing.Rectangle(0,
                    0, m_oDrawingSource.Width, m_oDrawingSource.Height),
                    ImageLockMode.ReadOnly, m_oDrawingSource.PixelFormat);

                FileSystemHelper.CopyMemory(m_iDrawingMapViewOfFile, oBitmapData.Scan0, (uint)(m_iDrawingHeight * m_iDrawingWidth * m_oPixelFormat.BitsPerPixel / 8));

                m_oDrawingSource.UnlockBits(oBitmapData);

                // Makes the WPF bitmap reread the shared memory it wraps.
                this.m_oDrawingTarget.Invalidate();

                this.rowDrawing.Height = GridLength.Auto;
                this.imgDrawing.Visibility = Visibility.Visible;
                this.txtBlockImageName.Text = (CurrentDrawing != null) ? CurrentDrawing.DisplayName : string.Empty;

            }
            else
            {
                this.rowDrawing.Height = GridLength.Auto;
                this.imgDrawing.Visibility = Visibility.Collapsed;
            }
            // Drawing navigation appears only with at least two drawings and something actually
            // drawn.
            if (this.CurrentDrawings == null || this.CurrentDrawings.Count < 2 || Primes == null || Primes.Count == 0)
            {
                this.txtBlockImageName.Visibility = Visibility.Collapsed;
                this.btnNextImage.Visibility = Visibility.Collapsed;
                this.btnPreviousImage.Visibility = Visibility.Collapsed;
            }
            else
            {
                this.txtBlockImageName.Visibility = Visibility.Visible;
                this.btnNextImage.Visibility = Visibility.Visible;
                this.btnPreviousImage.Visibility = Visibility.Visible;
            }
        }
        /// <summary>
        /// Runs only for groups with windows, in a fixed order: start Ys unless DrawMe updates them
        /// itself, mull groups, draw, grilles, grille truncations, limitations, draw again. A
        /// limitation exception is returned as SoftError instead of stopping the sequence.
        /// </summary>
        private void PerformUpdateTheWorldLogicOnWindowGroup(AWindowGroup WG, bool bResetGrilleTruncation, bool ForEdit, out Exception SoftError)
        {
            SoftError = null;
            if (WG.WindowCount() > 0)
            {
                if (!WG.DrawMeUpdatesStartYs)
                {
                    WG.CalculateStartYs();
                }

                WG.CalcMullWindowGroups(false);
                WG.DrawMe();
                WG.GrilleEngine.ApplyGrilles();
                WG.LoadGrillesTruncations(bResetGrilleTruncation);

                try
                {
                    WG.CalcAllLimitations(false, false, ForEdit);
                }
                catch (Exception ex)
                {
                    SoftError = ex;
                }
                WG.DrawMe();
            }
        }

        /// <summary>
        /// Runs on a worker thread. Product-selection answers (tree node, legacy image blob, or one
        /// of the four product-selection classes) go through HandleProductSelectionSelected and
        /// always count as a change; other answers use ApplyMultiChoiceNonProductSelectionAnswer. A
        /// change triggers the post-apply refresh, and performance timing is recorded when enabled.
        /// </summary>
        private void MultiChoiceQuestionApplyAnswerBackgroundLogic(bool AnswerWasSelected, AnswerTag AnswerTag, AssessmentQuestionInfoForReselection oQuestionInfoForReselection, out bool DoAutoAdvance, out QuestionInformation oSameQuestion, out QuestionSectionInformation oSameSection, out Exception SoftError, out List<AssessmentConfiguratorMessage> CalculatedMessages, out ArrayList DrawingPrimes, out StepInformation oSameStep)
        {
            DateTime tmStartTime = System.DateTime.Now;

            CalculatedMessages = null;
            DrawingPrimes = null;
            SoftError = null;

            ConfigurationSessionHelper.TrackEditsForGlobalChanges(this.m_oProductConfiguratorConfiguration.UserConfigurationChanges,
                this.m_oProductConfiguratorConfiguration.AllDataAccess, 
                this.CurrentQuestion, 
                false,
                null,
                AnswerWasSelected, AnswerTag, this.AssessmentWindowGroup,
                false,
                true);

            // Answers in the dimensions section count as applied, so they are copied into the
            // configured group.
            bool isProductSelection = BusinessLogicNomenclature.AssessmentQuestionIsProductSelection(this.CurrentQuestion.Question, this.AssessmentWindowGroup);
            bool isApplied = oQuestionInfoForReselection.SectionIsDimensions || BusinessLogicNomenclature.AssessmentQuestionIsApplied(this.CurrentQuestion.Question, this.AssessmentWindowGroup);
            
            bool bChangesMade = false;
            bool bAttemptAutoAdvance = false;
            bool bGenericChangesMade = false;
            TimedInfoOperation oTimedInfoOperation = TimedInfoOperation.NoTimingEntry;
            string sResultCounts = string.Empty;

            if (AnswerTag.TreeNode != null || AnswerTag.ProductTreeImageKind == ProductTreeImageType.LegacyImageStreamBlob 
                || this.CurrentQuestion.QuestionClass == QuestionClass.ProductSelectionLayoutSelection || this.CurrentQuestion.QuestionClass == QuestionClass.ProductSelectionSeriesSelection
                || this.CurrentQuestion.QuestionClass == QuestionClass.ProductSelectionFamilySelection || this.CurrentQuestion.QuestionClass == QuestionClass.ProductSelectionBrandSelection)
            {
                this.HandleProductSelectionSelected(this.CurrentQuestion, AnswerTag, null);
                bChangesMade = true;
            }
            else
            {
                BusinessLogicQandA.ApplyMultiChoiceNonProductSelectionAnswer(this.CurrentQuestion, AnswerTag, ref bChangesMade, ref bAttemptAutoAdvance, ref bGenericChangesMade, ref oTimedInfoOperation, ref sResultCounts, new DimensionList(), this.AssessmentWindowGroup, this.NumericDisplayParameters, null, null, 0, default(AnsweredBy), null);
            }

            if (bChangesMade == true) 
            {
                PostApplyAnswerRefreshLogic(bGenericChangesMade,
                                            oQuestionInfoForReselection,
                                            false,
                                            isProductSelection,
                                            isApplied,
                                            out oSameQuestion,
                                            out oSameSection,
                                            out SoftError,
                                            out CalculatedMessages,
                                            out DrawingPrimes, out oSameStep);
            }
            else
            {
                oSameQuestion = this.CurrentQuestion;
                oSameSection = this.CurrentSection;
                oSameStep = this.CurrentStep;
            }
            if (this.m_oProductConfiguratorConfiguration.ConfiguratorAppObject != null
                && this.m_oProductConfiguratorConfiguration.ConfiguratorAppObject.RecordPerformanceData
                && AddPerformanceDataStatic.AddPerformanceDataObject != null)
            {
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(tmStartTime,
                    System.DateTime.Now,
                    TimedInfoOperation.AssessmentApplyMultiChoice1St,
                    true,
                    ConfiguratorTypes.WindowAndDoor,
                    Windowset.GetIdentifierForWindowSetList(AssessmentWindowGroup.WindowSets),
                    this.m_oProductConfiguratorConfiguration.ConfiguratorAppObject.ConfiguratorSessionID,
                    true,
                    this.AssessmentWindowGroup.DataAccess.CurrentBrandID);
            }

            // Auto-advance follows any change, or an apply that asked for it without changing
            // anything.
            DoAutoAdvance = (bChangesMade == true || bAttemptAutoAdvance == true);
        }

        /// <summary>
        /// Applies a product-selection answer. The question's position among the sub-questions, the
        /// workflow permission and the configurator state go into SelectProductSelectionAnswer. For
        /// example, with sub-questions Brand, Series, Layout, Series gives position 1. Once every
        /// product-selection question is answered, a new set is added to the group or the unit is
        /// changed.
        /// </summary>
        private void HandleProductSelectionSelected(QuestionInformation question, AnswerTag oSelectedAnswerTag, string answerText)
        {
            int position = 0;
            foreach (QuestionInformation subQuestion in this.ProductSelectionSectionInformation.SubQuestions)
            {
                if (subQuestion.Equals(question))
                {
                    break;
                }
                position++;
            }

            bool moveDownInHierarchy;
            bool useLastCodes;
            BusinessLogicQandA.DetermineIfChangeWorkflowPermitted(this.AssessmentWindowGroup, this.AssessmentWindowSet, true, false, out moveDownInHierarchy, out useLastCodes);
            CurrentConfiguratorState state = DetermineState(question, this.AssessmentWindowSet);
            var selectionParams = new SelectProductSelectionAnswerParams(this.AddFormBusinessLogic, m_oProductConfiguratorConfiguration.AllDataAccess, true, state, this.FullProductTree, position, question, this.BusinessLogicLayoutQuestions, this.NumericDisplayParameters, moveDownInHierarchy, this.ProductSelectionSectionInformation, this.AssessmentWindowSet, true, oSelectedAnswerTag, answerText, this.AssessmentWindowSet, this.AssessmentWindowGroup);
            selectionParams.UserConfigurationChanges = m_oProductConfiguratorConfiguration.UserConfigurationChanges;
            selectionParams.ChangeWorkflowIsForClearAnswers = false;

            AWindowset out_gnwsAssessmentWindowSet = ItemBusinessLogic.SelectProductSelectionAnswer(selectionParams, default(AnsweredBy)).ProductSelectionWindowset;
            // A different window set from a previous non-null one makes the cached step sets
            // invalid, so they are dropped and rebuilt by UpdateQandA.
            if (out_gnwsAssessmentWindowSet != this.AssessmentWindowSet && this.AssessmentWindowSet != null)
            {
                this._activeSteps = null;
                this._possibleStepSet = null;
            }
            this.AssessmentWindowSet = out_gnwsAssessmentWindowSet;

            if (this.AssessmentWindowSet != null && this.AllProductSelectionQuestionsAnswered())
            {
                // A brand-new set not yet in the group is added, mulls are validated, and the
                // group enters DEC mode for a new line.
                if (state == CurrentConfiguratorState.NoSelection && !this.AssessmentWindowGroup.WindowSets.Contains(this.AssessmentWindowSet))
                {
                    AWindowGroup tmpAWindowGroup = this.AssessmentWindowGroup;
                    bool ScreensAdded = false;
                    AddFormBusinessLogic.RunLogicForWindowSetAdd(out ScreensAdded, ref tmpAWindowGroup, AssessmentWindowSet, EUnitType.UnitTypeMonoCAD, null, Guid.Empty, null);
                    AddFormBusinessLogic.PerformMullValidation(this.AssessmentWindowGroup, this.AssessmentWindowSet);

                    SetInDECMode(true);
                }
                else if (state == CurrentConfiguratorState.UnitSelection || state == CurrentConfiguratorState.ComboSelection)
                {
                    // Existing units go through ChangeUnit, which calls PerformChangeWorkflow back
                    // to copy data onto the new set.
                    BusinessLogicDEC.ChangeUnit(AssessmentWindowGroup, ref AssessmentWindowSet, this.AddFormBusinessLogic, this.PerformChangeWorkflow);
                }
            }
        }
        /// <summary>
        /// Reads AllSections[0], which UpdateQandA keeps as the product-selection section. An
        /// unanswered question or a hard stop means not finished.
        /// </summary>
        private bool AllProductSelectionQuestionsAnswered()
        {
            foreach (QuestionInformation subQuestion in this.AllSections[0].EnumerateQuestions())
            {
                if (subQuestion.IsUnanswered() || subQuestion.StopType == StopTypeEnum.HardStop)
                {
                    return false;
                }
            }
            return true;
        }


        /// <summary>
        /// Callback from ChangeUnit. It syncs data from the old window set to the new one, syncing
        /// by call width or height only when the config allows it and the group qualifies. It then
        /// clears ChangingUnit and re-enters DEC mode as an existing line, which leaves change
        /// tracking in place.
        /// </summary>
        private void PerformChangeWorkflow(ref AWindowset newWindowset, AWindowset sourceWindowset)
        {
            const bool ClearSourceBeforeDeleting = false;
            bool bForNewLine = false;
            const bool IsLinkedAdd = false;
            const bool IsLinkedClear = false;

            // Width sync checks the whole group, while height sync checks only the first window
            // set.
            bool UseStandardDrawingObjectHeights = (m_oProductConfiguratorConfiguration.ConfiguratorAppConfig.AllowSyncingByCallSize == true 
                && SyncWindowSetObjects.CanSyncByCallWidth(this.AssessmentWindowGroup, m_oProductConfiguratorConfiguration.ConfiguratorAppConfig.CustomDimensionNameWidth, IsLinkedClear));
            bool UseStandardTipToTipHeights = m_oProductConfiguratorConfiguration.ConfiguratorAppConfig.AllowSyncingByCallSize == true 
                && SyncWindowSetObjects.CanSyncByCallHeight(this.AssessmentWindowGroup.WindowSets[0], m_oProductConfiguratorConfiguration.ConfiguratorAppConfig.CustomDimensionNameHeight);

            SyncWindowSetObjects.SyncWindowSetData(AssessmentWindowGroup,
                sourceWindowset,
                ref newWindowset,
                ClearSourceBeforeDeleting,
                m_oProductConfiguratorConfiguration.ConfiguratorAppConfig.CustomDimensionNameWidth,
                m_oProductConfiguratorConfiguration.ConfiguratorAppConfig.CustomDimensionNameHeight,
                UseStandardDrawingObjectHeights,
                UseStandardTipToTipHeights,
                WeltaRia.SynchronizationContext.ChangingUnit);

            this.AssessmentWindowGroup.ChangingUnit = false;
            if (this.m_oProductConfiguratorConfiguration.UserConfigurationChanges != null)
            {
                if (bForNewLine)
                {
                    this.m_oProductConfiguratorConfiguration.UserConfigurationChanges.ClearTracking(UserConfigurationChangeWorkflows.RollOver);
                }
            }

            SetInDECMode(bForNewLine);
        }

        /// <summary>
        /// Reloads the possible steps for non-nomenclature brands and empties every ID cache, so
        /// the next Q&amp;A generation starts fresh. For a new line it also runs the step between
        /// initial product selection and DEC; any exception from that step is caught and ignored.
        /// </summary>
        private void SetInDECMode(bool ForNewLine)
        {
            if (this.AssessmentWindowGroup.DataAccess.IsNomenclatureBrand == false)
            {
                this._possibleStepSet = BusinessLogicDEC.GetStepsForConfiguration(this.AssessmentWindowGroup, null, this.ProductId);
            }

            this.WindowGroupTipToTipDimensionIDs = new Dictionary<int, Guid>();
            this.WindowSetStaticPropIDs = new Dictionary<Guid, Dictionary<int, Guid>>();
            this.WindowSetDimensionCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();
            this.WrappingQuestionCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();
            this.WrappingCategoryCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();
            int iMullNumber = 0;
            int iMullColumnNumber = 0;

            LimitationList oRejectedLimitations = null;

            if (ForNewLine)
            {
                try
                {
                    BusinessLogicDEC.BetweenInitialProductSelectionAndDEC(this.AssessmentWindowGroup,
                        null, /* Linked AWindowGroup */
                        out oRejectedLimitations,
                        m_oProductConfiguratorConfiguration.SpecialOrderUnitByDefault,
                        ref iMullNumber,
                        ref iMullColumnNumber,
                        NomenclatureRoles.ExactMatch,
                        null, null, false);
                }
                catch
                {
                }
            }
        }

        /// <summary>
        /// Order matters here: world logic, then UpdateQandA, then FindQuestion against the rebuilt
        /// sections. Changes are then copied into a usable configured group when not read-only;
        /// otherwise the drawing is recalculated for non-nomenclature brands. A nomenclature group
        /// without a configured group returns no primes.
        /// </summary>
        private void PostApplyAnswerRefreshLogic(bool bResetGrilleTruncation, AssessmentQuestionInfoForReselection oQuestionInfoForReselection, bool ForTextField, bool IsProductSelection, bool IsApplied, out QuestionInformation oSameQuestion, out QuestionSectionInformation oSameSection, out Exception SoftError, out List<AssessmentConfiguratorMessage> CalculatedMessages, out ArrayList DrawingPrimes, out StepInformation oSameStep)
        {
            CalculatedMessages = null;
            DrawingPrimes = null;
            PerformUpdateTheWorldLogicOnWindowGroup(this.AssessmentWindowGroup, bResetGrilleTruncation, ForEdit, out SoftError);
            UpdateQandA();
            oSameQuestion = this.FindQuestion(oQuestionInfoForReselection.QuestionInformation.UniqueIdentifier, oQuestionInfoForReselection.SectionIsDimensions, oQuestionInfoForReselection.QuestionInformation.QuestionClass, oQuestionInfoForReselection.QuestionInformation.QuestionText, oQuestionInfoForReselection.SectionHeaderText, oQuestionInfoForReselection.QuestionInformation.Windowset, out oSameSection, out oSameStep);
            if (!this.m_oProductConfiguratorConfiguration.ReadOnly 
                && this.ConfiguredWindowGroup != null
                && this.ConfiguredWindowGroupIsRejected == false)
            {
                ApplyEquivalentChangesToConfiguredWindowGroup(ForTextField, IsProductSelection, IsApplied, oSameQuestion, out CalculatedMessages, out DrawingPrimes);
            }
            else
            {
                if (this.AssessmentWindowGroup.DataAccess.IsNomenclatureBrand == false)
                {
                    DrawingPrimes = this.CalculateDrawing();
                }
            }
        }
        /// <summary>
        /// Walks the steps in order. After passing oSameQuestion, it takes the next question that
        /// is in the context step or needs stopping at. If none is found it may finish the form;
        /// otherwise it stays on the same question, or on the very last one when the same question
        /// was not found. For example, with S1{a,b} and S2{c} where only c is unanswered, advancing
        /// from a lands on c.
        /// </summary>
        private async Task AutoAdvanceFromSpecifiedQuestionForStepsAsync(QuestionInformation oSameQuestion, StepInformation oSameStep, bool AutoCloseIfNoNextQuestion)
        {
            StepInformation oContextSection = null;
            if (this.ContextStepID > -1 || !string.IsNullOrEmpty(this.ContextStepName))
            {
                oContextSection = this.FindStep(this.ContextStepID, this.ContextStepName);
            }

            bool FoundNextAutoAdvanceQuestion = false;
            QuestionInformation CandidateQuestion = null;
            StepInformation CandidateSection = null;
            QuestionInformation oLastQuestion = null;
            StepInformation oLastSection = null;
            foreach (StepInformation oNextSection in this._activeSteps.Steps)
            {
                bool IsContextSection = (oNextSection == oContextSection);
                foreach (QuestionInformation oNextQuestion in oNextSection.Questions)
                {
                    oLastSection = oNextSection;
                    oLastQuestion = oNextQuestion;
                    if (FoundNextAutoAdvanceQuestion == true)
                    {
                        if (IsContextSection || StopAtQuestionForAutoAdvance(oNextQuestion))
                        {
                            CandidateQuestion = oNextQuestion;
                            CandidateSection = oNextSection;
                            break;
                        }
                    }
                    if (oNextQuestion == oSameQuestion)
                    {
                        FoundNextAutoAdvanceQuestion = true;
                    }
                }
                if (CandidateQuestion != null)
                {
                    break;
                }
            }

            // When nothing follows, a form that may auto-close finishes here; a close ends the
            // method before anything is redisplayed.
            if (CandidateSection == null)
            {
                if (CanAutoClose(AutoCloseIfNoNextQuestion))
                {
                    await this.PerformFinishLogicAsync();
                    if (FormIsClosed)
                        return;
                }
                if (oSameQuestion != null)
                {
                    CandidateSection = oSameStep;
                    CandidateQuestion = oSameQuestion;
                }
                else
                {
                    CandidateSection = oLastSection;
                    CandidateQuestion = oLastQuestion;
                }
            }
            
            // Leaving the context step drops the context, so later advances stop only at
            // unanswered questions.
            if (oContextSection != null && oContextSection != CandidateSection)
            {
                RevertSectionSpecificAutoAdvanceBehavior();
            }

            // Falls back to CurrentStep when no step has any question.
            this.DisplaySection(null, CandidateSection ?? CurrentStep, CandidateQuestion);
        }
        /// <summary>
        /// Section-mode auto-advance over AllSections. The context section is found by ID, name or
        /// dimension flag; otherwise it matches the step version: first stop after oSameQuestion,
        /// optional finish, else stay.
        /// </summary>
        private async Task AutoAdvanceFromSpecifiedQuestionAsync(QuestionInformation oSameQuestion, QuestionSectionInformation oSameSection, bool AutoCloseIfNoNextQuestion)
        {
            QuestionSectionInformation oContextSection = null;
            if (this.ContextSectionID != Guid.Empty || !string.IsNullOrEmpty(this.ContextSectionName) || this.ContextSpecialSectionType != AssessmentTQSpecialColumnType.None)
            {
                oContextSection = this.FindSection(this.ContextSectionID, this.ContextSectionName, (this.ContextSpecialSectionType == AssessmentTQSpecialColumnType.DimensionColumn));
            }

            bool FoundNextAutoAdvanceQuestion = false;
            QuestionInformation oCandidateQuestion = null;
            QuestionSectionInformation oCandidateSection = null;
            QuestionInformation oLastQuestion = null;
            QuestionSectionInformation oLastSection = null;
            foreach (QuestionSectionInformation oNextSection in this.AllSections)
            {
                bool bIsContextSection = (oNextSection == oContextSection);
                foreach (QuestionInformation oNextQuestion in oNextSection.EnumerateQuestions())
                {
                    oLastSection = oNextSection;
                    oLastQuestion = oNextQuestion;
                    if (FoundNextAutoAdvanceQuestion == true)
                    {
                        if (bIsContextSection == true || this.StopAtQuestionForAutoAdvance(oNextQuestion))
                        {
                            oCandidateQuestion = oNextQuestion;
                            oCandidateSection = oNextSection;
                            break;
                        }
                    }
                    if (oNextQuestion == oSameQuestion)
                    {
                        FoundNextAutoAdvanceQuestion = true;
                    }
                }
                if (oCandidateQuestion != null)
                {
                    break;
                }
            }

            if (oCandidateSection == null)
            {
                if (CanAutoClose(AutoCloseIfNoNextQuestion))
                {
                    await this.PerformFinishLogicAsync();
                    if (this.FormIsClosed)
                        return;
                }
                if (oSameQuestion != null)
                {
                    oCandidateSection = oSameSection;
                    oCandidateQuestion = oSameQuestion;
                }
                else
                {
                    oCandidateSection = oLastSection;
                    oCandidateQuestion = oLastQuestion;
                }
            }
            
            if (oContextSection != null && oContextSection != oCandidateSection)
            {
                RevertSectionSpecificAutoAdvanceBehavior();
            }

            // Shows the chosen section and question in section mode.
            this.DisplaySection(oCandidateSection, null, oCandidateQuestion);
        }
        
        /// <summary>
        /// Auto-close needs the caller's flag and AssessmentForConfigure mode; non-nomenclature
        /// brands also need at least one window. Quote and Fabs modes never auto-close.
        /// </summary>
        private bool CanAutoClose(bool AutoCloseIfNoNextQuestion)
        {
            if (AssessmentWindowGroup.DataAccess.IsNomenclatureBrand)
            {
                return (AutoCloseIfNoNextQuestion == true && this.AssessmentMode == AssessmentModes.AssessmentForConfigure);
            }
            return (AutoCloseIfNoNextQuestion == true && this.AssessmentMode == AssessmentModes.AssessmentForConfigure && this.AssessmentWindowGroup.WindowCount() > 0);
        }

        /// <summary>
        /// Copies an assessment change into the configured group. Product selection first checks
        /// that the configured set's WSID is allowed for its brand and that there are no layout
        /// mismatches; failing either rejects it. Applied answers then drive ApplyNomenclature with
        /// a watch list, after which the world logic runs. Messages and drawing are recalculated
        /// only when something happened.
        /// </summary>
        private void ApplyEquivalentChangesToConfiguredWindowGroup(bool ForTextField, bool IsProductSelection, bool IsApplied, QuestionInformation EquivalentQuestion, out List<AssessmentConfiguratorMessage> CalculatedMessages, out ArrayList DrawingPrimes)
        {
            bool bRepositionedWindowGroup = false;
            bool bPrecalculateMessages = false;

            CalculatedMessages = null;
            DrawingPrimes = null;

            DimensionList oFailedDimensions = null;
            QAPairList oFailedAnswers = null;

            if (IsProductSelection)
            {
                Dictionary<int, HashSet<int>> restrictToWindowSets = ItemBusinessLogic.GetRestrictToWindowSetsPerNomenclature(this.m_oProductConfiguratorConfiguration.AllDataAccess, this.AssessmentWindowGroup, false);
                bool isValidWindowSet = false;
                HashSet<int> matchingNomenclatureSet = null;
                if (restrictToWindowSets != null && restrictToWindowSets.TryGetValue(ConfiguredWindowGroup.DataAccess.CurrentBrandID, out matchingNomenclatureSet))
                {
                    isValidWindowSet = matchingNomenclatureSet.Contains(ConfiguredWindowGroup.WindowSets[0].WSID);
                }

                if (isValidWindowSet)
                    isValidWindowSet = !BusinessLogicNomenclature.HasLayoutQuestionMismatches(ConfiguredWindowGroup, this.AssessmentWindowGroup);

                if (!isValidWindowSet)
                {
                    ConfiguredWindowGroupIsRejected = true;
                    bPrecalculateMessages = true;
                }
            }
            
            if (IsApplied)
            {
                QAPairList oEquivalentPreApplyAnswersToWatch = null;
                
                bool UpdatedQandAHasImportedAnswers;
                // Text entries watch an empty list and count as imported. An answered
                // multiple-choice question watches its one QA pair. A dimension question watches
                // an empty list and counts as imported. An unanswered or missing question applies
                // nothing.
                if (ForTextField)
                {
                    oEquivalentPreApplyAnswersToWatch = new QAPairList(0);
                    UpdatedQandAHasImportedAnswers = true;
                }
                else if (EquivalentQuestion != null && EquivalentQuestion.IsUnanswered() == false)
                {
                    bool isDimension = EquivalentQuestion.Dimension != null;
                    oEquivalentPreApplyAnswersToWatch = new QAPairList(1);
                    if (isDimension == false)
                    {
                        oEquivalentPreApplyAnswersToWatch.Add(BusinessLogicNomenclature.CreateQAPairFromQuestion(EquivalentQuestion.QuestionGroup, EquivalentQuestion.Question));
                    }
                    UpdatedQandAHasImportedAnswers = isDimension;
                }
                else
                {
                    UpdatedQandAHasImportedAnswers = false;
                }

                if (oEquivalentPreApplyAnswersToWatch != null)
                {
                    LimitationList oNimLimitations = null;
                    UpdateLayoutQuestionList oNimLayoutChanges = null;
                    BusinessLogicNomenclature.ApplyNomenclature(this.AssessmentWindowGroup,
                                                                this.ConfiguredWindowGroup,
                                                                false,
                                                                out oFailedAnswers,
                                                                out oFailedDimensions,
                                                                out oNimLimitations,
                                                                ref oNimLayoutChanges,
                                                                false,
                                                                null,
                                                                null, NomenclatureRoles.ExactMatch, oEquivalentPreApplyAnswersToWatch, UpdatedQandAHasImportedAnswers, null, true);

                    // With exactly one window set, that set is marked as sourced from a
                    // nomenclature assessment.
                    if (ConfiguredWindowGroup.WindowSets.Count == 1)
                    {
                        ConfiguredWindowGroup.WindowSets[0].SourceAssessment = TQWinAssessmentTypes.Nomenclature;
                    }
                    bPrecalculateMessages = true;
                    Exception SoftError;
                    PerformUpdateTheWorldLogicOnWindowGroup(this.ConfiguredWindowGroup, false, this.ForEdit, out SoftError);
                    bRepositionedWindowGroup = true;
                }
            }
            if (bPrecalculateMessages)
            {
                CalculatedMessages = this.CalculateMessages(oFailedDimensions, oFailedAnswers);
            }
            if (bRepositionedWindowGroup)
            {
                DrawingPrimes = this.CalculateDrawing();
            }
        }

        /// <summary>
        /// Stops at an unanswered question unless it is a dimension class in Fabs or Quote mode. It
        /// also stops at a hard-stopped layout-selection question. &amp;&amp; binds tighter than
        /// ||, so the test is (unanswered and allowed) or (hard stop and layout). For example, an
        /// unanswered LayoutDimension is skipped in AssessmentForQuote but stopped at in
        /// AssessmentForConfigure.
        /// </summary>
        private bool StopAtQuestionForAutoAdvance(QuestionInformation QuestionInfo)
        {
            if ((QuestionInfo.IsUnanswered() && QuestionClassIsNotDimensionAndEditMode(QuestionInfo))
                || QuestionInfo.StopType == StopTypeEnum.HardStop && QuestionInfo.QuestionClass == QuestionClass.ProductSelectionLayoutSelection)
                return true;
            else
                return false;
        }

        /// <summary>
        /// Returns false only in Fabs or Quote mode and only for the five listed dimension classes;
        /// every other case returns true.
        /// </summary>
        private bool QuestionClassIsNotDimensionAndEditMode(QuestionInformation questionInfo)
        {
            if (this.AssessmentMode == AssessmentModes.AssessmentForFabs || this.AssessmentMode == AssessmentModes.AssessmentForQuote)
            {
                if (questionInfo.QuestionClass == QuestionClass.SingleDimensionWindow || questionInfo.QuestionClass == QuestionClass.LayoutDimension || questionInfo.QuestionClass == QuestionClass.SubLayoutDimension || questionInfo.QuestionClass == QuestionClass.QuestionOrAnswerTypeDimension || questionInfo.QuestionClass == QuestionClass.ComboPropertyDimension)
                    return false;
            }
            return true;
        }
        #endregion

        #region XPImages
        private System.Windows.Forms.ImageList m_oStaticImages;
        /// <summary>
        /// Static image list, created on first use and kept afterwards.
        /// </summary>
        private System.Windows.Forms.ImageList StaticImages
        {
            get
            {
                if (this.m_oStaticImages == null)
                {
                    this.m_oStaticImages = new GraphicDECStaticImages(false).Images;
                }
                return (m_oStaticImages);
            }
        }

        /// <summary>
        /// Sets a tile image when the answer has a help image or a product tree image. A help file
        /// path is loaded relative to ConfiguratorImagesPath. Otherwise the Left or Right backend
        /// names use bundled images, a product-tree stream is used directly, and anything else gets
        /// a placeholder. Load failures show a missing-image picture with the error as a tooltip.
        /// </summary>
        private void DisplayImageInForeground(AssessmentConfiguratorMultiChoiceAnswer oNextAnswerControl)
        {
            AnswerTag oAnswerTag = oNextAnswerControl.AnswerTag;

            if (oAnswerTag.HelpImageDefinedRespectingOverrides() || oAnswerTag.ProductTreeImage != null)
            {
                BitmapImage bitmap = null;
                string FilePath = null;
                string sCachedErrorMessage = null;

                FilePath = oAnswerTag.HelpImageRespectingOverrides;
                HardcodedImageType beSad = HardcodedImageType.None;
                string FakeFileName = null;

                if (!string.IsNullOrEmpty(FilePath))
                {
                    // The relative help path is joined with a backslash and checked on disk before
                    // loading.
                    string sTemporaryFile = this.AssessmentWindowGroup.DataAccess.ConfiguratorImagesPath + "\\" + FilePath;
                    if (File.Exists(sTemporaryFile))
                    {
                        sTemporaryFile = new FileInfo(sTemporaryFile).FullName;

                        try
                        {
                            var uriSource = new Uri(sTemporaryFile);
                            bitmap = new BitmapImage();
                            bitmap.BeginInit();
                            bitmap.UriSource = uriSource;
                            bitmap.EndInit();

                            // Freeze so muliple instances of the image control can use it
                            // when called from different threads while recycling questions.
                            bitmap.Freeze();

                            oNextAnswerControl.ImageSource = bitmap;
                        }
                        catch (Exception oEx)
                        {
                            beSad = HardcodedImageType.errReadingFile;

                            sCachedErrorMessage = String.Format(DecGraphicResources.Strings.FailedToLoadFile, sTemporaryFile, oEx.Message);
                        }
                    }
                    else
                    {
                        beSad = HardcodedImageType.errReadingFile;
                        // If expanding to a full path changes the text, the message shows both
                        // forms, so a relative base directory is visible to the user.
                        string OrigFilePath = sTemporaryFile.Replace('/', '\\');
                        string ExpandedSearchPath = OrigFilePath;
                        try
                        {
                            ExpandedSearchPath = (new FileInfo(ExpandedSearchPath)).FullName;
                        }
                        catch { }
                        if (string.Equals(OrigFilePath, ExpandedSearchPath, StringComparison.OrdinalIgnoreCase))
                        {
                            sCachedErrorMessage = String.Format(DecGraphicResources.Strings.FailedToFindFile, OrigFilePath);
                        }
                        else
                        {
                            sCachedErrorMessage = String.Format(DecGraphicResources.Strings.FailedToFindFileTwoPaths, OrigFilePath, ExpandedSearchPath);
                        }
                    }
                }
                else if (oAnswerTag.Answer != null && oAnswerTag.Answer.BackendName == "Left")
                {
                    FakeFileName = "XPLeftFacing.jpg";
                }
                else if (oAnswerTag.Answer != null && oAnswerTag.Answer.BackendName == "Right")
                {
                    FakeFileName = "XPRightFacing.jpg";
                }
                else if (oAnswerTag.ProductTreeImage != null && oAnswerTag.ProductTreeImage.ImageStream != null)
                {
                    bitmap = new BitmapImage();
                    bitmap.BeginInit();
                    bitmap.StreamSource = oAnswerTag.ProductTreeImage.ImageStream;
                    bitmap.EndInit();

                    // Freeze so muliple instances of the image control can use it
                    // when called from different threads while recycling questions.
                    bitmap.Freeze();

                    oNextAnswerControl.ImageSource = bitmap;
                }
                else
                {
                    beSad = HardcodedImageType.ComingSoon;
                }

                if (FakeFileName != null)
                {
                    // GDI+ images are turned into PNG in a memory stream, because a BitmapImage
                    // loads from a stream or URI, not from a GDI+ bitmap.
                    System.Drawing.Bitmap RawImage = new Bitmap(this.StaticImages.Images[FakeFileName]);
                    MemoryStream stream = new MemoryStream();

                    RawImage.Save(stream, System.Drawing.Imaging.ImageFormat.Png);
                    stream.Position = 0;

                    bitmap = new BitmapImage();
                    bitmap.BeginInit();
                    bitmap.StreamSource = stream;
                    bitmap.EndInit();

                    // Freeze so muliple instances of the image control can use it
                    // when called from different threads while recycling questions.
                    bitmap.Freeze();

                    oNextAnswerControl.ImageSource = bitmap;
                }
                else if (beSad != HardcodedImageType.None)
                {
                    // Placeholder images; any failure here leaves the tile without an image.
                    try
                    {
                        System.Drawing.Bitmap RawImage;
                        if (beSad == HardcodedImageType.ComingSoon)
                        {
                            RawImage = UIResourcesAccess.ComingSoon();
                        }
                        else
                        {
                            RawImage = UIResourcesAccess.XPMissingImage();
                        }
                        System.IO.Stream stream = new MemoryStream();
                        RawImage.Save(stream, System.Drawing.Imaging.ImageFormat.Png);
                        stream.Position = 0;

                        bitmap = new BitmapImage();
                        bitmap.BeginInit();
                        bitmap.StreamSource = stream;
                        bitmap.EndInit();

                        // Freeze so muliple instances of the image control can use it
                        // when called from different threads while recycling questions.
                        bitmap.Freeze();

                        oNextAnswerControl.ImageSource = bitmap;
                        if (!string.IsNullOrEmpty(sCachedErrorMessage))
                        {
                            oNextAnswerControl.ToolTip = sCachedErrorMessage;
                        }
                    }
                    catch
                    {
                    }
                }
            }
        }
        #endregion

        #region Style/Styling
        /// <summary>
        /// Sets the static image directories, then styles every named element from the shared
        /// dictionary, and finally hides the drawing navigation and builds its white arrows.
        /// CurrentImagesDirectory strips the relative part plus one separator. For example,
        /// X\Imgs\Brand with relative path Imgs\Brand gives 12 − 10 − 1 = 1 and leaves X.
        /// </summary>
        private void ApplyStyles(bool InTouchMode)
        {
            IAppDataAccess oDataAccess = (IAppDataAccess)AssessmentWindowGroup.DataAccess;
            CurrentBrandImagesDirectory = oDataAccess.ConfiguratorImagesPath;
            if (!string.IsNullOrEmpty(oDataAccess.ConfiguratorImagesRelativePath))
            {
                CurrentImagesDirectory = oDataAccess.ConfiguratorImagesPath.Remove(oDataAccess.ConfiguratorImagesPath.Length - oDataAccess.ConfiguratorImagesRelativePath.Length - 1);
            }
            else
            {
                CurrentImagesDirectory = oDataAccess.ConfiguratorImagesPath;
            }
            CenterPointImagesDirectory = oDataAccess.AppImagesPath;

            lock (m_oStyleLocker)
            {
                var originalDictionary = AssessmentStyles;
            }

            // A missing dictionary makes construction fail with an exception.
            if (AssessmentStyles != null)
            {
                // Style grid
                this.Style = UIHelper.GetStyle(StyleTarget.UserControl, "AssessmentConfigurator", AssessmentStyles);

                // Style Labels
                this.btnQuestionGroup.IsQuestionGroup = true;

                // Style Textboxes
                this.tbCurrentQuestionName.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "AnswerEntry", AssessmentStyles);
                this.tbComboUnitsWarning.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "ComboWarning", AssessmentStyles);
                this.txtAnswerTextEntry.Style = UIHelper.GetStyle(StyleTarget.TextBox, "AnswerEntry", AssessmentStyles);

                // Style Buttons
                btnClose.Style = UIHelper.GetStyle(StyleTarget.Button, this.m_oProductConfiguratorConfiguration.ReadOnly ? "XClose" : "Checkmark", AssessmentStyles);
                btnNotes.Style = UIHelper.GetStyle(StyleTarget.Button, "Notes", AssessmentStyles);
                btnPreviousImage.Style = UIHelper.GetStyle(StyleTarget.Button, "PreviousImage", AssessmentStyles);
                btnNextImage.Style = UIHelper.GetStyle(StyleTarget.Button, "NextImage", AssessmentStyles);
                txtBlockImageName.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "ImageName", AssessmentStyles);

                // Style Border
                this.brdLineNumber.Style = UIHelper.GetStyle(StyleTarget.Border, "LineNumber", AssessmentStyles);
                this.tbLineNumber.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "LineNumber", AssessmentStyles);
                this.brdSectionNavigationAndMessages.Style = UIHelper.GetStyle(StyleTarget.Border, "BelowSectionNavigationAndMessages", AssessmentStyles);

                // Style ScrollViewers
                svQuestions.Initialize(UIHelper.GetStyle(StyleTarget.UserControl, "TouchScrollViewerInline", AssessmentStyles), InTouchMode);
                scrollViewerAnswersOrQuestions.Initialize(UIHelper.GetStyle(StyleTarget.UserControl, "TouchScrollViewerInline", AssessmentStyles), InTouchMode);

                // Style Stack panels
                this.wrapPanelAnswers.Style = UIHelper.GetStyle(StyleTarget.WrapPanel, "Answers", AssessmentStyles);
                this.spQuestions.Style = UIHelper.GetStyle(StyleTarget.StackPanel, "Questions", AssessmentStyles);

                // Style Rectangle
                this.rectQuestionGroupAndQuestions.Style = UIHelper.GetStyle(StyleTarget.Rectangle, "QuestionGroupAndQuestions", AssessmentStyles);

                // Style Border
                this.brdDrawing.Style = UIHelper.GetStyle(StyleTarget.Border, "Drawing", AssessmentStyles);

                // Style Message ScrollViewer
                svMessages.Initialize(UIHelper.GetStyle(StyleTarget.UserControl, "TouchScrollViewerInlineMessages", AssessmentStyles), InTouchMode);
            }
            else
            {
                throw new Exception("No styles found.");
            }


            // Drawing navigation starts hidden; UpdateDrawing shows it when more than one drawing
            // exists.
            btnPreviousImage.Visibility = System.Windows.Visibility.Collapsed;
            btnNextImage.Visibility = System.Windows.Visibility.Collapsed;

            WriteableBitmap btnBackground;
            btnBackground = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon("pack://application:,,,/DECGraphic;Component/resources/LeftArrow.png",
                System.Windows.Media.Colors.White);

            btnPreviousImage.ImageSource = btnBackground;

            btnBackground = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon("pack://application:,,,/DECGraphic;Component/resources/RightArrow.png",
                System.Windows.Media.Colors.White);

            btnNextImage.ImageSource = btnBackground;
        }
        /// <summary>
        /// Builds the shared style dictionary once. It decrypts the base stylesheet beside the
        /// executing assembly and adapts it to the rendering tier and title bar colour. An optional
        /// custom stylesheet is inserted before the final closing tag, and the result is parsed as
        /// XAML. The lock covers only the read and the final store, so two callers that both see
        /// null each build one and the later one is kept.
        /// </summary>
        public static void EnsureStyleDictionaryBuilt(string TitleBarColor)
        {
            ResourceDictionary EnsureStyleDictionaryBuilt;
            lock (m_oStyleLocker)
            {
                EnsureStyleDictionaryBuilt = AssessmentStyles;
            }
            if (EnsureStyleDictionaryBuilt == null)
            {
                // The upper word of RenderCapability.Tier equals 2 when WPF renders with full
                // hardware acceleration.
                bool bDoHardware = System.Windows.Media.RenderCapability.Tier >> 16 == 2;
                string sDir;
                sDir = Assembly.GetExecutingAssembly().Location;
                sDir = sDir.Substring(0, sDir.LastIndexOf("\\"));
                sDir = sDir + "\\";
                Encryption oPasscode = new Encryption();
                string sStylesheet = oPasscode.Decrypt(sDir + "WPFAssessmentConfiguratorStyleDictionary.enc") + Environment.NewLine;

                sStylesheet = TouchQuoteWPFShared.ProcessTouchQuoteStandardStyleSheet(sStylesheet, bDoHardware,TitleBarColor);

                string DynamicStyleDictionary = sDir + "CustomWPFAssessmentConfiguratorStyleDictionary.enc";
                string SoftwareSpecificStylesheet = sDir + "CustomWPFAssessmentConfiguratorStyleDictionarySoftwareMode.enc";
                string SoftwareSpecificStylesheetForHardware = sDir + "CustomWPFAssessmentConfiguratorStyleDictionarySoftwareModeForHardware.enc";
                // Custom overlays in order of preference: the hardware-mode file (only when
                // hardware rendering is on), the software-mode file, then the generic custom file.
                string AFilenameForDynamic = null;
                if (bDoHardware && File.Exists(SoftwareSpecificStylesheetForHardware))
                {
                    AFilenameForDynamic = SoftwareSpecificStylesheetForHardware;
                }
                else if (File.Exists(SoftwareSpecificStylesheet))
                {
                    AFilenameForDynamic = SoftwareSpecificStylesheet;
                }
                else if (File.Exists(DynamicStyleDictionary))
                {
                    AFilenameForDynamic = DynamicStyleDictionary;
                }
                if (!string.IsNullOrEmpty(AFilenameForDynamic))
                {
                    string sStylesheet2 = oPasscode.Decrypt(AFilenameForDynamic);

                    // Inserted before the last closing tag, so the custom entries belong to the
                    // same dictionary and can override earlier keys.
                    int iInsertionPoint = sStylesheet.LastIndexOf("</ResourceDictionary>");
                    sStylesheet = sStylesheet.Insert(iInsertionPoint, sStylesheet2);
                }

                EnsureStyleDictionaryBuilt = (System.Windows.ResourceDictionary)System.Windows.Markup.XamlReader.Load(XmlReader.Create(new StringReader(sStylesheet)));

                lock (m_oStyleLocker)
                {
                    AssessmentStyles = EnsureStyleDictionaryBuilt;
                }
            }
        }
        #endregion

        #region TextEntry
        /// <summary>
        /// Applies the text box value only when the box is visible and its ClearText differs from
        /// the current answer. Item1 is that apply's auto-advance result, or true when nothing was
        /// pending; Item2 says whether the Q&amp;A was rebuilt. For example, answer "36" with "36"
        /// in the box returns (true, false) and does no work.
        /// </summary>
        private async Task<Tuple<bool,bool>> TrySaveTextEntryFieldAsync()
        {
            bool bRet = true;
            bool RefreshedQuestions = false;
            Exception SoftError = null;
            if (txtAnswerTextEntry.Visibility == Visibility.Visible)
            {
                string NewText = txtAnswerTextEntry.ClearText;
                string OldText = this.CurrentQuestion.AnswerText;
                if (NewText != OldText)
                {
                    QuestionInformation oSameQuestion;
                    QuestionSectionInformation oSameSection;
                    List<AssessmentConfiguratorMessage> oMessages;
                    ArrayList oPrimes;
                    StepInformation oSameStep;
                    HandleAcceptTextEntry(this.CurrentQuestion, NewText, false, out bRet, out RefreshedQuestions, out SoftError, out oSameQuestion, out oSameSection, out oMessages, out oPrimes, out oSameStep);
                    // Redisplays or advances right away, without auto-closing, because the caller
                    // is about to navigate somewhere itself.
                    await PerformUILogicAfterChangeTextQuestionAsync(SoftError, bRet, oSameQuestion, oSameSection, oMessages, oPrimes, false, oSameStep);
                }
            }
            return new Tuple<bool,bool>(bRet, RefreshedQuestions);
        }
        /// <summary>
        /// Shows any soft error, then either advances or refocuses the box and redisplays the same
        /// section or step. After that it applies any new messages and drawing.
        /// </summary>
        private async Task PerformUILogicAfterChangeTextQuestionAsync(Exception oSoftError, bool DoAutoAdvance, QuestionInformation SameQuestion, QuestionSectionInformation SameSection, List<AssessmentConfiguratorMessage> CalculatedMessages, ArrayList DrawingPrimes, bool AutoCloseIfNoNextQuestion, StepInformation sameStep)
        {
            if (oSoftError != null)
            {
                ShowErrorHandlerForm(oSoftError);
            }
            if (DoAutoAdvance)
            {
                if (this._activeSteps == null)
                {
                    await AutoAdvanceFromSpecifiedQuestionAsync(SameQuestion, SameSection, AutoCloseIfNoNextQuestion);
                }
                else
                {
                    await AutoAdvanceFromSpecifiedQuestionForStepsAsync(SameQuestion, sameStep, AutoCloseIfNoNextQuestion);
                }
            }
            else
            {
                this.txtAnswerTextEntry.Focus();
                if (this._activeSteps == null)
                {
                    this.DisplaySection(SameSection, null, SameQuestion);
                }
                else
                {
                    this.DisplaySection(null, sameStep, SameQuestion);
                }
            }
            if (CalculatedMessages != null)
            {
                this.ComputeMessages(CalculatedMessages);
            }
            if (DrawingPrimes != null)
            {
                this.UpdateDrawing(DrawingPrimes);  
            }
        }

        /// <summary>
        /// Enter applies the text like the prompt does, then moves focus onward so the box is not
        /// refocused on the old question.
        /// </summary>
        internal async void txtAnswerTextEntry_KeyDown(object sender, KeyEventArgs e)
        {
            if (txtAnswerTextEntry.Visibility == Visibility.Visible)
            {
                if ((e.Key == Key.Return || e.Key == Key.Return))
                {
                    await HandleTextQuestionEntry();
                    e.Handled = true;
                    txtAnswerTextEntry.MoveFocus(new TraversalRequest(FocusNavigationDirection.Next));
                }
            }
        }

        /// <summary>
        /// Applies the typed text with auto-advance and auto-close enabled, so confirming the last
        /// needed answer can finish the form.
        /// </summary>
        internal async Task HandleTextQuestionEntry()
        {
            QuestionInformation oSameQuestion;
            bool DoAutoAdvance;
            Exception SoftError;
            QuestionSectionInformation oSameSection;
            List<AssessmentConfiguratorMessage> oMessages;
            ArrayList oPrimes;
            StepInformation oSameStep;
            HandleAcceptTextEntry(this.CurrentQuestion, txtAnswerTextEntry.ClearText, true, out DoAutoAdvance, out bool RefreshedQuestions, out SoftError, out oSameQuestion, out oSameSection, out oMessages, out oPrimes, out oSameStep);
            await PerformUILogicAfterChangeTextQuestionAsync(SoftError, DoAutoAdvance, oSameQuestion, oSameSection, oMessages, oPrimes, true, oSameStep);
        }
        /// <summary>
        /// Ends the session. A non-nomenclature group without windows just closes. Otherwise,
        /// unless read-only, a worker thread prepares the configured group and converts a group
        /// into a line. Success stores the line and notes; failure asks whether to leave without
        /// saving. Cancelling there keeps the control open and clears FormIsClosing.
        /// </summary>
        private async Task PerformFinishLogicAsync()
        {
            if (this.FormIsClosed == true) return;

            if (this.AssessmentWindowGroup.DataAccess.IsNomenclatureBrand == false 
                && this.AssessmentWindowGroup.WindowCount() == 0)
            {
                UIHelper.HideTouchKeyboard();
                this.FormIsClosed = true;
                this.FinishedResetEvent.Set();
                return;
            }

            if (!this.m_oProductConfiguratorConfiguration.ReadOnly)
            {
                AssessmentConfiguratorController.ShowThreadedMessage(DecGraphicResources.Strings.TQ4WinSavingLine);

                clsLineItemMaster oMainLine = null;
                Exception oException = null;
                await Task.Run(() =>
                {
                    try
                    {
                        // The existing comment covers the limitation pass. When no configuration
                        // existed at start or it was rejected, auto-build makes a new configured
                        // group.
                        if (this.AssessmentWindowGroup.DataAccess.IsNomenclatureBrand == true)
                        {
                            // When calling autobuild and it fails the assessment window will be 
                            // partially calculated such that Cleanup will fail causing unmapped
                            // objects.  For nomenclature bad data cases calling CalcLims on 
                            // ConfiguredWindowGroup will clear all the mapped objects (i.e. null all Assessment properties).
                            this.AssessmentWindowGroup.CalcAllLimitations(false, true, this.ForEdit);
                            if (!this.ConfigurationWasPreviouslyPresent || this.ConfiguredWindowGroupIsRejected)
                            {
                                AWindowGroup oSafeNomenclatureWindowGroup = null;
                                try
                                {
                                    oSafeNomenclatureWindowGroup = BusinessLogicNomenclature.PerformAutoBuild(
                                        this.ForEdit ? this.m_oProductConfiguratorConfiguration.EditedLIM : this.m_oProductConfiguratorConfiguration.BaseLIM,
                                        this.AssessmentWindowGroup,
                                        this.m_oProductConfiguratorConfiguration.AllDataAccess,
                                        this.m_oProductConfiguratorConfiguration.ScreensRequired,
                                        this.NumericDisplayParameters,
                                        this.m_oProductConfiguratorConfiguration.SpecialOrderUnitByDefault,
                                        this.m_oProductConfiguratorConfiguration.ConfiguratorAppObject);
                                }
                                finally
                                {
                                    // PerformAutoBuild needs to make a new window group so we set ConfiguredWindorGroup after calling due to the below behavior.
                                    this.ConfiguredWindowGroup = oSafeNomenclatureWindowGroup;

                                    //  Triggers when ConfiguredWindowGroup is not null
                                    //      Either initializing a Quote line and didn't load one 
                                    //      OR went through non compliant path and need to "repair" the configuration
                                    if (this.ConfiguredWindowGroupIsRejected)
                                    {
                                        this.ConfiguredWindowGroupIsRejected = (this.ConfiguredWindowGroup == null);
                                    }
                                }
                            }
                        }
                        else
                        {
                            this.AssessmentWindowGroup.CalcAllLimitations(false, true, this.ForEdit);
                            
                            // The configured group is a new object built from cloned data access
                            // and a snapshot of the assessment group, so later changes to one do
                            // not reach the other.
                            WindowGroupCloneSnapshot snapshot = this.AssessmentWindowGroup.GetSnapshotForClone();

                            AWindowGroup oSafeNomenclatureWindowGroup = (AWindowGroup)(((IAppDataAccess)((ICloneable)this.AssessmentWindowGroup.DataAccess).Clone()).GetWindowGroupStandardObject());
                            oSafeNomenclatureWindowGroup.ApplySnapshotForClone(snapshot);
                            
                            this.ConfiguredWindowGroup = oSafeNomenclatureWindowGroup;
                            this.ConfiguredWindowGroup.BaseNumber = this.AssessmentWindowGroup.BaseNumber;
                        }
                        // With a usable configured group the line is converted from it and the
                        // assessment is saved onto it. Otherwise the assessment group itself is
                        // converted and marked as an assessment line without mismatches.
                        bool ForAssessmentWG = (this.ConfiguredWindowGroup != null && this.ConfiguredWindowGroupIsRejected == false);

                        oMainLine = this.ConvertWGToLIM(!ForAssessmentWG);

                        if (ForAssessmentWG)
                        {
                            Convertor oConvertor = new Convertor(m_oProductConfiguratorConfiguration.NoClientStockUnits, m_oProductConfiguratorConfiguration.ConfiguratorAppObject, true);
                            oConvertor.SaveAssessmentToConfiguredLine(oMainLine, AssessmentWindowGroup, m_oProductConfiguratorConfiguration.VersionInfo, ConfiguredWindowGroup, false);
                            if (AssessmentWindowGroup.DataAccess.IsNomenclatureBrand == false)
                            {
                                oConvertor.SaveTouchQuoteGridToConfiguredLine(oMainLine, AssessmentWindowGroup, this._activeSteps, this.AllSections);
                            }
                        }
                        else
                        {
                            oMainLine.SetAsAssessmentLine();
                            oMainLine.TouchQuote.AssessmentMismatches = null;
                        }
                    }
                    catch (Exception ex)
                    {
                        oException = ex;
                    }
                });
                AssessmentConfiguratorController.HideThreadedMessage();

                if (oException == null)
                {
                    if (this.m_oProductConfiguratorConfiguration.UserConfigurationChanges != null)
                    {
                        this.m_oProductConfiguratorConfiguration.UserConfigurationChanges.FinishAndProcessTracking(UserConfigurationChangeWorkflows.AssessmentModeFinish);
                    }
                    if (this.HasChangedNotes)
                    {
                        ((clsLineItem)oMainLine.LineItems[0]).LINotes = this.NewNotesData;
                    }
                    this.AcceptedLine = oMainLine;
                    this.FormIsAccepted = true;
                }
                else
                {
                    ShowErrorHandlerForm(oException);
                    // OK falls through and closes without an accepted line; any other choice
                    // returns and keeps the control open.
                    System.Windows.Forms.DialogResult oResult = await HostForm.ShowMessageBoxAsync(DecGraphicResources.Strings.AssessmentConfiguratorExitWithoutSaving, System.Windows.Forms.MessageBoxButtons.OKCancel);
                    if (oResult != System.Windows.Forms.DialogResult.OK)
                    {
                        this.FormIsClosing = false;
                        return;
                    }
                }
            }
            UIHelper.HideTouchKeyboard();
            this.FormIsClosed = true;
            this.FinishedResetEvent.Set();
        }

        /// <summary>
        /// Shows the error dialog modally over the caller's parent window, blocking until it is
        /// closed.
        /// </summary>
        private void ShowErrorHandlerForm(Exception exception)
        {
            using (ErrorHandler handler = new ErrorHandler(exception))
            {
                handler.ShowDialog(new WinFormsWindowHandleWrapper(m_oProductConfiguratorConfiguration.ParentWindowHandle));
            }
        }

        /// <summary>
        /// true picks the assessment group and false the configured group. Edits convert against
        /// the edited line and copy its special-order approval flag back into the configuration.
        /// New lines use the base line, or the edited line when there is no base line.
        /// </summary>
        private clsLineItemMaster ConvertWGToLIM(bool ForAssessmentWG)
        {
            AWindowGroup WG = ((ForAssessmentWG == true) ? this.AssessmentWindowGroup : this.ConfiguredWindowGroup);
            Convertor oConvertor = new Convertor(this.m_oProductConfiguratorConfiguration.NoClientStockUnits, this.m_oProductConfiguratorConfiguration.ConfiguratorAppObject, true);

            clsLineItemMaster oLIM;
            if (this.ForEdit)
            {
                oLIM = oConvertor.ConvertWGToLIMForEditLine(this.m_oProductConfiguratorConfiguration.EditedLIM,
                    WG,
                    ConfigurationStatus.AccessoriesAccepted,
                    this.m_oProductConfiguratorConfiguration.CenterpointAppConfig,
                    this.m_oProductConfiguratorConfiguration.KeepOverrideDealerPricing,
                    this.m_oProductConfiguratorConfiguration.KeepOverrideCustomerPricing,
                    this.m_oProductConfiguratorConfiguration.VersionInfo,
                    null,
                    DecGraphicResources.Strings.SpecialDescription,
                    this.m_oProductConfiguratorConfiguration.NextMinorLineNumber,
                    default(InitialConfigurationMethods),
                    null);
                m_oProductConfiguratorConfiguration.ForceQuoteSpecialOrderApproval = WG.ForceQuoteSpecialOrderApproval;
            }
            else
            {
                oLIM = oConvertor.ConvertWGToLIMForNewLine(this.m_oProductConfiguratorConfiguration.BaseLIM ?? this.m_oProductConfiguratorConfiguration.EditedLIM,
                           WG,
                           ConfigurationStatus.AccessoriesAccepted,
                           this.m_oProductConfiguratorConfiguration.CenterpointAppConfig,
                           this.m_oProductConfiguratorConfiguration.IsDealerQuoteLine,
                           this.m_oProductConfiguratorConfiguration.KeepOverrideDealerPricing,
                           this.m_oProductConfiguratorConfiguration.KeepOverrideCustomerPricing,
                           this.m_oProductConfiguratorConfiguration.VersionInfo,
                           null,
                           DecGraphicResources.Strings.SpecialDescription,
                           this.m_oProductConfiguratorConfiguration.NextMinorLineNumber,
                           default(InitialConfigurationMethods),
                           true);
            }
            return oLIM;
        }
        #endregion
        #region Notes

        /// <summary>
        /// Opens the notes dialog with the current section as its parent column; in step mode
        /// CurrentSection may be null, leaving the column at its defaults. Notes and the icon
        /// change only when the dialog reports changes.
        /// </summary>
        private async void btnNotes_Click(object sender, RoutedEventArgs e)
        {
            var parentSectionID = new AssessmentTQColumn();
            if (this.CurrentSection != null)
            {
                parentSectionID.ColumnID = this.CurrentSection.UniqueIdentifier;
                parentSectionID.Header = this.CurrentSection.SectionName;
                parentSectionID.SpecialColumnType = (this.CurrentSection.SectionType
                                                   == QuestionSectionType.Dimensions)
                                                   ? AssessmentTQSpecialColumnType.DimensionColumn
                                                   : AssessmentTQSpecialColumnType.None;
            }

            ucLineItemNotes oNotesControl = new ucLineItemNotes(
                m_oProductConfiguratorConfiguration.CenterpointApplicationObject,
                m_oEditedLI,
                this.NewNotesData,
                this.m_oProductConfiguratorConfiguration.Quote,
                m_oProductConfiguratorConfiguration.EditedLIM,
                m_oNoteRuntimeInformation,
                this.m_oProductConfiguratorConfiguration.ReadOnly,
                AssessmentStyles,
                parentSectionID);

            await AssessmentConfiguratorController.RunConfiguratorModalDialogControl(oNotesControl);

            if (oNotesControl.MadeChanges == true)
            {
                this.NewNotesData = oNotesControl.NewLINotesData;
                this.HasChangedNotes = true;
                this.RefreshNotesImage();
            }
        }

        #endregion

        /// <summary>
        /// FormIsClosing is set first, so focus events during closing do not open the number
        /// prompt. Pending text is saved unless read-only, and a save that returns false keeps the
        /// control open.
        /// </summary>
        private async void btnClose_Click(object sender, RoutedEventArgs e)
        {
            this.FormIsClosing = true;
            if (!this.FormIsClosed)
            {
                if (!this.m_oProductConfiguratorConfiguration.ReadOnly)
                {
                    var tskSaveText = TrySaveTextEntryFieldAsync();
                    var result = await tskSaveText;
                    bool bRet = result.Item1;
                    if (bRet == false) return;
                }
            }
            await this.PerformFinishLogicAsync();
        }


        /// <summary>
        /// Numbers line items depth first, parent before children, giving each one whose Number is
        /// -999999 the next value. For example, a parent and a child both at -999999 with iNumber 5
        /// become 5 and 6, and iNumber ends at 7.
        /// </summary>
        private void AssignMinorLineNumber(clsLineItem oLI, ref int iNumber)
        {
            if (oLI.Number == -999999)
            {
                oLI.Number = iNumber;
                iNumber = iNumber + 1;
            }
            foreach (clsLineItem oChildLI in oLI.LineItems)
            {
                AssignMinorLineNumber(oChildLI, ref iNumber);
            }
        }

        #region Find Methods
        /// <summary>
        /// An ID match ends the search at once. The first case-insensitive name match is kept
        /// unless a later step matches the ID. For example, with A(ID 1) and B(ID 2), FindStep(2,
        /// "a") first picks A by name and then returns B.
        /// </summary>
        private StepInformation FindStep(int id, string header)
        {
            StepInformation selectedSection = null;
            foreach (StepInformation oNextSection in this._activeSteps.Steps)
            {
                if (oNextSection.ID == id)
                {
                    selectedSection = oNextSection;
                    break;
                }
                if (selectedSection == null)
                {
                    if (!string.IsNullOrEmpty(header))
                    {
                        if (string.Equals(header, oNextSection.DisplayName, StringComparison.OrdinalIgnoreCase))
                        {
                            selectedSection = oNextSection;
                        }
                    }
                }
            }
            return selectedSection;
        }

        /// <summary>
        /// For each section in order, it checks the dimensions flag, then the ID, then the name.
        /// The first two end the search; the first name match is kept unless a later section
        /// matches by the flag or the ID.
        /// </summary>
        public QuestionSectionInformation FindSection(Guid ID, string Header, bool IsDimensionsSection)
        {
            QuestionSectionInformation selectedSection = null;
            foreach (QuestionSectionInformation oNextSection in this.AllSections)
            {
                if (IsDimensionsSection && oNextSection.SectionType == QuestionSectionType.Dimensions)
                {
                    selectedSection = oNextSection;
                    break;
                }
                if (oNextSection.UniqueIdentifier == ID)
                {
                    selectedSection = oNextSection;
                    break;
                }
                if (selectedSection == null)
                {
                    if (!string.IsNullOrEmpty(Header))
                    {
                        if (string.Equals(Header, oNextSection.SectionName, StringComparison.OrdinalIgnoreCase))
                        {
                            selectedSection = oNextSection;
                        }
                    }
                }
            }
            return selectedSection;
        }
        #endregion

        #region UserControl
        /// <summary>
        /// The first load draws, because layout sizes are known now, and focuses the text box when
        /// it is showing.
        /// </summary>
        private void Form_Loaded(object sender, RoutedEventArgs e)
        {
            if (!this.HasBeenLoaded)
            {
                this.HasBeenLoaded = true;
                this.UpdateDrawing();


                if (this.txtAnswerTextEntry.Visibility == Visibility.Visible)
                {
                    Keyboard.Focus(this.txtAnswerTextEntry);
                }
            }
        }
        /// <summary>
        /// Ends without saving; AcceptedLine stays null.
        /// </summary>
        public void DoCancel()
        {
            this.FormIsClosed = true;
            this.FinishedResetEvent.Set();
        }
        /// <summary>
        /// Width comes from the left column; height is the average of the drawing and question
        /// rows. For example, 600 and 400 give 500.
        /// </summary>
        private void GetDrawingSize(out int drawingWidth, out int drawingHeight)
        {
            drawingWidth = Convert.ToInt32(this.colLeftSide.ActualWidth);

            drawingHeight = Convert.ToInt32((this.rowDrawing.ActualHeight + this.rowQuestions.ActualHeight) / 2);
        }
        /// <summary>
        /// Runs on every layout pass. It records the first pass and shifts the close button clear
        /// of the extra scroll bar width. The spacer appears when answers are taller than the
        /// viewport minus the button: extent 900, viewport 800, button 60 gives 900 &gt; 740, so it
        /// is shown. The buffers are rebuilt only when the size changes and is positive.
        /// </summary>
        private void UserControl_LayoutUpdated(object sender, EventArgs e)
        {
            this.m_bLayoutUpdated = true;
            var oScrollViewer = scrollViewerAnswersOrQuestions.ScrollViewer;
            this.btnClose.Margin = new System.Windows.Thickness(10, 10, 10 + scrollViewerAnswersOrQuestions.AdditionalVerticalScrollBarWidth, 10);
            if (wrapPanelAnswers.Visibility == Visibility.Visible && wrapPanelAnswers.Children.Count > 0)
            {
                bool bNeedShown = oScrollViewer.ExtentHeight > (oScrollViewer.ViewportHeight - btnClose.ActualHeight);
                this.m_oBelowAnswerEmptySpaceForButtons.Width = oScrollViewer.ViewportWidth;
                this.m_oBelowAnswerEmptySpaceForButtons.Height = btnClose.ActualHeight;
                m_oBelowAnswerEmptySpaceForButtons.Visibility = bNeedShown ? Visibility.Visible : Visibility.Collapsed;
            }

            int iWidth = 0;
            int iHeight = 0;
            this.GetDrawingSize(out iWidth, out iHeight);
            if ((m_iDrawingHeight != iHeight || m_iDrawingWidth != iWidth) && iWidth > 0 && iHeight > 0)
            {
                UpdateDrawingBitmap(iWidth, iHeight);
                UpdateDrawing(this.m_oLatestPrimes);
            }
        }
        /// <summary>
        /// Frees the old buffers, makes a new GDI+ bitmap, and creates a shared section of width ×
        /// height × 4 bytes. The view is mapped, and a WPF bitmap is created over the same section
        /// with a stride of width × 4. For example, 400×300 needs 480000 bytes with a 1600-byte
        /// stride.
        /// </summary>
        private void UpdateDrawingBitmap(int drawingWidth, int drawingHeight)
        {
            this.m_iDrawingHeight = drawingHeight;
            this.m_iDrawingWidth = drawingWidth;
            this.CleanupDrawing();
            this.m_oDrawingSource = new Bitmap(drawingWidth, drawingHeight);
            uint iNumBytesNeededForLocalMapping = (uint)(drawingWidth * drawingHeight * m_oPixelFormat.BitsPerPixel / 8);
            this.m_iDrawingFileMapping = FileSystemHelper.CreateFileMapping(INVALID_HANDLE_VALUE, IntPtr.Zero, PAGE_READWRITE, 0, iNumBytesNeededForLocalMapping, null);
            this.m_iDrawingMapViewOfFile = FileSystemHelper.MapViewOfFile(this.m_iDrawingFileMapping, FILE_MAP_ALL_ACCESS, 0, 0, iNumBytesNeededForLocalMapping);
            this.m_oDrawingTarget = (System.Windows.Interop.InteropBitmap)System.Windows.Interop.Imaging.CreateBitmapSourceFromMemorySection(this.m_iDrawingFileMapping, drawingWidth, drawingHeight, m_oPixelFormat, drawingWidth * m_oPixelFormat.BitsPerPixel / 8, 0);
            imgDrawing.Source = this.m_oDrawingTarget;
        }
        /// <summary>
        /// Public entry for releasing the drawing resources.
        /// </summary>
        public void Cleanup()
        {
            this.CleanupDrawing();
        }
        /// <summary>
        /// Detaches the image first so WPF stops reading the section, then disposes the bitmap and
        /// closes the section handle. The fields are reset, so a repeat call skips those steps.
        /// </summary>
        private void CleanupDrawing()
        {
            imgDrawing.Source = null;
            if (m_oDrawingSource != null)
            {
                m_oDrawingSource.Dispose();
                m_oDrawingSource = null;
            }
            if (m_iDrawingFileMapping != IntPtr.Zero)
            {
                FileSystemHelper.CloseHandle(m_iDrawingFileMapping);
                m_iDrawingFileMapping = IntPtr.Zero;
            }
        }
        /// <summary>
        /// When collapsed and holding more than one message, it shows a single count button at
        /// Aggregate level if any message is not Informational; a single message is always shown as
        /// is. For example, three messages with one warning show one "3" button at Aggregate. When
        /// expanded, every message gets its own button.
        /// </summary>
        private void RefreshMessagesList(object sender, RoutedEventArgs e)
        {
            ClearMessages();
            if (!IsDisplayingMessages && MessagesHoldingArea.Count > 1)
            {
                LimitationLevels level = LimitationLevels.Informational;
                foreach (var message in MessagesHoldingArea)
                {
                    if (message.Level != LimitationLevels.Informational)
                    {
                        level = LimitationLevels.Aggregate;
                        break;
                    }
                }
                AssessmentConfiguratorMessage message2 = new AssessmentConfiguratorMessage(string.Format(DecGraphicResources.Strings.AssessmentMessageCount, MessagesHoldingArea.Count), level, (Question)null, (Dimension)null);
                spMessages.Children.Add(CreateMessageButton(message2, AssessmentStyles));
            }
            else
            {
                foreach (var message2 in MessagesHoldingArea)
                {
                    spMessages.Children.Add(CreateMessageButton(message2, AssessmentStyles));
                }
            }
        }
        /// <summary>
        /// Removes buttons from the end backwards so indexes stay valid, unhooking each click
        /// handler first.
        /// </summary>
        private void ClearMessages()
        {
            for (var i = this.spMessages.Children.Count - 1; i >= 0; i--)
            {
                MessageButton oChildButton = ((MessageButton)this.spMessages.Children[i]);
                oChildButton.Click -= new RoutedEventHandler(oLimitationButton_Click);
                spMessages.Children.Remove(oChildButton);
            }
        }
        /// <summary>
        /// Every message button uses the shared style and template, and its click toggles the
        /// expanded list.
        /// </summary>
        private MessageButton CreateMessageButton(AssessmentConfiguratorMessage Message, ResourceDictionary Styles)
        {
            MessageButton retVal = new MessageButton(Message, AssessmentStyles);
            retVal.Style = UIHelper.GetStyle(StyleTarget.Button, "LimitationMessage", Styles);
            retVal.Template = (ControlTemplate)this.Resources["ctMessageButton"];
            retVal.Click += new RoutedEventHandler(oLimitationButton_Click);
            return retVal;
        }
        /// <summary>
        /// Each click switches between the summary and the full list.
        /// </summary>
        private void oLimitationButton_Click(object sender, RoutedEventArgs e)
        {
            IsDisplayingMessages = !IsDisplayingMessages;
            this.RefreshMessagesList(null, null);
        }
        #endregion

        /// <summary>
        /// Ignores focus while closing or while a prompt is already running; the flag is cleared in
        /// finally even if the prompt throws.
        /// </summary>
        private async void txtAnswerTextEntry_GotFocus(object sender, RoutedEventArgs e)
        {
            if (this.FormIsClosing == true) return;
            if (this.AnswerTextInFocus == true) return;
            try
            {
                this.AnswerTextInFocus = true;
                await HandleAnswerPrompt();
            }
            finally
            {
                this.AnswerTextInFocus = false;
            }
        }

        #region IModalControl Members

        public System.Threading.ManualResetEvent ResetEvent
        {
            get { return this.FinishedResetEvent; }
        }

        public double? ExpandToHeightWidthRatio
        {
            get { return 0.7857142857142857; }
        }

        /// <summary>
        /// A click outside counts as pressing close, but only after the first layout pass.
        /// </summary>
        public void HandleClickOutsideBounds()
        {
            if (m_bLayoutUpdated == true)
            {
                this.btnClose_Click(null, null);
            }
        }

        #endregion

        /// <summary>
        /// Skipped while a focus-started prompt is running, so one click does not open two prompts.
        /// </summary>
        private async void txtAnswerTextEntry_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            if (this.AnswerTextInFocus == true) return;
            await HandleAnswerPrompt();
        }

        /// <summary>
        /// Integer questions open a number prompt; any other type, with a missing type treated as
        /// Float, shows the touch keyboard instead. LastQuestion makes a repeat call for the same
        /// question reset itself and return false without prompting. A blank answer also resets it.
        /// </summary>
        private async Task<bool> HandleAnswerPrompt()
        {
            if (CurrentQuestion.QuestionType.GetValueOrDefault(QuestionTypes.Float) == QuestionTypes.Integer)
            {
                if (this.CurrentQuestion == this.LastQuestion)
                {
                    this.LastQuestion = null;
                    return false;
                }
                this.LastQuestion = this.CurrentQuestion;

                UIHelper.HideTouchKeyboard();

                ucPromptNumber oControl = new ucPromptNumber(null, this.CurrentQuestion.QuestionText, this.txtAnswerTextEntry.Text, true, this.m_oProductConfiguratorConfiguration.ReadOnly, true);
                await HostForm.RunModalDialogControlAsync(oControl);

                var answerFloat = oControl.Number;
                if (answerFloat.HasValue)
                {
                    // The chosen number is written into the box and applied as if Enter had been
                    // pressed.
                    this.txtAnswerTextEntry.Text = answerFloat.Value.ToString();
                    await HandleTextQuestionEntry();
                }
                else
                {
                    string answerString = oControl.Value;
                    if (!string.IsNullOrWhiteSpace(answerString))
                    {
                        this.txtAnswerTextEntry.Text = answerString;
                        await HandleTextQuestionEntry();
                    }
                    else
                    {
                        this.LastQuestion = null;
                    }
                }
            }
            else
            {
                this.LastQuestion = this.CurrentQuestion;
                UIHelper.DisplayTouchKeyboard(UIHelper.TouchKeyboardLayout.AlphaExtended);
            }
            return true;
        }

        /// <summary>
        /// Picks the drawing with the largest DisplayOrder below the current one, wrapping to the
        /// largest overall. For example, with orders 1, 2, 3 and current 1, nothing is below, so 3
        /// is chosen.
        /// </summary>
        private void btnPreviousImage_Click(object sender, RoutedEventArgs e)
        {
            if (this.CurrentDrawings == null)
            {
                return;
            }

            DrawingSection oPrevDrawing = (from x in this.CurrentDrawings
                                              where x.DisplayOrder < this.CurrentDrawingIndex
                                              orderby x.DisplayOrder
                                              select x).LastOrDefault<DrawingSection>();

            if (oPrevDrawing == null)
            {
                oPrevDrawing = (from x in this.CurrentDrawings
                                orderby x.DisplayOrder
                                select x).LastOrDefault<DrawingSection>();
            }

            if (oPrevDrawing != null)
            {
                this.CurrentDrawingNumber = oPrevDrawing.DrawMeNumber;
                this.CurrentDrawingIndex = oPrevDrawing.DisplayOrder;
                this.UpdateDrawing(this.CalculateDrawing());
            }
        }

        /// <summary>
        /// Picks the drawing with the smallest DisplayOrder above the current one, wrapping to the
        /// smallest overall. For example, with orders 1, 2, 3 and current 3, the next is 1.
        /// </summary>
        private void btnNextImage_Click(object sender, RoutedEventArgs e)
        {
            if (this.CurrentDrawings == null)
            {
                return;
            }

            DrawingSection oNextDrawing = (from x in this.CurrentDrawings
                                          where x.DisplayOrder > this.CurrentDrawingIndex
                                          orderby x.DisplayOrder
                                          select x).FirstOrDefault<DrawingSection>();

            if (oNextDrawing == null)
            {
                oNextDrawing = (from x in this.CurrentDrawings
                                orderby x.DisplayOrder
                                select x).FirstOrDefault<DrawingSection>();
            }

            if (oNextDrawing != null)
            {
                this.CurrentDrawingNumber = oNextDrawing.DrawMeNumber;
                this.CurrentDrawingIndex = oNextDrawing.DisplayOrder;
                this.UpdateDrawing(this.CalculateDrawing());
            }
        }

        /// <summary>
        /// Keeps only text matched by the configured pattern, joining every match in order; an
        /// empty pattern returns the answer unchanged. For example, the pattern [0-9./ ] turns "36
        /// 1/2in" into "36 1/2".
        /// </summary>
        private string GetAllowedCharactersFromAnswer(string sAnswer)
        {
            if (AssessmentWindowGroup.ParadigmPlusAppConfig.AllowedCharactersRegEx.Length > 0)
            {
                string sRet = string.Empty;
                Regex rgx = new Regex(AssessmentWindowGroup.ParadigmPlusAppConfig.AllowedCharactersRegEx);
                foreach (Match m in rgx.Matches(sAnswer))
                {
                    sRet += m.Value;
                }
                return sRet;
            }
            return sAnswer;
        }
    }
}
