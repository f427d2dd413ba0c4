/*
 * Builds a property-grid panel showing what the selected windows of a window group have in common
 * (questions, dimensions, grille choices, apply-image buttons and mull-group wrapping questions)
 * and sends the grid's edits back into the business logic. Initialize stores the group, an
 * optional window set index and the configuration, while SelectedWindows and SelectedWindowSets
 * supply the selection. Update then saves expanded, scroll and selection state, clears the grid,
 * rebuilds every category through AddCategories and restores that state. Each grid item carries a
 * tag object naming what it edits; OnPropChanged, OnButtonClick and OnHelpClick read that tag to
 * pick the business-logic call and then raise PropertyChanged so the host can refresh. Several
 * dictionaries keep generated GUIDs stable across rebuilds, and two fields record the first
 * unlocked items used as auto-advance starting points.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using DorroTo.PropControl;
using PropControlResources = DorroTo.PropControl.PropControlResources;
using WeltaRia;
using WeltaRia.BusinessLogic;
using WeltaRia.BusinessLogic.Resources;
using WeltaRia.CommonQAManagement;
using WeltaRia.UI;
using System.Collections.Generic;
using WrapQuestionTag = WeltaRia.Wrap.WrapQuestionControlB.WrapQuestionTag;
using CommonLibrary = ZALDETIA.CommonLibrary;

namespace WeltaRia.DEC
{
    /// <summary>
    /// Wraps a single grid control, propControl1, and relays its navigation, selection and tab
    /// events through events of its own, so a host can drive the grid through this control's
    /// methods and events.
    /// </summary>
    public class WindowQuestionCommonControlB : UserControl
    {
        /// <summary>
        /// Public labels for the apply-image category and its items; the category and the apply
        /// button use the same text.
        /// </summary>
        public const string APPLY_IMAGE_CATEGORY_LABEL = "Apply Image";
        public const string APPLY_IMAGE_LABEL = "Apply Image";
        public const string APPLY_IMAGE_RESET_LABEL = "Remove Applied Image";
        public const string APPLY_IMAGE_PATH_LABEL = "Applied Image Path";

        /// <summary>
        /// Index of the edited window set in oWG.WindowSets, or -1 when the panel works from a
        /// window selection instead. Update looks the index up again from m_oWS because the set's
        /// position in the list can change.
        /// </summary>
        private int ixWS = -1;
        /// <summary>
        /// Window set being edited, or null; when set, Update takes its subunits and windows as the
        /// source windows instead of fetching them through m_alWindows.
        /// </summary>
        private AWindowset m_oWS = null;
        private AWindowGroup oWG = null;
        private DorroTo.PropControl.PropControl propControl1;
        /// <summary>
        /// IDs of the selected windows, set through SelectedWindows; used to fetch the source
        /// windows when no window set is given, and passed to the all-units checks and to common
        /// changes.
        /// </summary>
        private List<Guid> m_alWindows = null;
        /// <summary>
        /// Armed by the SelectedWindows setter in graphic mode when the selection changes; the next
        /// Update selects the first auto-advance control and then clears it.
        /// </summary>
        private bool m_bSelectFirstUnAnsweredQuestion = false;

        /// <summary>
        /// Appended to a dimension or question label, which is then locked, when that item needs
        /// every unit of its window set selected and they are not all selected.
        /// </summary>
        private const string sAllUnitsRequired = " (SELECT ALL UNITS)";
        /// <summary>
        /// Text shown when the selected windows disagree on a value, as for the current grille app
        /// or pattern and the applied image path.
        /// </summary>
        private string sMixedAnswerLabel = PropControlResources.Strings.AnswersDiffer;
        /// <summary>
        /// Open-file dialog filter used by the apply-image button, listing common bitmap and
        /// compressed image extensions.
        /// </summary>
        private const string APPLIED_IMAGE_FILTER =
            "Images (*.bmp;*.gif;*.ico;*.jpg;*.jpeg;*.png;*.tiff)|*.bmp;*.gif;*.ico;*.jpg;*.jpeg;*.png;*.tiff";

        /// <summary>
        /// Hosts can set and read this through NeedsRefreshing; within this class it is only
        /// cleared, at the end of Update.
        /// </summary>
        private bool m_bNeedsRefreshing = false;
        /// <summary>
        /// Set just before PropertyChanged is raised for a common-item change, so the next
        /// PropertySelected event from the grid is swallowed instead of forwarded;
        /// propControl1_PropertySelected clears it again.
        /// </summary>
        private bool m_bIgnoreSelection = false;
        /// <summary>
        /// Set in Dispose so OnPropChanged ignores change events that arrive while the control is
        /// being torn down.
        /// </summary>
        private bool m_bDisposing = false;
        /// <summary>
        /// Static, so every instance shares it: whether common changes reach all window sets. When
        /// true, Update widens the target windows to every set; Initialize sets it false in graphic
        /// mode, and the Global Common item writes it back.
        /// </summary>
        private static bool m_fApplyToAll = true;

        /// <summary>
        /// Tag stored on each common grid item. oType picks the handling path, and oWL is the
        /// window list a change is applied to; the grille fields are filled only on grille items.
        /// </summary>
        public class WindowCommonQuestionTag
        {
            public WindowCommonEnum oType;
            public Question oQ;
            public Dimension oD;
            public QuestionGroup oQG;
            public WindowList oWL;
            public GrilleAppList CommonGrilleApps;
            public GrillePatternList CommonGrillePatterns;
            public AGrilleApp SelectedGrilleApp;
            public AGrillePattern SelectedGrillePattern;
        }
        /// <summary>
        /// Window set ID to (dimension ID to grid GUID), filled by CacheWSID, so a window set
        /// dimension keeps the same grid ID across rebuilds and SelectDimension(ws, d) can find it.
        /// </summary>
        private Dictionary<Guid, Dictionary<Guid, Guid>> m_oWindowSetDimensionCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();

        private NumericDisplayParameters m_oNumericDisplayParameters = null;
        private Icon m_AppIcon = null;
        private ParadigmPlusAppConfig AppConfig = null;
        private IInterrogator2D m_InterrD = null;
        private IInterrogator2Q m_InterrQ = null;
        /// <summary>
        /// Dimension IDs already used as item IDs during the current Update; a later item with the
        /// same dimension ID is not given that ID. Cleared at the start of each Update and shared
        /// by window group and common dimensions.
        /// </summary>
        private Hashtable m_lUsedDimensionIDs;
        /// <summary>
        /// Same first-use rule as m_lUsedDimensionIDs, applied to question IDs by AddQuestion.
        /// </summary>
        private Hashtable m_lUsedQuestionIDs;
        private ConfiguratorAppObject m_oConfigApp = null;
        /// <summary>
        /// Expanded flag of each dimension category, keyed by its label path; it is filled before a
        /// rebuild and read back after it.
        /// </summary>
        private Dictionary<string, bool> m_oPCIDimensionExpanded = new Dictionary<string, bool>();
        /// <summary>
        /// Top-level dimensions category built by AddCategories when dimensions are combined with
        /// questions; ReDraw treats it as the only category that follows ShowDimensions.
        /// </summary>
        private PropCategoryItem m_oPCIDimension;
        /// <summary>
        /// Window set ID to (slot number to GUID), passed to GetStaticWSPropID with a slot number:
        /// 1 for Facing, 2 for Sizing, 5 for Measurement Type, and slots counting down from
        /// int.MaxValue for tip-to-tip dimensions.
        /// </summary>
        private Dictionary<Guid, Dictionary<int, Guid>> m_oStaticPropIDs = new Dictionary<Guid, Dictionary<int, Guid>>();
        /// <summary>
        /// ID of the first unlocked window-level item added during Update (common dimension or
        /// question, grille, global or apply-image item), whether answered or not;
        /// SelectFirstUnlockedWindowQuestion jumps to it.
        /// </summary>
        private Guid m_gFirstUnlockedWindowAttribute = Guid.Empty;
        /// <summary>
        /// ID of the first unlocked item with a blank value among window group and window set
        /// items; SelectFirstAutoAdvanceControl tries it before the window-level one. Update resets
        /// both IDs to Guid.Empty before rebuilding.
        /// </summary>
        private Guid m_gFirstUnlockedAndUnansweredOverallAttribute = Guid.Empty;

        /// <summary>
        /// Raised after an edit has been applied. The flag says whether grille truncation should be
        /// reset: true after window set changes, the business logic's choice after common changes,
        /// and false after group, wrapping and button changes.
        /// </summary>
        public event OnPropertyChangeHandler PropertyChanged;
        public delegate void OnPropertyChangeHandler(bool bResetGrilleTruncation);

        /// <summary>
        /// Relayed from the grid when auto-advance finds no further control.
        /// </summary>
        public event NoNextAutoAdvanceControlHandler NoNextAutoAdvanceControl;
        public delegate void NoNextAutoAdvanceControlHandler();

        /// <summary>
        /// Relayed from the grid when auto-advance finds a next control.
        /// </summary>
        public event FoundNextAutoAdvanceControllHandler FoundNextAutoAdvanceControl;
        public delegate void FoundNextAutoAdvanceControllHandler();

        /// <summary>
        /// Relayed from the grid's selection event unless m_bIgnoreSelection is set.
        /// </summary>
        public event OnPropertySelectedHandler PropertySelected;
        public delegate void OnPropertySelectedHandler(PropChangeEventArgs e);

        /// <summary>
        /// Relayed from the grid's tab handling. The subscriber's return value goes back to the
        /// grid, and false is returned when nothing is subscribed.
        /// </summary>
        public event ProcessPropControlTabHandler ProcessPropControlTab;
        public delegate bool ProcessPropControlTabHandler(bool Forward, bool HasNextControl);

        
        /// <summary>
        /// Created once per control and used as the IDs of the window group Sizing and Measurement
        /// Type items, so those items keep their IDs across rebuilds.
        /// </summary>
        private Guid m_gKeepGrowID;
        private Guid m_gTipToTipID;
        /// <summary>
        /// Position-to-GUID table used by GetMyDimensionID when window group tip-to-tip clones are
        /// built in AddWindowGroupTipToTipDimensions.
        /// </summary>
        private Dictionary<int, Guid> alTipToTipDimensionIDs;
        /// <summary>
        /// Created in Initialize; it answers wrapping questions and line-item comments and supplies
        /// their alternate values.
        /// </summary>
        private BusinessLogicWrapping m_oBusinessLogicWrapping;
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Mull group ID to (question ID to grid GUID) for wrapping items; GetWrappingPropID adds a
        /// new GUID on first request.
        /// </summary>
        private Dictionary<Guid, Dictionary<Guid, Guid>> m_dctWrappingPropIDs = new Dictionary<Guid, Dictionary<Guid, Guid>>();
        /// <summary>
        /// Mull group ID to (key to grid GUID) for wrapping categories; these stable IDs are what
        /// m_dctWrappingExpanded is keyed by.
        /// </summary>
        private Dictionary<Guid, Dictionary<Guid, Guid>> m_dctWrappingCatIDs = new Dictionary<Guid, Dictionary<Guid, Guid>>();
        /// <summary>
        /// Top-level wrapping categories from the last AddWrapQuestions pass; Update walks them to
        /// save and restore expanded state.
        /// </summary>
        private List<PropCategoryItem> m_oPCIWrapping = new List<PropCategoryItem>();
        /// <summary>
        /// Expanded flag of each wrapping category, keyed by its stable category ID.
        /// </summary>
        private Dictionary<Guid, bool> m_dctWrappingExpanded = new Dictionary<Guid, bool>();

        /// <summary>
        /// Creates the grid, the empty ID tables and the two fixed window group item IDs, shows
        /// dimensions and questions by default, and subscribes to the grid's events.
        /// </summary>
        public WindowQuestionCommonControlB()
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();

            m_bDisposing = false;
            m_lUsedDimensionIDs = new Hashtable();
            m_lUsedQuestionIDs = new Hashtable();

            m_gKeepGrowID = Guid.NewGuid();
            m_gTipToTipID = Guid.NewGuid();
            alTipToTipDimensionIDs = new Dictionary<int, System.Guid>();

            ShowDimensions = true;
            ShowQuestions = true;

            // Edits, button clicks and help requests reach the business logic only through these
            // handlers, which read the tag of the item the user touched.
            propControl1.PropertyChanged += OnPropChanged;
            propControl1.PropertySelected += propControl1_PropertySelected;
            propControl1.ButtonClick += OnButtonClick;
            propControl1.HelpButton += OnHelpClick;
            propControl1.ProcessTab += propControl1_ProcessTab;
            propControl1.NoNextAutoAdvanceControl += propControl1_NoNextAutoAdvanceControl;
            propControl1.FoundNextAutoAdvanceControl += propControl1_FoundNextAutoAdvanceControl;
        }

        /// <summary>
        /// Forwards a selection unless m_bIgnoreSelection is set. When it is set, or nothing is
        /// subscribed, the flag is cleared instead, so the suppression covers one selection event.
        /// </summary>
        private void propControl1_PropertySelected(object o, PropChangeEventArgs e)
        {
            if ((PropertySelected != null) && (m_bIgnoreSelection == false))
            {
                PropertySelected(e);
            }
            else
            {
                m_bIgnoreSelection = false;
            }
        }

        private void propControl1_NoNextAutoAdvanceControl()
        {
            if (NoNextAutoAdvanceControl != null)
            {
                NoNextAutoAdvanceControl();
            }
        }

        private void propControl1_FoundNextAutoAdvanceControl()
        {
            if (FoundNextAutoAdvanceControl != null)
            {
                FoundNextAutoAdvanceControl();
            }
        }

        private bool propControl1_ProcessTab(bool Forward, bool HasNextControl)
        {
            if (ProcessPropControlTab != null)
            {
                return ProcessPropControlTab(Forward, HasNextControl);
            }
            else
            {
                // With no subscriber the tab is reported as not handled.
                return false;
            }
        }

        public void GotoPrevControl()
        {
            propControl1.GotoPrevControl();
        }

        public void GotoNextControl()
        {
            propControl1.GotoNextControl();
        }

        /// <summary>
        /// Picks where auto-advance starts. When dimensions are combined with questions and
        /// auto-advance may land on any property, it tries the first unlocked, blank group or set
        /// item, then the first unlocked window-level item, and only then lets the grid choose;
        /// otherwise the grid chooses directly. The IDs tried are those recorded by the last
        /// Update.
        /// </summary>
        public void SelectFirstAutoAdvanceControl(bool DoNotThrowEvent)
        {
            if (oWG.ParadigmPlusAppConfig.CombineAllDimensionsWithQuestions &&
                oWG.ParadigmPlusAppConfig.AutoAdvanceToAnyProperty)
            {
                if (!SelectFirstUnlockedAndUnAnsweredWGorWSDimension())
                {
                    if (!SelectFirstUnlockedWindowQuestion())
                    {
                        propControl1.SelectFirstAutoAdvanceControl(DoNotThrowEvent);
                    }
                }
            }
            else
            {
                propControl1.SelectFirstAutoAdvanceControl(DoNotThrowEvent);
            }
        }

        /// <summary>
        /// Returns false when the last Update recorded no unlocked window-level item; otherwise
        /// returns the result of selecting it, which is false while the control is disposing.
        /// </summary>
        private bool SelectFirstUnlockedWindowQuestion()
        {
            if (m_gFirstUnlockedWindowAttribute == Guid.Empty)
            {
                return false;
            }
            else
            {
                return this.SelectControl(m_gFirstUnlockedWindowAttribute);
            }
        }

        /// <summary>
        /// Same pattern for the window group and window set target recorded during the last Update.
        /// </summary>
        private bool SelectFirstUnlockedAndUnAnsweredWGorWSDimension()
        {
            if (m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty)
            {
                return false;
            }
            else
            {
                return this.SelectControl(m_gFirstUnlockedAndUnansweredOverallAttribute);
            }
        }

        /// <summary>
        /// A numeric list dimension counts as unanswered when it has no answer or a blank one, and a
        /// free numeric dimension when its value is -1. Locked dimensions and other types never
        /// count.
        /// </summary>
        private bool IsDimensionUnlockedAndUnanswered(Dimension oD)
        {
            if (!oD.Locked)
            {
                switch (oD.QuestionType)
                {
                    case QuestionTypes.MultiChoiceNumeric:
                        {
                            if (oD.CurrentAnswer == null || oD.CurrentAnswer.IsBlankAnswer())
                            {
                                return true;
                            }
                            break;
                        }
                    case QuestionTypes.FreeNumeric:
                        {
                            if (oD.Value == -1)
                            {
                                return true;
                            }
                            break;
                        }
                }
            }
            return false;
        }



        /// <summary>
        /// Maps F6 to the previous control, F7 to the next control and F8 to the next auto-advance
        /// control; any other key is ignored.
        /// </summary>
        public void UserKey(Keys key, bool DoNotThrowEvent, bool DoNotLoopSearch)
        {
            switch (key)
            {
                case Keys.F6:
                    propControl1.GotoPrevControl();
                    break;
                case Keys.F7:
                    propControl1.GotoNextControl();
                    break;
                case Keys.F8:
                    propControl1.GotoNextAutoAdvanceControl(DoNotThrowEvent, DoNotLoopSearch);
                    break;
            }
        }

        public bool SelectUnansweredInCurrentPropList()
        {
            return propControl1.GoToFirstUnansweredControl(false);
        }

        /// <summary>
        /// Moves forward only when the grid reports a next control, and tells the caller whether it
        /// moved.
        /// </summary>
        public bool TrySelectNextControl()
        {
            if (propControl1.HasNextControl())
            {
                propControl1.GotoNextControl();
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Must run before Update or the SelectedWindows setter, both of which read the stored
        /// group and configuration. A negative ixWS means no window set; otherwise the set at that
        /// index becomes the source for Update.
        /// </summary>
        public void Initialize(AWindowGroup oWG, int ixWS, Icon AppIcon, ParadigmPlusAppConfig appConfig, NumericDisplayParameters NumericDisplayParameters, ConfiguratorAppObject oConfigApp)
        {
            this.oWG = oWG;
            this.ixWS = ixWS;
            if (ixWS < 0)
            {
                this.m_oWS = null;
            }
            else
            {
                this.m_oWS = oWG.WindowSets[ixWS];
            }
            // Fresh interrogators for this group; they compute the dimensions and question groups
            // that a list of windows shares.
            m_InterrD = this.GetInterrogator2D(oWG);
            m_InterrQ = this.GetInterrogator2Q(oWG);

            m_oConfigApp = oConfigApp;
            this.AppConfig = appConfig;
            m_oNumericDisplayParameters = NumericDisplayParameters;

            if (this.AppConfig != null)
            {
                // In graphic mode help is disabled and the shared apply-to-all flag is switched
                // off; because the flag is static, this affects every instance.
                this.propControl1.HelpDisabled = this.AppConfig.UseGraphicDec;
                this.propControl1.AutoAdvanceToAnyProperty = this.AppConfig.AutoAdvanceToAnyProperty;
                if (this.AppConfig.UseGraphicDec)
                {
                    m_fApplyToAll = false;
                }
            }

            this.m_AppIcon = AppIcon;

            this.m_oBusinessLogicWrapping = new BusinessLogicWrapping(m_oConfigApp, false);
        }

        public bool NeedsRefreshing
        {
            get { return this.m_bNeedsRefreshing; }
            set { this.m_bNeedsRefreshing = value; }
        }

        /// <summary>
        /// Hides Control.Refresh with a full rebuild through Update; because the method is declared
        /// new, a call through a Control reference still reaches the base Refresh.
        /// </summary>
        public new void Refresh()
        {
            this.Update();
        }

        /// <summary>
        /// Applies ShowDimensions and ShowQuestions to the existing categories without rebuilding
        /// them: m_oPCIDimension follows ShowDimensions and every other category follows
        /// ShowQuestions.
        /// </summary>
        public void ReDraw()
        {
            foreach (PropCategoryItem oPCI in propControl1.Categories)
            {
                if (oPCI.Equals(m_oPCIDimension))
                {
                    oPCI.Visible = ShowDimensions;
                }
                else
                {
                    oPCI.Visible = ShowQuestions;
                }
            }
            propControl1.UpdateMe();
        }

        /// <summary>
        /// Appends the descendant subunits flagged SubUnitShownSeparate, depth first. Unflagged
        /// subunits are not added but are still searched: for A with an unflagged subunit B that
        /// holds a flagged subunit C, only C is added.
        /// </summary>
        void AddSubunitsToList(AWindow window, WindowList lOutput)
        {
            foreach (AWindow oSubUnit in window.SubUnits)
            {
                if (oSubUnit.SubUnitShownSeparate)
                {
                    lOutput.Add(oSubUnit);
                }
                AddSubunitsToList(oSubUnit, lOutput);
            }
        }
        /// <summary>
        /// Returns the given windows and all of their descendants in depth-first pre-order,
        /// ignoring SubUnitShownSeparate.
        /// </summary>
        WindowList GetFlatWindowList(WindowList SourceWindows)
        {
            WindowList WL = new WindowList();
            foreach (AWindow window in SourceWindows)
            {
                LoadFlatWindowList(window, WL);
            }
            return WL;
        }
        WindowList GetFlatWindowList(AWindow SourceWindow)
        {
            WindowList WL = new WindowList();
            LoadFlatWindowList(SourceWindow, WL);
            return WL;
        }
        void LoadFlatWindowList(AWindow SourceWindow, WindowList LoadedWindows)
        {
            LoadedWindows.Add(SourceWindow);
            foreach (AWindow oSubUnit in SourceWindow.SubUnits)
            {
                LoadFlatWindowList(oSubUnit, LoadedWindows);
            }
        }
        /// <summary>
        /// Returns a new list holding the given windows followed by their separately shown
        /// subunits; the input list is not changed.
        /// </summary>
        WindowList AddSubunitsToList(WindowList lWindows)
        {
            WindowList lOutput = new WindowList();
            lOutput.AddRange(lWindows);
            foreach (AWindow window in lWindows)
            {
                AddSubunitsToList(window, lOutput);
            }
            return lOutput;
        }

        /// <summary>
        /// Write-only. In graphic mode, a selection that differs from the stored one arms
        /// m_bSelectFirstUnAnsweredQuestion for the next Update. It reads AppConfig, so Initialize
        /// must have run first.
        /// </summary>
        public List<Guid> SelectedWindows
        {
            set
            {
                if (AppConfig.UseGraphicDec && BusinessLogicQandA.DifferentWindowList(m_alWindows, value))
                {
                    m_bSelectFirstUnAnsweredQuestion = true;
                }
                m_alWindows = value;
            }
        }

        /// <summary>
        /// Window sets whose dimensions are shown when dimensions are combined with questions;
        /// AddCategories enumerates it in that mode, so it must be set before Update.
        /// </summary>
        public List<AWindowset> SelectedWindowSets { private get; set; }

        /// <summary>
        /// Selects by the dimension's own ID, which is the grid ID only for window group and common
        /// dimensions that were the first with that ID in the last Update.
        /// </summary>
        public bool SelectDimension(Dimension d)
        {
            bool fStatus = false;
            if (!this.Disposing)
            {
                fStatus = propControl1.SelectControl(d.DimensionID);
            }
            return fStatus;
        }

        public bool SelectQuestion(Question q)
        {
            bool fStatus = false;
            if (!this.Disposing)
            {
                fStatus = propControl1.SelectControl(q.QuestionID);
            }
            return fStatus;
        }

        /// <summary>
        /// Looks up the grid ID that CacheWSID gave this window set dimension and selects it. The
        /// result reports only whether an ID was found in the cache; the return value of the grid's
        /// SelectControl is not used.
        /// </summary>
        public bool SelectDimension(AWindowset ws, Dimension d)
        {
            bool fStatus = false;
            if (!this.Disposing)
            {
                Dictionary<Guid, Guid> oDicDim = null;
                if (m_oWindowSetDimensionCache.TryGetValue(ws.ID, out oDicDim))
                {
                    Guid gDimension = Guid.Empty;
                    if (oDicDim.TryGetValue(d.DimensionID, out gDimension))
                    {
                        this.propControl1.SelectControl(gDimension);
                        fStatus = true;
                    }
                }
            }
            return fStatus;
        }

        /// <summary>
        /// Checks Control.Disposing, not m_bDisposing.
        /// </summary>
        private bool SelectControl(System.Guid id)
        {
            return !this.Disposing && this.propControl1.SelectControl(id);
        }


        /// <summary>
        /// Rebuilds the whole grid. Expanded, scroll and selection states are captured before
        /// ClearMe discards the categories and put back after the rebuild, and layout is suspended
        /// while items are added. Source windows are the edited set's subunits and windows, or the
        /// selected windows when there is no set; target windows are every window in the group when
        /// apply-to-all is on, and otherwise the same list.
        /// </summary>
        public void Update()
        {
            if (m_oWS != null)
            {
                // The set's position in the group can change between rebuilds, so the index is
                // looked up again from the stored object.
                ixWS = oWG.WindowSets.IndexOf(m_oWS);
            }

            // Save dimension expanded state
            if (m_oPCIDimension != null)
            {
                SaveDimensionsExpandedState(m_oPCIDimension, String.Empty);
            }
            // Save category expanded state
            foreach (PropCategoryItem oPCIWrapping in m_oPCIWrapping)
            {
                SaveWrappingExpandedState(oPCIWrapping);
            }
            // Save scroll and selected states
            propControl1.SaveState();
            // Clear the property control
            propControl1.ClearMe();
            // Suspend automatic layout until all the answers and controls have been added
            propControl1.SuspendLayout();
            // Create and Update Categories
            AWindowset SelectedWindowSet = m_oWS;
            // Per-rebuild bookkeeping is cleared before AddCategories fills it again.
            m_lUsedDimensionIDs.Clear();
            m_lUsedQuestionIDs.Clear();
            m_gFirstUnlockedWindowAttribute = Guid.Empty;
            m_gFirstUnlockedAndUnansweredOverallAttribute = Guid.Empty;

            WindowList lTargetWindows = null;
            if (SelectedWindowSet != null)
            {
                // Subunits come first, then the set's windows, each followed by their separately
                // shown subunits.
                lTargetWindows = AddSubunitsToList((WindowList)SelectedWindowSet.SubUnits);
                if (lTargetWindows == null)
                {
                    lTargetWindows = AddSubunitsToList(SelectedWindowSet.Windows);
                }
                else
                {
                    lTargetWindows.AddRange(AddSubunitsToList(SelectedWindowSet.Windows));
                }
            }
            else
            {
                // Without a window set, the source is whatever windows the group returns for the
                // selected IDs.
                lTargetWindows = oWG.GetWindows(m_alWindows);
            }

            WindowList lAllWindows = null;
            // Apply-to-all widens only the target list (the oWL placed on each tag), so a common
            // change reaches every window in the group, while category contents are still computed
            // from lTargetWindows.
            if (m_fApplyToAll)
            {
                lAllWindows = new WindowList();
                foreach (AWindowset ws in oWG.WindowSets)
                {
                    lAllWindows.AddRange(ws.SubUnits);
                    lAllWindows.AddRange(ws.Windows);
                }
                lAllWindows = AddSubunitsToList(lAllWindows);
            }
            else
            {
                lAllWindows = lTargetWindows;
            }

            // lTargetWindows is passed as the source and lAllWindows as the target.
            this.AddCategories(lTargetWindows, lAllWindows);
            // Restore dimension expanded state
            if (m_oPCIDimension != null)
            {
                RestoreDimensionsExpandedState(m_oPCIDimension, String.Empty);
            }
            // Restore category expanded state
            foreach (PropCategoryItem oPCIWrapping in m_oPCIWrapping)
            {
                RestoreWrappingExpandedState(oPCIWrapping);
            }
            // Resume automatic layout with all the answers and controls added
            propControl1.ResumeLayout();
            // Notify the control so that it computes new number of pages and enables the scrollbar, if necessary
            propControl1.UpdateMe();
            // Restore the scroll and selected states
            propControl1.RestoreState();
            // Restore the selected control
            propControl1.ReselectSelectedControl();

            // Runs after RestoreState, so the jump to the first auto-advance control replaces the
            // restored selection; true is passed as DoNotThrowEvent.
            if (m_bSelectFirstUnAnsweredQuestion)
            {
                propControl1.SelectFirstAutoAdvanceControl(true);
                m_bSelectFirstUnAnsweredQuestion = false;
            }

            m_bNeedsRefreshing = false;
        }

        /// <summary>
        /// Records a category's Expanded flag and, recursively, that of each subcategory, under a
        /// key built from the labels joined by '||'. A subcategory 'Overall Dimensions' under root
        /// label R is stored as 'R||Overall Dimensions', and a label such as 'Selected Units Frame'
        /// contributes only 'Selected Unit'.
        /// </summary>
        private void SaveDimensionsExpandedState(PropCategoryItem oPCIDimension, String sPath)
        {
            if (oPCIDimension.Label.StartsWith("Selected Unit")) // It's a dynamic part of the path and may have different numbers of units selected, need to ignore it
            {
                sPath += "Selected Unit";
            }
            else
            {
                sPath += oPCIDimension.Label;
            }
            m_oPCIDimensionExpanded[sPath] = oPCIDimension.Expanded;

            // Subcategories appear as items of type SubCategory, with the category held as their
            // first value.
            foreach (PropAttributeItem p in oPCIDimension.AttributePropItems)
            {
                if (p.Type == PropAttributeType.SubCategory)
                {
                    PropCategoryItem category = (PropCategoryItem)p.Values[0];
                    SaveDimensionsExpandedState(category, sPath + "||");
                }
            }
        }


        /// <summary>
        /// Builds the same keys as SaveDimensionsExpandedState; a category whose key was never
        /// saved keeps the Expanded value it was built with.
        /// </summary>
        private void RestoreDimensionsExpandedState(PropCategoryItem oPCIDimension, String sPath)
        {
            bool Expanded = oPCIDimension.Expanded;

            if (oPCIDimension.Label.StartsWith("Selected Unit")) // It's a dynamic part of the path and may have different numbers of units selected, need to ignore it
            {
                sPath += "Selected Unit";
            }
            else
            {
                sPath += oPCIDimension.Label;
            }

            // TryGetValue sets Expanded to false on a miss, but the value is applied only on a
            // hit.
            if (m_oPCIDimensionExpanded.TryGetValue(sPath, out Expanded))
            {
                oPCIDimension.Expanded = Expanded;
            }

            foreach (PropAttributeItem p in oPCIDimension.AttributePropItems)
            {
                if (p.Type == PropAttributeType.SubCategory)
                {
                    PropCategoryItem category = (PropCategoryItem)p.Values[0];
                    RestoreDimensionsExpandedState(category, sPath + "||");
                }
            }
        }

        /// <summary>
        /// Keyed by category ID rather than a label path, because GetWrappingCatID returns the same
        /// ID for the same mull group and key on every rebuild.
        /// </summary>
        private void SaveWrappingExpandedState(PropCategoryItem oPCIWrapping)
        {
            // The wrapping all have ID's which are the same for a particular name.  No need to check them.
            m_dctWrappingExpanded[oPCIWrapping.ID] = oPCIWrapping.Expanded;

            foreach (PropAttributeItem p in oPCIWrapping.AttributePropItems)
            {
                if (p.Type == PropAttributeType.SubCategory)
                {
                    PropCategoryItem category = (PropCategoryItem)p.Values[0];
                    SaveWrappingExpandedState(category);
                }
            }
        }


        /// <summary>
        /// Applies saved flags to the rebuilt wrapping tree; categories with unknown IDs keep the
        /// value they were built with.
        /// </summary>
        private void RestoreWrappingExpandedState(PropCategoryItem oPCIWrapping)
        {
            bool Expanded = oPCIWrapping.Expanded;

            // The wrapping all have ID's which are the same for a particular name.  No need to check them.
            if (m_dctWrappingExpanded.TryGetValue(oPCIWrapping.ID, out Expanded))
            {
                oPCIWrapping.Expanded = Expanded;
            }

            foreach (PropAttributeItem p in oPCIWrapping.AttributePropItems)
            {
                if (p.Type == PropAttributeType.SubCategory)
                {
                    PropCategoryItem category = (PropCategoryItem)p.Values[0];
                    RestoreWrappingExpandedState(category);
                }
            }
        }

        public void ClearPropControlSelection()
        {
            propControl1.ClearSelections();
        }

        /// <summary>
        /// Returns the grid's selected ID, or its hidden selected ID when nothing visible is
        /// selected (Guid.Empty).
        /// </summary>
        public Guid SelectedID
        {
            get
            {
                Guid fSelectedID = Guid.Empty;
                fSelectedID = this.propControl1.SelectedID;

                if (fSelectedID == Guid.Empty)
                {
                    fSelectedID = this.propControl1.HiddenSelectedID;
                }

                return fSelectedID;
            }
        }

        public bool HideSelection
        {
            get { return propControl1.HideSelection; }
            set { propControl1.HideSelection = value; }
        }

        /// <summary>
        /// Read by ReDraw and while categories are built; a change shows only after ReDraw or
        /// Update runs.
        /// </summary>
        public bool ShowDimensions { get; set; }

        public bool ShowQuestions { get; set; }

        public void GotoFirstUnlockedControl()
        {
            if (!Disposing)
            {
                propControl1.GotoFirstUnlockedControl();
            }
        }

        private IInterrogator2D GetInterrogator2D(AWindowGroup oWG)
        {
            return new Interrogator2D(oWG);
        }

        private IInterrogator2Q GetInterrogator2Q(AWindowGroup oWG)
        {
            return new Interrogator2Q(oWG);
        }


        /// <summary>
        /// Adds every category in display order. The dimension and grille blocks are placed among
        /// the question groups by GroupOrder: first the groups below the lower order, then the
        /// block with that order, then the groups between the two orders, then the other block,
        /// then the remaining groups. The global, apply-image and wrapping categories come last.
        /// </summary>
        private void AddCategories(WindowList SourceWindows, WindowList TargetWindows)
        {
            // When combined, window group and window set dimensions go into one new top-level
            // category, which later also receives the common dimensions; otherwise m_oPCIDimension
            // keeps its previous value, which is null unless an earlier rebuild created it.
            if (AppConfig.CombineAllDimensionsWithQuestions)
            {
                m_oPCIDimension = new PropCategoryItem(Strings.DimensionsSection);
                m_oPCIDimension.Visible = ShowDimensions;
                if (oWG.ParadigmPlusAppConfig.ShowWindowGroupDimensions)
                {
                    AddWindowGroupDimensions(m_oPCIDimension);
                }
                foreach (AWindowset oWS in this.SelectedWindowSets)
                {
                    AddWindowSetDimensions(oWS, m_oPCIDimension);
                }
            }

            // The first source window, or failing that the first target window, supplies the group
            // orders. With neither, the method returns before adding anything, including the
            // global, apply-image and wrapping categories.
            AWindow FirstWindow = null;
            if (SourceWindows != null && SourceWindows.Count > 0)
            {
                FirstWindow = SourceWindows[0];
            }
            else if (TargetWindows != null && TargetWindows.Count > 0)
            {
                FirstWindow = TargetWindows[0];
            }

            if (FirstWindow == null)
            {
                return;
            }

            // An order of 0 sends grilles to the end and dimensions to the front. Example:
            // dimension order 3 and grille order 7 give Order1 = 3 and Order2 = 7, so groups below
            // 3 come first, then dimensions, groups 4 to 6, grilles, then groups above 7; groups
            // ordered exactly 3 or 7 fall outside every strict range and are not shown.
            var GrilleGroupOrder = FirstWindow.GrilleQuestionGroup.GroupOrder == 0 ? int.MaxValue : FirstWindow.GrilleQuestionGroup.GroupOrder;
            var DimensionGroupOrder = FirstWindow.DimensionGroup.GroupOrder == 0 ? int.MinValue : FirstWindow.DimensionGroup.GroupOrder;
            int Order1;
            int Order2;

            // On a tie the else branch makes the grille order Order1, but the dimension check
            // below runs first, so dimensions still come before grilles.
            if (DimensionGroupOrder < GrilleGroupOrder)
            {
                Order1 = DimensionGroupOrder;
                Order2 = GrilleGroupOrder;
            }
            else
            {
                Order1 = GrilleGroupOrder;
                Order2 = DimensionGroupOrder;
            }

            this.AddQuestions(SourceWindows, TargetWindows, null, int.MinValue, Order1);
            if (DimensionGroupOrder == Order1)
            {
                // Common dimensions are computed from the source windows and the same list is
                // passed as the target. They go into m_oPCIDimension when it exists, and otherwise
                // become their own top-level category.
                this.AddDimensions(SourceWindows, SourceWindows, m_oPCIDimension);

                // The combined category reaches the grid only if it gained at least one entry.
                if (m_oPCIDimension != null && m_oPCIDimension.AttributePropItems.Count > 0)
                {
                    propControl1.AddCategory(m_oPCIDimension);
                }
            }
            else if (GrilleGroupOrder == Order1)
            {
                this.AddGrilles(SourceWindows, TargetWindows);
            }

            this.AddQuestions(SourceWindows, TargetWindows, null, Order1, Order2);
            // With equal orders Order1 and Order2 are the same: the dimensions went in above, so
            // the grilles go in here.
            if (DimensionGroupOrder == Order2 && GrilleGroupOrder != Order2)
            {
                this.AddDimensions(SourceWindows, SourceWindows, m_oPCIDimension);

                if (m_oPCIDimension != null && m_oPCIDimension.AttributePropItems.Count > 0)
                {
                    propControl1.AddCategory(m_oPCIDimension);
                }
            }
            else if (GrilleGroupOrder == Order2)
            {
                this.AddGrilles(SourceWindows, TargetWindows);
            }

            this.AddQuestions(SourceWindows, TargetWindows, null, Order2, int.MaxValue);
            this.AddGlobalCommon();
            this.AddApplyImage(SourceWindows, TargetWindows);
            this.AddWrapQuestions(SourceWindows);
        }

        /// <summary>
        /// Builds one subcategory for a window set holding, in order: the measurement type (before
        /// or after the dimensions, depending on MeasurementTypeMovedUp), its visible dimensions,
        /// tip-to-tip dimensions, Facing and Sizing when shown, and drawing coordinates. Items here
        /// can claim the first unlocked-and-blank overall ID. The subcategory is attached only if
        /// it has items.
        /// </summary>
        private void AddWindowSetDimensions(AWindowset oWS, PropCategoryItem oContainingCat)
        {
            PropCategoryItem oPCI_WS = new PropCategoryItem(oWS.Name);

            // Runs first in this mode, so a reset of TipToTipType to None is already in place when
            // the dimensions are locked by type and when the tip-to-tip lists are built.
            if (this.oWG.ParadigmPlusAppConfig.MeasurementTypeMovedUp)
            {
                this.UpdateTipToTip(oWS, oPCI_WS);
            }

            foreach (Dimension d in oWS.Dimensions)
            {
                if (d.Visible)
                {
                    WindowSetQuestionTag oWGQT = new WindowSetQuestionTag();
                    oWGQT.eType = WindowSetQuestionEnum.Dimension;
                    oWGQT.oD = d;
                    oWGQT.oWS = oWS;
                    this.AddDimension(oWS, oPCI_WS, d, oWGQT);
                }
            }

            //Check to see if the Tip To Tip question is turned off OR if the WindowGroup is NOT configured for Tip To Tip
            //Check to see if the Tip To Tip Dimensions are not set to Visible
            this.UpdateTipToTipDimensions(oWS, oPCI_WS);

            // Runs after the dimensions in this mode, so they were built with the set's type as it
            // was before any reset to None here.
            if (this.oWG.ParadigmPlusAppConfig.MeasurementTypeMovedUp == false)
            {
                this.UpdateTipToTip(oWS, oPCI_WS);
            }
            
            // Facing is shown only when the set has one, as a drop list offering Interior and
            // Exterior.
            if (oWS.Facing != FacingTypes.None)
            {
                PropAttributeItem p = new PropAttributeItem("Facing", oWS.Facing.ToString());

                // Slot 1 in m_oStaticPropIDs keeps this ID the same for each window set across
                // rebuilds.
                p.ID = BusinessLogicQandA.GetStaticWSPropID(oWS.ID, 1, m_oStaticPropIDs);

                p.Type = PropAttributeType.DropList;
                p.Values.Add(FacingTypes.Interior.ToString());
                p.Values.Add(FacingTypes.Exterior.ToString());
                WindowSetQuestionTag oWGQT = new WindowSetQuestionTag();
                oWGQT.eType = WindowSetQuestionEnum.Facing;
                oWGQT.oWS = oWS;
                p.Tag = oWGQT;

                // The same test recurs for every window group and window set item: the ID is
                // recorded only while no earlier item has claimed it, the item is unlocked, and
                // its value is null or blank after trimming.
                if (m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty)
                {
                    if (!p.Locked)
                    {
                        if (p.Attribute == null || p.Attribute.Trim().Length == 0)
                        {
                            m_gFirstUnlockedAndUnansweredOverallAttribute = p.ID;
                        }
                    }
                }
                oPCI_WS.AttributePropItems.Add(p);
            }


            if (oWS.KeepGrowVisible)
            {
                string sKeepGrowValue;
                if (oWS.GrowSize)
                {
                    sKeepGrowValue = Strings.GrowAsNeeded;
                }
                else
                {
                    sKeepGrowValue = Strings.KeepSize;
                }

                PropAttributeItem p = new PropAttributeItem(Strings.Sizing, sKeepGrowValue);
                
                // Slot 2 keeps the Sizing item's ID stable per window set.
                p.ID = BusinessLogicQandA.GetStaticWSPropID(oWS.ID, 2, m_oStaticPropIDs);
                
                p.Type = PropAttributeType.DropList;
                p.Values.Add(Strings.GrowAsNeeded);
                p.Values.Add(Strings.KeepSize);
                WindowSetQuestionTag oWGQT = new WindowSetQuestionTag();
                oWGQT.eType = WindowSetQuestionEnum.Sizing;
                oWGQT.oWS = oWS;
                p.Tag = oWGQT;

                if (m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty)
                {
                    if (!p.Locked)
                    {
                        if (p.Attribute == null || p.Attribute.Trim().Length == 0)
                        {
                            m_gFirstUnlockedAndUnansweredOverallAttribute = p.ID;
                        }
                    }
                }
                oPCI_WS.AttributePropItems.Add(p);
            }
            // Add drawing origin and datum
            WindowQuestionControlB.AddWindowSetDrawingCoordinates(oWG, oWS, oPCI_WS, m_oStaticPropIDs, m_oNumericDisplayParameters);

            // A set with no items adds no subcategory.
            if (oPCI_WS.AttributePropItems.Count > 0)
            {
                oPCI_WS.DrawGroupBar = true;
                oContainingCat.AddSubCategory(oPCI_WS);
            }
        }

        /// <summary>
        /// Returns the grid GUID for a wrapping item, creating and storing a new one on first
        /// request, so the same mull group and question map to the same ID for the life of this
        /// control. The line-item comment uses the mull group ID as its question key.
        /// </summary>
        private Guid GetWrappingPropID(Guid mullID, Guid questionID)
        {
            if (m_dctWrappingPropIDs.ContainsKey(mullID))
            {
                Dictionary<Guid, Guid> oQuestions = m_dctWrappingPropIDs[mullID];
                if (oQuestions.ContainsKey(questionID))
                {
                    return oQuestions[questionID];
                }
                else
                {
                    System.Guid rv = System.Guid.NewGuid();
                    oQuestions.Add(questionID, rv);
                    return rv;
                }
            }
            else
            {
                System.Guid rv = System.Guid.NewGuid();
                Dictionary<Guid, Guid> oQuestions = new Dictionary<Guid, Guid>();
                oQuestions.Add(questionID, rv);
                m_dctWrappingPropIDs.Add(mullID, oQuestions);
                return rv;
            }
        }

        /// <summary>
        /// Same scheme for wrapping categories in a separate table, so a key used here cannot clash
        /// with an item ID. The mull group category uses the mull group ID as its key, and the
        /// line-item category uses the comment item's GUID.
        /// </summary>
        private Guid GetWrappingCatID(Guid mullID, Guid questionGroupID)
        {
            if (m_dctWrappingCatIDs.ContainsKey(mullID))
            {
                Dictionary<Guid, Guid> oQuestionGroups = m_dctWrappingCatIDs[mullID];
                if (oQuestionGroups.ContainsKey(questionGroupID))
                {
                    return oQuestionGroups[questionGroupID];
                }
                else
                {
                    System.Guid rv = System.Guid.NewGuid();
                    oQuestionGroups.Add(questionGroupID, rv);
                    return rv;
                }
            }
            else
            {
                System.Guid rv = System.Guid.NewGuid();
                Dictionary<Guid, Guid> oQuestionGroups = new Dictionary<Guid, Guid>();
                oQuestionGroups.Add(questionGroupID, rv);
                m_dctWrappingCatIDs.Add(mullID, oQuestionGroups);
                return rv;
            }
        }
        
        /// <summary>
        /// Builds the category of dimensions shared by the source windows. It is named after the
        /// first window's dimension group, or the default section name when there are no windows,
        /// and gets a 'Selected Units ' prefix when combined. Each tag carries TargetWindows as the
        /// windows to change. An empty category is dropped.
        /// </summary>
        private void AddDimensions(WindowList SourceWindows, WindowList TargetWindows, PropCategoryItem oContainingCat)
        {
            AWindow oWindow = null;

            if (SourceWindows != null && SourceWindows.Count > 0)
            {
                oWindow = SourceWindows[0];
            }

            string Name = oWindow != null ? SourceWindows[0].DimensionGroup.DisplayName : Strings.DimensionsSection;

            if (AppConfig.CombineAllDimensionsWithQuestions)
            {
                Name = "Selected Units " + Name;
            }


            PropCategoryItem oPCI = new PropCategoryItem(Name);
            // AddDimension skips any of these dimensions whose answers differ between the windows.
            DimensionList oCommonDimensions = this.m_InterrD.MakeCommonDimensions(SourceWindows);

            // Expansion follows the first window's dimension group state, defaulting to expanded
            // with no windows; under m_oPCIDimension, the restore step in Update can override it.
            oPCI.Expanded = oWindow != null ? (oWindow.DimensionGroup.CurrentState == ExpandedState.Expanded) : true;

            foreach (Dimension d in oCommonDimensions)
            {
                WindowCommonQuestionTag oWGQT = new WindowCommonQuestionTag();
                oWGQT.oType = WindowCommonEnum.Dimension;
                oWGQT.oD = d;
                oWGQT.oWL = TargetWindows;
                this.AddDimension(d, oWGQT, oPCI, false);
            }

            if (oPCI.AttributePropItems.Count > 0)
            {
                if (oContainingCat == null)
                {
                    propControl1.AddCategory(oPCI);
                }
                else
                {
                    oPCI.DrawGroupBar = true;
                    oContainingCat.AddSubCategory(oPCI);
                }
            }
        }

        /// <summary>
        /// Adds a category for each common question group whose GroupOrder lies strictly between
        /// the two bounds. Visibility follows ShowQuestions and expansion follows the group's
        /// stored state. An info link is set only when both a URL and an icon are defined, with the
        /// icon path built under the configurator images folder. Empty categories are not added.
        /// </summary>
        private void AddQuestions(WindowList SourceWindows, WindowList TargetWindows, PropCategoryItem oContainingCat, int iGreaterThanValue, int iLessThanValue)
        {
            QuestionGroupList oCommonQuestions = this.m_InterrQ.MakeCommonQuestions(SourceWindows);

            foreach (QuestionGroup oQG in oCommonQuestions)
            {
                if ((oQG.GroupOrder > iGreaterThanValue) && (oQG.GroupOrder < iLessThanValue))
                {
                    PropCategoryItem oPCI = new PropCategoryItem(oQG.Name);
                    oPCI.Visible = ShowQuestions;
                    oPCI.Expanded = oQG.CurrentState == ExpandedState.Expanded;

                    // Bug #43: Set up Information Link settings
                    if (oQG.InfoLinkDefined() && oQG.InfoLinkIconDefined())
                    {
                        oPCI.InfoLinkURL = oQG.InfoLinkURL;
                        oPCI.InfoLinkIcon = oWG.DataAccess.ConfiguratorImagesPath + "\\" + oQG.InfoLinkIconURL;
                        if (oQG.InfoLinkToolTipMessageDefined())
                        {
                            oPCI.InfoLinkMessage = oQG.InfoLinkToolTipMessage;
                        }
                    }

                    foreach (Question oQ in oQG.Questions)
                    {
                        WindowCommonQuestionTag oWGQT = new WindowCommonQuestionTag();
                        oWGQT.oType = WindowCommonEnum.Question;
                        oWGQT.oQ = oQ;
                        oWGQT.oQG = oQG;
                        oWGQT.oWL = TargetWindows;
                        this.AddQuestion(oQ, oWGQT, oPCI);
                    }

                    if (oPCI.AttributePropItems.Count > 0)
                    {
                        if (oContainingCat == null)
                        {
                            propControl1.AddCategory(oPCI);
                        }
                        else
                        {
                            oContainingCat.AddSubCategory(oPCI);
                        }
                    }

                }
            }
        }

        /// <summary>
        /// Shows wrapping questions only when the config allows it and every top-level unit is
        /// selected: iTotalUnits counts each set's windows and TotalSelectedUnits counts source
        /// windows that are not subunits. With sets of 2 and 3 windows, all 5 must be selected.
        /// </summary>
        private void AddWrapQuestions(WindowList SourceWindows)
        {
            if (AppConfig.ShowWrappingQuestionsWithAllUnits && oWG != null)
            {
                int iTotalUnits = 0;
                int TotalSelectedUnits = 0;
                foreach (AWindowset WS in oWG.WindowSets)
                    iTotalUnits += WS.Windows.Count;
                foreach (AWindow Window in SourceWindows)
                {
                    if (!Window.IsSubUnit)
                        TotalSelectedUnits++;
                }
                // Rebuilt on every pass through this branch; Update saves and restores expanded
                // state through this list.
                m_oPCIWrapping = new List<PropCategoryItem>();
                if (iTotalUnits == TotalSelectedUnits)
                {
                    int i = 0;
                    foreach (AMullWindowGroup MWG in oWG.mullWindowGroups)
                    {
                        // With several mull groups, each gets a 'Mull Group n' category (n
                        // starting at 1) that holds its question groups and line item as
                        // subcategories, and only that parent is tracked and added to the grid.
                        // With a single mull group, the categories go straight into the grid and
                        // are tracked one by one.
                        PropCategoryItem oMullCat = null;
                        if (oWG.mullWindowGroups.Count > 1)
                        {
                            oMullCat = new PropCategoryItem("Mull Group " + (i + 1).ToString());
                            oMullCat.ID = GetWrappingCatID(MWG.ID, MWG.ID);
                            m_oPCIWrapping.Add(oMullCat);
                        }
                        foreach (QuestionGroup oQG in MWG.WrappingDLL.QuestionGroups)
                        {
                            PropCategoryItem oPCI = new PropCategoryItem(oQG.Name);
                            oPCI.ID = GetWrappingCatID(MWG.ID, oQG.ID);
                            if (oWG.mullWindowGroups.Count > 1)
                            {
                                oPCI.DrawGroupBar = true;
                            }

                            // Information Link settings
                            if (oQG.InfoLinkDefined() && oQG.InfoLinkIconDefined())
                            {
                                oPCI.InfoLinkURL = oQG.InfoLinkURL;
                                oPCI.InfoLinkIcon = oWG.DataAccess.ConfiguratorImagesPath + "\\" + oQG.InfoLinkIconURL;
                                if (oQG.InfoLinkToolTipMessageDefined())
                                {
                                    oPCI.InfoLinkMessage = oQG.InfoLinkToolTipMessage;
                                }
                            }

                            // Only visible questions are passed on to AddWrapQuestion.
                            foreach (Question oQ in oQG.Questions.VisibleQuestions)
                            {
                                WrapQuestionTag oWQT = new WrapQuestionTag();
                                oWQT.gMullWindowGroupID = MWG.ID;
                                oWQT.oQ = oQ;
                                oWQT.oQG = oQG;
                                oWQT.IsRoomComment = false;
                                // i is the mull group's position, passed for the alternate-value
                                // lookup.
                                this.AddWrapQuestion(oQ, oWQT, oPCI, i);
                            }

                            if (oPCI.AttributePropItems.Count > 0)
                            {
                                if (oWG.mullWindowGroups.Count > 1)
                                {
                                    oMullCat.AddSubCategory(oPCI);
                                }
                                else
                                {
                                    propControl1.AddCategory(oPCI);
                                    m_oPCIWrapping.Add(oPCI);
                                }
                            }
                        }
                        // The line-item comment field is shown unless either comment-room config
                        // flag suppresses it. It is free text limited to the configured length,
                        // and its tag is marked IsRoomComment so OnPropChanged routes it to
                        // SetLineItemComment.
                        if (!AppConfig.LetPKSetCommentRoomField && !AppConfig.HideCommentRoomField)
                        {
                            PropCategoryItem oPCI = new PropCategoryItem("Line Item");
                            if (oWG.mullWindowGroups.Count > 1)
                            {
                                oPCI.DrawGroupBar = true;
                            }
                            PropAttributeItem CommentRoomPAI = new PropAttributeItem(AppConfig.CommentRoomFieldTitle, MWG.CommonDLL.CommentRoomField);
                            CommentRoomPAI.ID = GetWrappingPropID(MWG.ID, MWG.ID);
                            oPCI.ID = GetWrappingCatID(MWG.ID, CommentRoomPAI.ID);
                            CommentRoomPAI.DataType = PropDataType.String;
                            CommentRoomPAI.Type = DorroTo.PropControl.PropAttributeType.EditText;
                            CommentRoomPAI.MaxLength = AppConfig.CommentRoomFieldLength;
                            WrapQuestionTag oWrapQuestionTag = new WrapQuestionTag();
                            oWrapQuestionTag.gMullWindowGroupID = MWG.ID;
                            oWrapQuestionTag.IsRoomComment = true;
                            CommentRoomPAI.Tag = oWrapQuestionTag;
                            oPCI.AttributePropItems.Add(CommentRoomPAI);

                            if (oWG.mullWindowGroups.Count > 1)
                            {
                                oMullCat.AddSubCategory(oPCI);
                            }
                            else
                            {
                                propControl1.AddCategory(oPCI);
                                m_oPCIWrapping.Add(oPCI);
                            }
                        }

                        if (oWG.mullWindowGroups.Count > 1)
                        {
                            propControl1.AddCategory(oMullCat);
                        }
                        i++;
                    }
                }
            }
        }

        /// <summary>
        /// This routine assumes every question visible from the underlying DDL has already been checked!
        /// </summary>
        private void AddWrapQuestion(Question oQ, WrapQuestionTag oWQT, PropCategoryItem oPCI, int mullIndex)
        {
            // Builds one wrapping property. The display of numeric list and free numeric answers is
            // converted to the display unit. Text list and free text are shown as stored. Any other
            // question type adds nothing.
            string sAnswer = null;
            PropAttributeType oPAT = PropAttributeType.Unspecified;
            ArrayList alAnswers = new ArrayList();

            switch (oQ.QuestionType)
            {
                case QuestionTypes.MultiChoiceNumeric:
                    {
                        oPAT = PropAttributeType.DropList;

                        // A missing current answer shows blank. Visible answers are listed with
                        // converted display names and their own IDs, which OnPropChanged sends
                        // back when one is chosen.
                        if (oQ.CurrentAnswer == null)
                        {
                            sAnswer = string.Empty;
                        }
                        else
                        {
                            sAnswer =
                                GeneralMath.DoFrontEndConversion(
                                    this.m_oNumericDisplayParameters.ConvertMeasurementValues,
                                    this.m_oNumericDisplayParameters.BackendMeasurementType,
                                    this.m_oNumericDisplayParameters.DisplayMeasurementType, oQ.UOMConversion,
                                    this.m_oNumericDisplayParameters.FractionTolerance, oQ.CurrentAnswer.DisplayName);
                        }

                        foreach (Answer oAnswer in oQ.Answers)
                        {
                            if (oAnswer.Visible)
                            {
                                PropListAnswer oPLA = new PropListAnswer();
                                oPLA.DisplayName =
                                    GeneralMath.DoFrontEndConversion(
                                        this.m_oNumericDisplayParameters.ConvertMeasurementValues,
                                        this.m_oNumericDisplayParameters.BackendMeasurementType,
                                        this.m_oNumericDisplayParameters.DisplayMeasurementType, oQ.UOMConversion,
                                        this.m_oNumericDisplayParameters.FractionTolerance, oAnswer.DisplayName);
                                oPLA.ID = oAnswer.ID;
                                alAnswers.Add(oPLA);
                            }
                        }
                    }
                    break;

                case QuestionTypes.FreeNumeric:
                    {
                        oPAT = PropAttributeType.EditText;

                        // -1 marks an unanswered free numeric value and is shown blank.
                        if (oQ.CurrentFloatValue == -1)
                        {
                            sAnswer = string.Empty;
                        }
                        else
                        {
                            sAnswer =
                                GeneralMath.DoFrontEndConversion(
                                    this.m_oNumericDisplayParameters.ConvertMeasurementValues,
                                    this.m_oNumericDisplayParameters.BackendMeasurementType,
                                    this.m_oNumericDisplayParameters.DisplayMeasurementType, oQ.UOMConversion,
                                    this.m_oNumericDisplayParameters.FractionTolerance, oQ.CurrentFloatValue);
                        }
                    }
                    break;

                case QuestionTypes.MultiChoiceText:
                    {
                        oPAT = PropAttributeType.DropList;

                        if (oQ.CurrentAnswer == null)
                        {
                            sAnswer = "";
                        }
                        else
                        {
                            sAnswer = oQ.CurrentAnswer.DisplayName;
                        }
                        foreach (Answer oAnswer in oQ.Answers.GetVisibleAnswers())
                        {
                            PropListAnswer oPLA = new PropListAnswer();
                            oPLA.DisplayName = oAnswer.DisplayName;
                            oPLA.ID = oAnswer.ID;
                            alAnswers.Add(oPLA);
                        }
                    }
                    break;

                case QuestionTypes.FreeText:
                    {
                        oPAT = PropAttributeType.EditText;

                        sAnswer = oQ.CurrentStringValue;
                    }
                    break;

                default:
                    return;
            }

            PropAttributeItem oPAI = new PropAttributeItem(oQ.DisplayName, sAnswer);
            oPAI.Tag = oWQT;
            oPAI.Type = oPAT;
            oPAI.Locked = oQ.Locked;
            oPAI.Values = alAnswers;

            // Bug #43: Set up Information Link settings
            if (oQ.InfoLinkDefined() && oQ.InfoLinkIconDefined())
            {
                oPAI.InfoLinkURL = oQ.InfoLinkURL;
                oPAI.InfoLinkIcon = oWG.DataAccess.ConfiguratorImagesPath + "\\" + oQ.InfoLinkIconURL;
            }

#region Add Alternate Values
            string alternateValue = null;
            AdditionalAttribute[] alternateAdditionalValues = null;
            // Unlike the window and window set adders, this lookup is not gated by the
            // alternate-values config flag; each out value is applied only when it is not null.
            this.m_oBusinessLogicWrapping.GetAlternateAttributes(this.oWG, oPAI.Attribute, mullIndex, oQ,
                out alternateValue, out alternateAdditionalValues);

            if (alternateValue != null)
            {
                oPAI.AlternateAttributeValue = alternateValue;
            }

            if (alternateAdditionalValues != null)
            {
                List<PropAttributeItem> lAlts = new List<PropAttributeItem>();
                foreach (AdditionalAttribute a in alternateAdditionalValues)
                {
                    lAlts.Add(new PropAttributeItem(a.Name, a.Value));
                }
                oPAI.AlternateAttributes = lAlts.ToArray();
            }
#endregion
            // GetWrappingPropID keeps this ID the same per mull group and question across
            // rebuilds.
            oPAI.ID = GetWrappingPropID(oWQT.gMullWindowGroupID, oQ.QuestionID);


            // The background follows the question's stop type, and is gray when the item is locked
            // and the config asks for gray locked fields; the same rule is used for every item in
            // this class.
            oPAI.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(oQ.StopType, oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked);
                                                                  
            oPCI.AttributePropItems.Add(oPAI);
        }

        /// <summary>
        /// Adds up to two tip-to-tip lists to a window set category. The editable list for the
        /// set's own type needs tip-to-tip on, exactly one window set, the set showing it and no
        /// aligned mulls. The locked frame-out list needs AlwaysShowRODimensions and a type other
        /// than FrameOut, so a set with type None still gets it.
        /// </summary>
        private void UpdateTipToTipDimensions(AWindowset oWS, PropCategoryItem oPCI)
        {
            if (oWS.TipToTipType != TipToTipTypes.None &&
                    AppConfig.TipToTip &&
                    oWG.WindowSets.Count == 1 &&
                oWS.TipToTipVisible &&
                !oWS.HasAlignedWithMulls()) // They may have different dimensions, so hidden tip to tip questions could be different
            {
                UpdateTipToTipDimensions(oWS, oPCI, oWS.TipToTipType, false);
            }

            if (oWS.TipToTipType != TipToTipTypes.FrameOut && // No point in writing the exact same info twice...
                AppConfig.AlwaysShowRODimensions)
            {
                UpdateTipToTipDimensions(oWS, oPCI, TipToTipTypes.FrameOut, true);
            }
        }


        /// <summary>
        /// Clones each visible free numeric dimension, puts the measurement type's name in front of
        /// its label and clears its answers. Its ID comes from an m_oStaticPropIDs slot counting
        /// down from int.MaxValue: three dimensions use int.MaxValue, int.MaxValue-1 and
        /// int.MaxValue-2, away from the small slots of the fixed items. Display-only clones get
        /// Guid.Empty and are locked.
        /// </summary>
        private void UpdateTipToTipDimensions(AWindowset oWS, PropCategoryItem oPCI, TipToTipTypes TipToTipType, bool DisplayOnly)
        {
            DimensionList lWorkingDims = new DimensionList();
            foreach (Dimension d in oWS.Dimensions)
            {
                if (d.Visible && d.QuestionType == QuestionTypes.FreeNumeric)
                {
                    lWorkingDims.Add(d);
                }
            }

            DimensionList lTipToTipDims = new DimensionList();

            int iDimID = int.MaxValue;
            foreach (Dimension d in lWorkingDims)
            {
                Dimension oTipToTip = (Dimension)d.Clone();
                oTipToTip.DimensionID = BusinessLogicQandA.GetStaticWSPropID(oWS.ID,iDimID,m_oStaticPropIDs);
                oTipToTip.QuestionType = QuestionTypes.FreeNumeric;
                oTipToTip.Answers.Clear();
                oTipToTip.DisplayName = AppConfig.TipToTipTypesWrapper.GetName(TipToTipType) + " " + oTipToTip.DisplayName;
                if (DisplayOnly)
                {
                    oTipToTip.DimensionID = Guid.Empty;
                    oTipToTip.Locked = true;
                }
                lTipToTipDims.Add(oTipToTip);
                iDimID--;
            }

            // The originals and the clones both go to the first mull group's common component with
            // the chosen type and set; the clones are then added as tip-to-tip items, tagged as
            // editable or display-only.
            oWG.mullWindowGroups[0].CommonDLL.GetTipToTipFromFrame(lWorkingDims, lTipToTipDims, TipToTipType, oWS);

            foreach (Dimension d in lTipToTipDims)
            {
                WindowSetQuestionTag oWGQT = new WindowSetQuestionTag();
                if (DisplayOnly == false)
                {
                    oWGQT.eType = WindowSetQuestionEnum.TipToTipDimension;
                }
                else
                {
                    oWGQT.eType = WindowSetQuestionEnum.TipToTipDisplayOnly;
                }
                oWGQT.oD = d;
                oWGQT.oWS = oWS;
                this.AddTipToTipDimension(oWS, oPCI, d, oWGQT);
            }
        }

        /// <summary>
        /// Adds the set's Measurement Type drop list under the same conditions as the editable
        /// tip-to-tip list, offering the entry types available for this set. When the conditions
        /// fail, it writes TipToTipType = None on the window set itself, so building the view
        /// changes the model.
        /// </summary>
        private void UpdateTipToTip(AWindowset oWS, PropCategoryItem oPCI)
        {
            if (AppConfig.TipToTip && oWG.WindowSets.Count == 1 &&
                oWS.TipToTipVisible &&
                !oWS.HasAlignedWithMulls())  // We ignore aligned mulls because there is only one measurement type allowed for all of them and it's window groupe level
            {
                // Slot 5 keeps this item's ID fixed per window set; the value shown is the display
                // name of the set's current type.
                PropAttributeItem MeasurementProp = new PropAttributeItem("Measurement Type", AppConfig.TipToTipTypesWrapper.GetName(oWS.TipToTipType));
                MeasurementProp.ID = BusinessLogicQandA.GetStaticWSPropID(oWS.ID, 5, m_oStaticPropIDs);
                MeasurementProp.Type = PropAttributeType.DropList;

                foreach (string sMTD in BusinessLogicQandA.GetAvailableMeasurementEntryTypesDisplayNames(null,oWS,AppConfig.TipToTipTypesWrapper))
                {
                    MeasurementProp.Values.Add(sMTD);
                }

                WindowSetQuestionTag oWGQT = new WindowSetQuestionTag();
                oWGQT.eType = WindowSetQuestionEnum.TipToTip;
                oWGQT.oWS = oWS;
                MeasurementProp.Tag =oWGQT;

                if (m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty)
                {
                    if (!MeasurementProp.Locked)
                    {
                        if (MeasurementProp.Attribute == null || MeasurementProp.Attribute.Trim().Length == 0)
                        {
                            m_gFirstUnlockedAndUnansweredOverallAttribute = MeasurementProp.ID;
                        }
                    }
                }
                oPCI.AttributePropItems.Add(MeasurementProp);
            }
            else
            {
                oWS.TipToTipType = TipToTipTypes.None;
            }
        }
        
        /// <summary>
        /// Builds a window set dimension item for numeric list or free numeric dimensions; other
        /// types add nothing. The ID comes from CacheWSID and is stable per set and dimension.
        /// Items are locked while the set's measurement type drives the entered values. Centerline
        /// dimensions are locked in a multi-set group without custom mulling, unless stacked units
        /// may be resized or the set is center stacked.
        /// </summary>
        private void AddDimension(AWindowset oWS, PropCategoryItem oPCI, Dimension oD, WindowSetQuestionTag oWSQT)
        {
            PropAttributeItem p = null;
            switch (oD.QuestionType)
            {
                case QuestionTypes.MultiChoiceNumeric:
                    {
                        string sValue;
                        if (oD.CurrentAnswer == null)
                        {
                            sValue = string.Empty;
                        }
                        else
                        {
                            sValue =
                                GeneralMath.DoFrontEndConversion(
                                    this.m_oNumericDisplayParameters.ConvertMeasurementValues,
                                    this.m_oNumericDisplayParameters.BackendMeasurementType,
                                    this.m_oNumericDisplayParameters.DisplayMeasurementType, oD.ConvertUOM,
                                    this.m_oNumericDisplayParameters.FractionTolerance, oD.CurrentAnswer.DisplayName);
                        }
                        p = new PropAttributeItem(oD.DisplayName, sValue);
                        p.Type = PropAttributeType.DropList;
                        p.Tag = oWSQT;

                        // Bug #43: Set up Information Link settings
                        if (oD.InfoLinkDefined() && oD.InfoLinkIconDefined())
                        {
                            p.InfoLinkURL = oD.InfoLinkURL;
                            p.InfoLinkIcon = oWG.DataAccess.ConfiguratorImagesPath + "\\" + oD.InfoLinkIconURL;
                        }
                        if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                        {
                        p.AlternateAttributeValue = oWG.LibraryObject.GetWindowsetDimensionAttributeValue(p.Attribute, oWS, oD);
                        }
                        if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                        {
                            List<PropAttributeItem> lAlts = new List<PropAttributeItem>();
                            foreach (AdditionalAttribute a in oWG.LibraryObject.GetWindowsetDimensionAdditionalAttributes(oWS, oD))
                            {
                                lAlts.Add(new PropAttributeItem(a.Name, a.Value));
                            }
                            p.AlternateAttributes = lAlts.ToArray();
                        }

                        // Under frame-out and single-side measuring modes, the entered dimensions
                        // are locked because the Tip To Tip values drive them. The numeric list
                        // does not include FORightOnly, unlike the free numeric list below.
                        if (oWS.TipToTipType == TipToTipTypes.FOLeftOnly ||
                            oWS.TipToTipType == TipToTipTypes.FrameOut ||
                            oWS.TipToTipType == TipToTipTypes.JumbAlignLeftOnly ||
                            oWS.TipToTipType == TipToTipTypes.JumbAlignRightOnly
                            )
                        {
                            p.Locked = true;
                        }
                        else
                        {
                            p.Locked = oD.Locked;
                        }
                        // CacheWSID is keyed by the tag's window set, which AddWindowSetDimensions
                        // sets to the same set as oWS.
                        p.ID = CacheWSID(oWSQT.oWS.ID, oD.DimensionID);
                        p.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(oD.StopType, oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && p.Locked);
                        foreach (Answer oAnswer in oD.Answers)
                        {
                            if (oAnswer.Visible)
                            {
                                PropListAnswer oPLA = new PropListAnswer();
                                oPLA.DisplayName =
                                    GeneralMath.DoFrontEndConversion(
                                        this.m_oNumericDisplayParameters.ConvertMeasurementValues,
                                        this.m_oNumericDisplayParameters.BackendMeasurementType,
                                        this.m_oNumericDisplayParameters.DisplayMeasurementType, oD.ConvertUOM,
                                        this.m_oNumericDisplayParameters.FractionTolerance, oAnswer.DisplayName);
                                oPLA.ID = oAnswer.ID;
                                p.Values.Add(oPLA);
                            }
                        }
                        oPCI.AttributePropItems.Add(p);
                    }
                    break;
                case QuestionTypes.FreeNumeric:
                    {
                        string sValue;
                        if (oD.Value == -1)
                        {
                            sValue = string.Empty;
                        }
                        else
                        {
                            sValue =
                                GeneralMath.DoFrontEndConversion(
                                    this.m_oNumericDisplayParameters.ConvertMeasurementValues,
                                    this.m_oNumericDisplayParameters.BackendMeasurementType,
                                    this.m_oNumericDisplayParameters.DisplayMeasurementType, oD.ConvertUOM,
                                    this.m_oNumericDisplayParameters.FractionTolerance, oD.Value);
                        }
                        p = new PropAttributeItem(oD.DisplayName, sValue);
                        p.Type = PropAttributeType.EditText;
                        p.Tag = oWSQT;

                        // Bug #43: Set up Information Link settings
                        if (oD.InfoLinkDefined() && oD.InfoLinkIconDefined())
                        {
                            p.InfoLinkURL = oD.InfoLinkURL;
                            p.InfoLinkIcon = oWG.DataAccess.ConfiguratorImagesPath + "\\" + oD.InfoLinkIconURL;
                        }
                        if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                        {
                            p.AlternateAttributeValue = oWG.LibraryObject.GetWindowsetDimensionAttributeValue(p.Attribute, oWS, oD);
                        }

                        if (oWS.TipToTipType == TipToTipTypes.FrameOut ||
                            oWS.TipToTipType == TipToTipTypes.FOLeftOnly ||
                            oWS.TipToTipType == TipToTipTypes.FORightOnly ||
                            oWS.TipToTipType == TipToTipTypes.JumbAlignLeftOnly ||
                            oWS.TipToTipType == TipToTipTypes.JumbAlignRightOnly
                            )
                        {
                            p.Locked = true;
                        }
                        else
                        {
                            p.Locked = oD.Locked;
                        }
                        p.ID = CacheWSID(oWSQT.oWS.ID, oD.DimensionID);
                        p.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(oD.StopType, oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && p.Locked);
                        if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                        {
                            List<PropAttributeItem> lAlts = new List<PropAttributeItem>();
                            foreach (AdditionalAttribute a in oWG.LibraryObject.GetWindowsetDimensionAdditionalAttributes(oWS, oD))
                            {
                                lAlts.Add(new PropAttributeItem(a.Name, a.Value));
                            }
                            p.AlternateAttributes = lAlts.ToArray();
                        }

                        oPCI.AttributePropItems.Add(p);
                    }
                    break;
            }

            // This runs after the item has been added to the category; the item is the same
            // object, so the lock still takes effect.
            if (oWG.WindowSets.Count > 1 && (oWS.CustomMulling == false))
            {
                if (((oD.MeasurementKind == MeasurementTypes.EntryDim_to_CL)
                    || (oD.MeasurementKind == MeasurementTypes.RODim_to_CL)))
                {
                    if ((AppConfig.AllowResizingOfStackedUnits == false)
                        && (oWS.CenterStacked == false) && (p != null))
                    {
                        p.Locked = true;
                    }
                }
            }

            // A locked item, or one that already has a value, never becomes the overall
            // auto-advance target.
            if ((p != null) && (m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty))
            {
                if (!p.Locked)
                {
                    if (p.Attribute == null || p.Attribute.Trim().Length == 0)
                    {
                        m_gFirstUnlockedAndUnansweredOverallAttribute = p.ID;
                    }
                }

            }
        }

        /// <summary>
        /// Like the window set AddDimension, but the ID is the clone's own DimensionID (a
        /// static-slot GUID, or Guid.Empty for display-only clones), the lock comes only from the
        /// clone, and no measurement-type or stacking lock is applied.
        /// </summary>
        private void AddTipToTipDimension(AWindowset oWS, PropCategoryItem oPCI, Dimension oD, WindowSetQuestionTag oWSQT)
        {
            PropAttributeItem p = null;
            switch (oD.QuestionType)
            {
                case QuestionTypes.MultiChoiceNumeric:
                    {
                        string sValue;
                        if (oD.CurrentAnswer == null)
                        {
                            sValue = string.Empty;
                        }
                        else
                        {
                            sValue =
                                GeneralMath.DoFrontEndConversion(
                                    this.m_oNumericDisplayParameters.ConvertMeasurementValues,
                                    this.m_oNumericDisplayParameters.BackendMeasurementType,
                                    this.m_oNumericDisplayParameters.DisplayMeasurementType, oD.ConvertUOM,
                                    this.m_oNumericDisplayParameters.FractionTolerance, oD.CurrentAnswer.DisplayName);
                        }
                        p = new PropAttributeItem(oD.DisplayName, sValue);
                        p.Type = PropAttributeType.DropList;
                        p.Tag = oWSQT;
                        p.Locked = oD.Locked;

                        // Taken as is, so all display-only clones share Guid.Empty as their ID.
                        p.ID = oD.DimensionID;

                        // Bug #43: Set up Information Link settings
                        if (oD.InfoLinkDefined() && oD.InfoLinkIconDefined())
                        {
                            p.InfoLinkURL = oD.InfoLinkURL;
                            p.InfoLinkIcon = oWG.DataAccess.ConfiguratorImagesPath + "\\" + oD.InfoLinkIconURL;
                        }
                        if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                        {
                            p.AlternateAttributeValue = oWG.LibraryObject.GetWindowsetDimensionAttributeValue(p.Attribute, oWS, oD);
                        }
                        if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                        {
                            List<PropAttributeItem> lAlts = new List<PropAttributeItem>();
                            foreach (AdditionalAttribute a in oWG.LibraryObject.GetWindowsetDimensionAdditionalAttributes(oWS, oD))
                            {
                                lAlts.Add(new PropAttributeItem(a.Name, a.Value));
                            }
                            p.AlternateAttributes = lAlts.ToArray();
                        }

                        p.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(oD.StopType, oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && p.Locked);
                        foreach (Answer oAnswer in oD.Answers)
                        {
                            if (oAnswer.Visible)
                            {
                                PropListAnswer oPLA = new PropListAnswer();
                                oPLA.DisplayName =
                                    GeneralMath.DoFrontEndConversion(
                                        this.m_oNumericDisplayParameters.ConvertMeasurementValues,
                                        this.m_oNumericDisplayParameters.BackendMeasurementType,
                                        this.m_oNumericDisplayParameters.DisplayMeasurementType, oD.ConvertUOM,
                                        this.m_oNumericDisplayParameters.FractionTolerance, oAnswer.DisplayName);
                                oPLA.ID = oAnswer.ID;
                                p.Values.Add(oPLA);
                            }
                        }

                        if (m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty)
                        {
                            if (!p.Locked)
                            {
                                if (p.Attribute == null || p.Attribute.Trim().Length == 0)
                                {
                                    m_gFirstUnlockedAndUnansweredOverallAttribute = p.ID;
                                }
                            }

                        }                        
                        
                        oPCI.AttributePropItems.Add(p);
                    }
                    break;
                case QuestionTypes.FreeNumeric:
                    {
                        string sValue;
                        if (oD.Value == -1)
                        {
                            sValue = string.Empty;
                        }
                        else
                        {
                            sValue =
                                GeneralMath.DoFrontEndConversion(
                                    this.m_oNumericDisplayParameters.ConvertMeasurementValues,
                                    this.m_oNumericDisplayParameters.BackendMeasurementType,
                                    this.m_oNumericDisplayParameters.DisplayMeasurementType, oD.ConvertUOM,
                                    this.m_oNumericDisplayParameters.FractionTolerance, oD.Value);
                        }
                        p = new PropAttributeItem(oD.DisplayName, sValue);
                        p.Type = PropAttributeType.EditText;
                        p.Tag = oWSQT;
                        p.Locked = oD.Locked;

                        p.ID = oD.DimensionID;

                        // Bug #43: Set up Information Link settings
                        if (oD.InfoLinkDefined() && oD.InfoLinkIconDefined())
                        {
                            p.InfoLinkURL = oD.InfoLinkURL;
                            p.InfoLinkIcon = oWG.DataAccess.ConfiguratorImagesPath + "\\" + oD.InfoLinkIconURL;
                        }
                        if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                        {
                            p.AlternateAttributeValue = oWG.LibraryObject.GetWindowsetDimensionAttributeValue(p.Attribute, oWS, oD);
                        }
                        if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                        {
                            List<PropAttributeItem> lAlts = new List<PropAttributeItem>();
                            foreach (AdditionalAttribute a in oWG.LibraryObject.GetWindowsetDimensionAdditionalAttributes(oWS, oD))
                            {
                                lAlts.Add(new PropAttributeItem(a.Name, a.Value));
                            }
                            p.AlternateAttributes = lAlts.ToArray();
                        }

                        p.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(oD.StopType, oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && p.Locked);

                        if (m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty)
                        {
                            if (!p.Locked)
                            {
                                if (p.Attribute == null || p.Attribute.Trim().Length == 0)
                                {
                                    m_gFirstUnlockedAndUnansweredOverallAttribute = p.ID;
                                }
                            }

                        }
                        
                        oPCI.AttributePropItems.Add(p);
                    }
                    break;
            }
        }

        /// <summary>
        /// Builds the 'Overall Dimensions' subcategory in this order: measurement type (when moved
        /// up), visible group dimensions, editable tip-to-tip dimensions, display-only frame-out
        /// dimensions, measurement type (otherwise), then Sizing. It joins the combined category
        /// only when not empty. AddCategories builds this first, so its items can claim the overall
        /// auto-advance ID before any window set item.
        /// </summary>
        private void AddWindowGroupDimensions(PropCategoryItem m_oPCIDimension)
        {
            PropCategoryItem oWGDimCat = new PropCategoryItem("Overall Dimensions");
            if (oWG.ParadigmPlusAppConfig.MeasurementTypeMovedUp)
            {
                AddWindowGroupTipToTipMeasurementType(oWGDimCat);
            }

            DimensionList oDimensionList = m_InterrD.MakeDimensions(oWG);
            foreach (Dimension d in oDimensionList)
            {
                if (d.Visible)
                {
                    WindowGroupQuestionTag oWGQT = new WindowGroupQuestionTag();
                    oWGQT.eType = WindowGroupQuestionEnum.Dimension;
                    oWGQT.oD = d;
                    this.AddWindowGroupDimension(oWGDimCat, oWGQT);
                }
            }

            //Check to see if the Tip To Tip question is turned off OR if the WindowGroup is NOT configured for Tip To Tip
            //Check to see if the Tip To Tip Dimensions are not set to Visible
            if (oWG.TipToTipType != TipToTipTypes.None && oWG.TipToTipVisible && !oWG.HasAlignedWithMulls(false))
            {
                // The editable list for the group's own type needs the tip-to-tip dimensions
                // visible and no aligned mulls.
                AddWindowGroupTipToTipDimensions(oWGDimCat, oWG.TipToTipType, false);
            }

            // As at set level, a group with type None still gets the locked frame-out list when
            // the config flag is on.
            if (oWG.TipToTipType != TipToTipTypes.FrameOut && // No point in writing the 
                                                              // exact same info twice...
                oWG.ParadigmPlusAppConfig.AlwaysShowRODimensions)
            {
                AddWindowGroupTipToTipDimensions(oWGDimCat, TipToTipTypes.FrameOut,true);
            }

            if (oWG.ParadigmPlusAppConfig.MeasurementTypeMovedUp == false)
            {
                AddWindowGroupTipToTipMeasurementType(oWGDimCat);
            }
                          
            if (oWG.KeepGrowVisible)
            {
                string sKeepGrowValue;
                if (oWG.GrowSize)
                {
                    sKeepGrowValue = Strings.GrowAsNeeded;
                }
                else
                {
                    sKeepGrowValue = Strings.KeepSize;
                }
                PropAttributeItem m_oKeepGrowPAI = new PropAttributeItem(Strings.Sizing, sKeepGrowValue);
                // m_gKeepGrowID is created once per control, so this item keeps its ID across
                // rebuilds.
                m_oKeepGrowPAI.ID = m_gKeepGrowID;
                m_oKeepGrowPAI.Type = PropAttributeType.DropList;
                m_oKeepGrowPAI.Values.Add(Strings.GrowAsNeeded);
                m_oKeepGrowPAI.Values.Add(Strings.KeepSize);
                WindowGroupQuestionTag oWGQT = new WindowGroupQuestionTag();
                oWGQT.eType = WindowGroupQuestionEnum.Sizing;
                m_oKeepGrowPAI.Tag = oWGQT;

                if (m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty)
                {
                    if (!m_oKeepGrowPAI.Locked)
                    {
                        if (m_oKeepGrowPAI.Attribute == null || m_oKeepGrowPAI.Attribute.Trim().Length == 0)
                        {
                            m_gFirstUnlockedAndUnansweredOverallAttribute = m_oKeepGrowPAI.ID;
                        }
                    }
                }

                oWGDimCat.AttributePropItems.Add(m_oKeepGrowPAI);
            }

            if (oWGDimCat.AttributePropItems.Count > 0)
            {
                oWGDimCat.DrawGroupBar = true;
                m_oPCIDimension.AddSubCategory(oWGDimCat);
            }
        }

        /// <summary>
        /// Adds one group-level dimension item unless its answers are mixed. The item is locked for
        /// the frame-out and single-side measuring types, and otherwise follows the dimension's own
        /// lock. The dimension ID becomes the item ID only the first time that ID is seen in this
        /// rebuild.
        /// </summary>
        private void AddWindowGroupDimension(PropCategoryItem oDimCat, WindowGroupQuestionTag oWGQT)
        {
            string sValue = null;
            PropAttributeType ePAT = PropAttributeType.Unspecified;
            ArrayList lValues = new ArrayList();
            bool mixedAnswers = false;

            // Passes false where the common-dimension adder passes true; the helper returns the
            // display text, fills the value list and item type, and reports mixed answers through
            // the ref flag.
            sValue = PropControlHelper.GetDimensionAnswerString(oWGQT.oD, this.sMixedAnswerLabel, false, lValues, ref ePAT, ref mixedAnswers, this.m_oNumericDisplayParameters);

            if (!mixedAnswers)
            {
            PropAttributeItem cmP = new PropAttributeItem(oWGQT.oD.DisplayName, sValue);
            cmP.Type = ePAT;
            cmP.Values = lValues;
            cmP.Tag = oWGQT;

            if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
            {
                cmP.AlternateAttributeValue = oWG.LibraryObject.GetWindowGroupDimensionAttributeValue(cmP.Attribute, oWG, oWGQT.oD);
                }

                if (oWGQT.oD.InfoLinkDefined() && oWGQT.oD.InfoLinkIconDefined())
                {
                    cmP.InfoLinkURL = oWGQT.oD.InfoLinkURL;
                    cmP.InfoLinkIcon = this.oWG.DataAccess.ConfiguratorImagesPath + "\\" + oWGQT.oD.InfoLinkIconURL;
            }

            if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
            {
                List<PropAttributeItem> lAlts = new List<PropAttributeItem>();
                foreach (AdditionalAttribute a in oWG.LibraryObject.GetWindowGroupDimensionAdditionalAttributes(oWG, oWGQT.oD))
                {
                    lAlts.Add(new PropAttributeItem(a.Name, a.Value));
                }
                cmP.AlternateAttributes = lAlts.ToArray();
                }

                //Check to see if the Tip To Tip question is turned off OR if the WindowGroup is NOT configured for Tip To Tip
                //Check to see if the Tip To Tip Dimensions are are not set to Visible
                if (oWG.TipToTipType == TipToTipTypes.FOLeftOnly ||
                    oWG.TipToTipType == TipToTipTypes.FrameOut ||
                    oWG.TipToTipType == TipToTipTypes.FORightOnly ||
                    oWG.TipToTipType == TipToTipTypes.JumbAlignLeftOnly ||
                    oWG.TipToTipType == TipToTipTypes.JumbAlignRightOnly
                    )
                {
                    cmP.Locked = true;
                }
                else
                {
                    cmP.Locked = oWGQT.oD.Locked;
                }

                // An ID already used in this rebuild, by a group or a common dimension, is not
                // assigned again.
                if (this.m_lUsedDimensionIDs.ContainsKey(oWGQT.oD.DimensionID) == false)
                {
                    cmP.ID = oWGQT.oD.DimensionID;
                    this.m_lUsedDimensionIDs.Add(oWGQT.oD.DimensionID, null);
                }
 
                cmP.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(oWGQT.oD.StopType, this.oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && cmP.Locked);

                if (m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty)
                {
                    if (!cmP.Locked)
                    {
                        if (cmP.Attribute == null || cmP.Attribute.Trim().Length == 0)
                        {
                            m_gFirstUnlockedAndUnansweredOverallAttribute = cmP.ID;
                        }
                    }

                }
                
                oDimCat.AttributePropItems.Add(cmP);
            }
        }
        
        /// <summary>
        /// Adds the group's Measurement Type drop list with the entry types available for the
        /// group, under the fixed m_gTipToTipID. When tip-to-tip is off or hidden, or the group has
        /// aligned mulls, it sets the group's TipToTipType to None instead; when this runs first,
        /// the tip-to-tip checks that follow see that None.
        /// </summary>
        private void AddWindowGroupTipToTipMeasurementType(PropCategoryItem oWGDimCat)
        {
            if (oWG.ParadigmPlusAppConfig.TipToTip && oWG.TipToTipVisible && !oWG.HasAlignedWithMulls(false))
            {
                PropAttributeItem MeasurementProp = new PropAttributeItem("Measurement Type", this.oWG.ParadigmPlusAppConfig.TipToTipTypesWrapper.GetName(oWG.TipToTipType));
                MeasurementProp.ID = m_gTipToTipID;
                MeasurementProp.Type = PropAttributeType.DropList;
                foreach (string sMTD in BusinessLogicQandA.GetAvailableMeasurementEntryTypesDisplayNames(oWG,null,this.oWG.ParadigmPlusAppConfig.TipToTipTypesWrapper))
                {
                    MeasurementProp.Values.Add(sMTD);
                }
                WindowGroupQuestionTag oWGQT = new WindowGroupQuestionTag();
                oWGQT.eType = WindowGroupQuestionEnum.TipToTip;
                oWGQT.oD = null;
                MeasurementProp.Tag =oWGQT;

                if (m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty)
                {
                    if (!MeasurementProp.Locked)
                    {
                        if (MeasurementProp.Attribute == null || MeasurementProp.Attribute.Trim().Length == 0)
                        {
                            m_gFirstUnlockedAndUnansweredOverallAttribute = MeasurementProp.ID;
                        }
                    }

                }

                oWGDimCat.AttributePropItems.Add(MeasurementProp);
            }
            else
            {
                oWG.TipToTipType = TipToTipTypes.None;
            }
        }

        /// <summary>
        /// Group-level counterpart of the window set clone builder. IDs come from GetMyDimensionID
        /// by position, starting at 0, through alTipToTipDimensionIDs rather than static slots, and
        /// both lists are passed to the group's GetTipToTipFromFrame.
        /// </summary>
        private void AddWindowGroupTipToTipDimensions(PropCategoryItem oDimCat, TipToTipTypes TipToTipType, bool DisplayOnly)
        {
            DimensionList lWorkingDims = new DimensionList();
            foreach (Dimension d in oWG.Dimensions)
            {
                if (d.Visible && d.QuestionType == QuestionTypes.FreeNumeric)
                {
                    lWorkingDims.Add(d);
                }
            }

            DimensionList lTipToTipDims = new DimensionList();

            int iDimID = 0;
            foreach (Dimension d in lWorkingDims)
            {
                Dimension oTipToTip = (Dimension)d.Clone();
                oTipToTip.DimensionID = BusinessLogicQandA.GetMyDimensionID(iDimID, this.alTipToTipDimensionIDs); // This will ensure that the same dimensions are kept 'together' and assigned the same id, so questions don't cross-answer to other wgs
                oTipToTip.QuestionType = QuestionTypes.FreeNumeric;
                oTipToTip.Answers.Clear();
                oTipToTip.DisplayName = oWG.ParadigmPlusAppConfig.TipToTipTypesWrapper.GetName(TipToTipType) + " " + oTipToTip.DisplayName;
                if (DisplayOnly)
                {
                    oTipToTip.DimensionID = Guid.Empty;
                    oTipToTip.Locked = true;
                }
                lTipToTipDims.Add(oTipToTip);
                iDimID++;
            }

            oWG.GetTipToTipFromFrame(lWorkingDims, lTipToTipDims, TipToTipType);

            foreach (Dimension d in lTipToTipDims)
            {
                WindowGroupQuestionTag oWGQT = new WindowGroupQuestionTag();
                if (DisplayOnly == false)
                {
                    oWGQT.eType = WindowGroupQuestionEnum.TipToTipDimension;
                }
                else
                {
                    oWGQT.eType = WindowGroupQuestionEnum.TipToTipDisplayOnly;

                }
                oWGQT.oD = d;
                AddWindowGroupDimension(oDimCat, oWGQT);
            }
        }

        /// <summary>
        /// Builds the grille category: a grille type drop list and its questions, a pattern drop
        /// list and its questions, and a connection points button for a window set that has
        /// connection points. Apps, patterns and current choices come from the edited set, or else
        /// from the source windows; a null current choice shows the mixed-answer text.
        /// </summary>
        private void AddGrilles(WindowList lSourceWindows, WindowList lTargetWindows)
        {
            AWindowset oWS = m_oWS;
            // Prepares the grille engine before any grille data is read.
            this.oWG.GrilleEngine.SetupSteps();

            GrilleAppList oCommonApps = null;
            GrillePatternList oCommonPatterns = null;
            AGrilleApp oCurrentApp = null;
            AGrillePattern oCurrentPattern = null;
            QuestionList oAppQuestions = null;
            QuestionList oPatternQuestions = null;

            if (oWS != null)
            {
                oCommonApps = oWS.CommonGrilleApps;
                oCommonPatterns = oWS.CommonGrillePatterns;
                oCurrentApp = oWS.CurrentCommonGrilleApp;
                oCurrentPattern = oWS.CurrentCommonGrillePattern;
                oAppQuestions = this.m_InterrQ.MakeCommonGrilleAppQuestions(oWS.Windows);
                oPatternQuestions = this.m_InterrQ.MakeCommonGrillePatternQuestions(oWS.Windows);
            }
            else
            {
                oCommonApps = m_InterrQ.MakeCommonGrilleApps(lSourceWindows);
                oCommonPatterns = m_InterrQ.MakeCommonGrillePatterns(lSourceWindows);
                oCurrentApp = BusinessLogicQandA.GetCurrentCommonGrilleApp(lSourceWindows);
                oCurrentPattern = BusinessLogicQandA.GetCurrentCommonGrillePattern(lSourceWindows);
                oAppQuestions = this.m_InterrQ.MakeCommonGrilleAppQuestions(lSourceWindows);
                oPatternQuestions = this.m_InterrQ.MakeCommonGrillePatternQuestions(lSourceWindows);

            }


            if ((oCommonApps != null) || (oCommonPatterns != null))
            {
                // Requires at least one source window with a grille question group; without one,
                // or when that group is hidden, no grille category is added. The first window
                // supplies the labels and info links for the whole category.
                bool lSourceNotNull = lSourceWindows != null && lSourceWindows.Count > 0 && lSourceWindows[0].GrilleQuestionGroup != null;
                if (!lSourceNotNull || !lSourceWindows[0].GrilleQuestionGroup.Visible) return;
                PropCategoryItem oGridCat;
                if (lSourceNotNull)
                {
                    oGridCat = new PropCategoryItem(lSourceWindows[0].GrilleQuestionGroup.Name);
                    oGridCat.Expanded = lSourceWindows[0].GrilleQuestionGroup.CurrentState == ExpandedState.Expanded;

                    //Bug #43: Set up Information Link settings
                    if (lSourceWindows[0].GrilleQuestionGroup.InfoLinkDefined() && lSourceWindows[0].GrilleQuestionGroup.InfoLinkIconDefined())
                    {
                        oGridCat.InfoLinkURL = lSourceWindows[0].GrilleQuestionGroup.InfoLinkURL;
                        oGridCat.InfoLinkIcon = oWG.DataAccess.ConfiguratorImagesPath + "\\" + lSourceWindows[0].GrilleQuestionGroup.InfoLinkIconURL;
                        if (lSourceWindows[0].GrilleQuestionGroup.InfoLinkToolTipMessageDefined())
                        {
                            oGridCat.InfoLinkMessage = lSourceWindows[0].GrilleQuestionGroup.InfoLinkToolTipMessage;
                        }
                    }
                }
                else
                {
                    oGridCat = new PropCategoryItem("Grilles");
                }

                oGridCat.Visible = this.ShowQuestions;

                // Grille App 
                if ((oCommonApps != null) && (oCommonApps.Count > 0))
                {
                    string sValue;
                    if (oCurrentApp != null)
                    {
                        sValue = oCurrentApp.DisplayName;
                    }
                    else
                    {
                        sValue = this.sMixedAnswerLabel;
                    }
                    PropAttributeItem appProp;
                    if (lSourceNotNull)
                    {
                        appProp = new PropAttributeItem(lSourceWindows[0].GrilleQuestionGroup.GrilleTypeQuestion.DisplayName, sValue);

                        //Bug #43: Set up Information Link settings
                        if (lSourceWindows[0].GrilleQuestionGroup.GrilleTypeQuestion.InfoLinkDefined() && lSourceWindows[0].GrilleQuestionGroup.GrilleTypeQuestion.InfoLinkIconDefined())
                        {
                            appProp.InfoLinkURL = lSourceWindows[0].GrilleQuestionGroup.GrilleTypeQuestion.InfoLinkURL;
                            appProp.InfoLinkIcon = oWG.DataAccess.ConfiguratorImagesPath + "\\" + lSourceWindows[0].GrilleQuestionGroup.GrilleTypeQuestion.InfoLinkIconURL;
                        }
                    }
                    else
                    {
                        appProp = new PropAttributeItem("Grille Type", sValue);
                    }
                    appProp.Type = PropAttributeType.DropList;

                    // Get stop type for grille question (data does not exist in physical question)
                    CommonLibrary.StopTypeEnum stopType = CommonLibrary.StopTypeEnum.None;
                    if (lSourceNotNull)
                    {
                        // Takes the strictest stop type across all source windows rather than only
                        // the first window's.
                        for (int i = 0; i < lSourceWindows.Count; ++i)
                        {
                            stopType = CommonFunctions.GetStricterStopType(stopType, lSourceWindows[i].GrilleQuestionGroup.GrilleTypeQuestion.StopType);
                        }                        
                    }

                    appProp.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(stopType, this.oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && appProp.Locked);
                    // Each common app becomes a choice by display name; the tag keeps the list so
                    // a choice can be matched back to an app.
                    foreach (AGrilleApp oApp in oCommonApps)
                    {
                        appProp.Values.Add(oApp.DisplayName);
                        appProp.ID = oApp.ID;
                    }
                    WindowCommonQuestionTag oWGQT = null;
                    oWGQT = new WindowCommonQuestionTag();
                    oWGQT.oType = WindowCommonEnum.GrilleApp;
                    oWGQT.oQ = null;
                    oWGQT.oQG = null;
                    oWGQT.oD = null;
                    oWGQT.CommonGrilleApps = oCommonApps;
                    oWGQT.SelectedGrilleApp = oCurrentApp;
                    // With a window set, changes reach all of its windows; otherwise they reach
                    // the source windows.
                    if (oWS != null)
                    {
                        oWGQT.oWL = oWS.Windows;
                    }
                    else
                    {
                        oWGQT.oWL = lSourceWindows;
                    }
                    appProp.Tag = oWGQT;
                    // The drop list is shown only when its question is visible on the first
                    // window, but the app questions below are added either way.
                    if (lSourceWindows == null || (lSourceNotNull && lSourceWindows[0].GrilleQuestionGroup.GrilleTypeQuestion.Visible))
                    {
                        if (m_gFirstUnlockedWindowAttribute == Guid.Empty)
                        {
                            if (!appProp.Locked)
                            {
                                m_gFirstUnlockedWindowAttribute = appProp.ID;
                            }
                        }
                        oGridCat.AttributePropItems.Add(appProp);
                    }

                    if ((oAppQuestions != null) && (oAppQuestions.Count > 0))
                    {
                        foreach (Question oQ in oAppQuestions)
                        {
                            oWGQT = new WindowCommonQuestionTag();
                            oWGQT.oType = WindowCommonEnum.GrilleAppQuestion;
                            oWGQT.oQ = oQ;
                            oWGQT.oQG = null;
                            if (oWS != null)
                            {
                                oWGQT.oWL = oWS.Windows;
                            }
                            else
                            {
                                oWGQT.oWL = lSourceWindows;
                            }
                            AddQuestion(oQ, oWGQT, oGridCat);
                        }
                    }
                }

                // Grille Pattern 
                if ((oCommonPatterns != null) && (oCommonPatterns.Count > 0))
                {
                    string sValue;
                    if (oCurrentPattern != null)
                    {
                        sValue = oCurrentPattern.DisplayName;
                    }
                    else
                    {
                        sValue = this.sMixedAnswerLabel;
                    }
                    PropAttributeItem appProp;
                    if (lSourceNotNull)
                    {
                        appProp = new PropAttributeItem(lSourceWindows[0].GrilleQuestionGroup.GrillePatternQuestion.DisplayName, sValue);

                        // Bug #43: Set up Information Link settings
                        if (lSourceWindows[0].GrilleQuestionGroup.GrillePatternQuestion.InfoLinkDefined() && lSourceWindows[0].GrilleQuestionGroup.GrillePatternQuestion.InfoLinkIconDefined())
                        {
                            appProp.InfoLinkURL = lSourceWindows[0].GrilleQuestionGroup.GrillePatternQuestion.InfoLinkURL;
                            appProp.InfoLinkIcon = oWG.DataAccess.ConfiguratorImagesPath + "\\" + lSourceWindows[0].GrilleQuestionGroup.GrillePatternQuestion.InfoLinkIconURL;
                        }
                    }
                    else
                    {
                        appProp = new PropAttributeItem("Grille Pattern", sValue);
                    }
                    appProp.Type = PropAttributeType.DropList;

                    // Get stop type for grille question (data does not exist in physical question)
                    CommonLibrary.StopTypeEnum stopType = CommonLibrary.StopTypeEnum.None;
                    if (lSourceNotNull)
                    {
                        for (int i = 0; i < lSourceWindows.Count; ++i)
                        {
                            stopType = CommonFunctions.GetStricterStopType(stopType, lSourceWindows[i].GrilleQuestionGroup.GrillePatternQuestion.StopType);
                        }                        
                    }

                    appProp.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(stopType, this.oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && appProp.Locked);
                    foreach (AGrillePattern oPattern in oCommonPatterns)
                    {
                        appProp.Values.Add(oPattern.DisplayName);
                        appProp.ID = oPattern.ID;
                    }
                    WindowCommonQuestionTag oWGQT = null;
                    oWGQT = new WindowCommonQuestionTag();
                    oWGQT.oType = WindowCommonEnum.GrillePattern;
                    oWGQT.oQ = null;
                    oWGQT.oQG = null;
                    oWGQT.oD = null;
                    oWGQT.SelectedGrillePattern = oCurrentPattern;
                    oWGQT.CommonGrillePatterns = oCommonPatterns;
                    if (oWS != null)
                    {
                        oWGQT.oWL = oWS.Windows;
                    }
                    else
                    {
                        oWGQT.oWL = lSourceWindows;
                    }
                    appProp.Tag = oWGQT;
                    if (lSourceWindows == null || (lSourceNotNull && lSourceWindows[0].GrilleQuestionGroup.GrillePatternQuestion.Visible))
                    {
                        if (m_gFirstUnlockedWindowAttribute == Guid.Empty)
                        {
                            if (!appProp.Locked)
                            {
                                m_gFirstUnlockedWindowAttribute = appProp.ID;
                            }
                        }
                        oGridCat.AttributePropItems.Add(appProp);
                    }

                    if ((oPatternQuestions != null) && (oPatternQuestions.Count > 0))
                    {
                        foreach (Question oQ in oPatternQuestions)
                        {
                            oWGQT = new WindowCommonQuestionTag();
                            oWGQT.oType = WindowCommonEnum.GrillePatternQuestion;
                            oWGQT.oQ = oQ;
                            oWGQT.oQG = null;
                            if (oWS != null)
                            {
                                oWGQT.oWL = oWS.Windows;
                            }
                            else
                            {
                                oWGQT.oWL = lSourceWindows;
                            }
                            AddQuestion(oQ, oWGQT, oGridCat);
                        }
                    }
                }
                // Connection points are offered only when a window set is being edited;
                // OnButtonClick opens the selection dialog for this item.
                if (oWS != null && this.oWG.GrilleEngine != null && oWG.GrilleEngine.HasConnectionPointsWindowSet(oWS))
                {
                    PropAttributeItem oConnectionPointsProp;
                    oConnectionPointsProp = new PropAttributeItem("Connection Points", "");
                    oConnectionPointsProp.Type = PropAttributeType.CustomA;
                    WindowCommonQuestionTag oCPQT = null;
                    oCPQT = new WindowCommonQuestionTag();
                    oCPQT.oType = WindowCommonEnum.GrilleConnectionPoints;
                    oCPQT.oQ = null;
                    oCPQT.oQG = null;
                    oCPQT.oD = null;
                    oCPQT.oWL = oWS.Windows;
                    oConnectionPointsProp.Tag = oCPQT;

                    if (m_gFirstUnlockedWindowAttribute == Guid.Empty)
                    {
                        if (!oConnectionPointsProp.Locked)
                        {
                            m_gFirstUnlockedWindowAttribute = oConnectionPointsProp.ID;
                        }
                    }

                    oGridCat.AttributePropItems.Add(oConnectionPointsProp);

                }

                if (lSourceWindows == null || (lSourceNotNull && lSourceWindows[0].GrilleQuestionGroup.Visible))
                {
                    propControl1.AddCategory(oGridCat);
                }

            }

        }

        /// <summary>
        /// Adds a Yes/No 'Apply a change to all windowsets' item when a window set is being edited
        /// and the group has more than one. Its value shows the shared static flag, and
        /// OnPropChanged copies the business logic's result back into it. The item gets a new GUID
        /// on every rebuild.
        /// </summary>
        private void AddGlobalCommon()
        {
            if (m_oWS != null && oWG.WindowSets.Count > 1)
            {
                string sValue = m_fApplyToAll ? "Yes" : "No";

                Guid gCatID = propControl1.AddCategory("Global Common");
                PropAttributeItem oATI = new PropAttributeItem("Apply a change to all windowsets", sValue);
                oATI.Type = PropAttributeType.DropList;
                oATI.Locked = false;
                oATI.ID = System.Guid.NewGuid();
                oATI.Values.Add("No");
                oATI.Values.Add("Yes");
                WindowCommonQuestionTag oWGQT = new WindowCommonQuestionTag();
                oWGQT.oType = WindowCommonEnum.ApplyToAll;
                oWGQT.oQ = null;
                oWGQT.oD = null;
                oWGQT.oQG = null;
                oWGQT.oWL = m_oWS.Windows;
                oATI.Tag = oWGQT;

                if (m_gFirstUnlockedWindowAttribute == Guid.Empty)
                {
                    if (!oATI.Locked)
                    {
                        m_gFirstUnlockedWindowAttribute = oATI.ID;
                    }
                }

                propControl1.AddCategoryAttribute(gCatID, ref oATI);
            }
        }

        /// <summary>
        /// Adds the apply-image category when any selected window or descendant shows the
        /// apply-image question: an apply button, a remove button (CustomA items whose tags
        /// OnButtonClick handles) and a locked path item. The path is that of the first such
        /// window, or the mixed-answer text once another differs: with paths 'a', 'a', 'b' it turns
        /// mixed at the third window.
        /// </summary>
        private void AddApplyImage(WindowList SourceWindows, WindowList TargetWindows)
        {
            WindowList oSelectedWindows = GetFlatWindowList(SourceWindows);
            // see if any apply image fields are visible
            bool applyImageQuestionVisible = false;
            foreach (AWindow window in oSelectedWindows)
            {
                if (window.ApplyImageQuestionVisible)
                {
                    applyImageQuestionVisible = true;
                    break;
                }
            }
            if (applyImageQuestionVisible == true)
            {
                bool foundApplyImage = false;
                string oAppliedImage = String.Empty;
                for (Int32 i = 0; i < oSelectedWindows.Count; ++i)
                {
                    if (oSelectedWindows[i].ApplyImageQuestionVisible == false)
                    {
                        continue;
                    }
                    if (foundApplyImage == false)
                    {
                        oAppliedImage = oSelectedWindows[i].AppliedImagePath;
                        foundApplyImage = true;
                    }
                    else if (oSelectedWindows[i].AppliedImagePath != oAppliedImage)
                    {
                        oAppliedImage = this.sMixedAnswerLabel;
                        break;
                    }
                }
                PropCategoryItem oApplyImageCategory = new PropCategoryItem(APPLY_IMAGE_CATEGORY_LABEL);
                String sValue;
                PropAttributeItem oApplyImageProp = null;
                WindowCommonQuestionTag oWGQT = null;
                oApplyImageCategory.Visible = ShowQuestions;
                // Apply image
                sValue = "";
                oApplyImageProp = new PropAttributeItem(APPLY_IMAGE_LABEL, sValue);
                oApplyImageProp.Type = PropAttributeType.CustomA;
                oWGQT = new WindowCommonQuestionTag();
                oWGQT.oType = WindowCommonEnum.ApplyImage;
                // The buttons act on the tag's window list, which is the wider target list when
                // apply-to-all is on.
                oWGQT.oWL = TargetWindows;
                oApplyImageProp.Tag = oWGQT;
                if (m_gFirstUnlockedWindowAttribute == Guid.Empty)
                {
                    if (!oApplyImageProp.Locked)
                    {
                        m_gFirstUnlockedWindowAttribute = oApplyImageProp.ID;
                    }
                }
                oApplyImageCategory.AttributePropItems.Add(oApplyImageProp);
                // Reset apply image
                sValue = "";
                oApplyImageProp = new PropAttributeItem(APPLY_IMAGE_RESET_LABEL, sValue);
                oApplyImageProp.Type = PropAttributeType.CustomA;
                oWGQT = new WindowCommonQuestionTag();
                oWGQT.oType = WindowCommonEnum.ResetAppliedImage;
                oWGQT.oWL = TargetWindows;
                oApplyImageProp.Tag = oWGQT;
                if (m_gFirstUnlockedWindowAttribute == Guid.Empty)
                {
                    if (!oApplyImageProp.Locked)
                    {
                        m_gFirstUnlockedWindowAttribute = oApplyImageProp.ID;
                    }
                }
                oApplyImageCategory.AttributePropItems.Add(oApplyImageProp);
                // Apply image path
                sValue = oAppliedImage;
                oApplyImageProp = new PropAttributeItem(APPLY_IMAGE_PATH_LABEL, sValue);
                oApplyImageProp.Type = PropAttributeType.Unspecified;
                oApplyImageProp.Locked = true;
                if (m_gFirstUnlockedWindowAttribute == Guid.Empty)
                {
                    if (!oApplyImageProp.Locked)
                    {
                        m_gFirstUnlockedWindowAttribute = oApplyImageProp.ID;
                    }
                }
                oApplyImageCategory.AttributePropItems.Add(oApplyImageProp);
                propControl1.AddCategory(oApplyImageCategory);
            }
        }

        /// <summary>
        /// Adds a common dimension item unless the windows disagree. If all units of its window set
        /// are required but not all selected, the label gets ' (SELECT ALL UNITS)' and the item is
        /// locked. isWindowSetDimension must match the tag's type for the alternate-value casts.
        /// The ID is a CacheWSID GUID for window set dimensions, and otherwise the dimension ID on
        /// its first use in this rebuild.
        /// </summary>
        private void AddDimension(Dimension oD, Object oTag, PropCategoryItem oPCI, bool isWindowSetDimension)
        {
            string sValue = null;
            PropAttributeType ePAT = PropAttributeType.Unspecified;
            ArrayList lValues = new ArrayList();
            bool mixedAnswers = false;
            sValue = PropControlHelper.GetDimensionAnswerString(oD, this.sMixedAnswerLabel, true, lValues, ref ePAT, ref mixedAnswers, this.m_oNumericDisplayParameters);

            if (!mixedAnswers)
            {
                string sDisplayName = oD.DisplayName;
                bool needsAllUnits = false;
                if ((oD.RequireAllUnitsInWindowSetSelected) && (!BusinessLogicQandA.AllUnitsSelected(oWG, m_alWindows, oD)))
                {
                    needsAllUnits = true;
                    sDisplayName += sAllUnitsRequired;
                }

                PropAttributeItem cmP = new PropAttributeItem(sDisplayName, sValue);
                cmP.Locked = oD.Locked || needsAllUnits;
                cmP.Tag = oTag;
                cmP.Type = ePAT;
                cmP.Values = lValues;
                
                if (oD.InfoLinkDefined() && oD.InfoLinkIconDefined())
                {
                    cmP.InfoLinkURL = oD.InfoLinkURL;
                    cmP.InfoLinkIcon = this.oWG.DataAccess.ConfiguratorImagesPath + "\\" + oD.InfoLinkIconURL;
                }

                if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                {
                    List<PropAttributeItem> lAlts = new List<PropAttributeItem>();
                    if (isWindowSetDimension == false)
                    {
                        WindowCommonQuestionTag oWGQT = (WindowCommonQuestionTag)oTag;
                        cmP.AlternateAttributeValue = oWG.LibraryObject.GetWindowCommonDimensionAttributeValue(cmP.Attribute, oWGQT.oWL, oD);
                        foreach (AdditionalAttribute a in oWG.LibraryObject.GetWindowCommonDimensionAdditionalAttributes(oWGQT.oWL, oD))
                            {
                                lAlts.Add(new PropAttributeItem(a.Name, a.Value));
                            }                        
                    }
                    else if (isWindowSetDimension == true)
                    {
                        WindowSetQuestionTag oWSQT = (WindowSetQuestionTag)oTag;
                        cmP.AlternateAttributeValue = oWG.LibraryObject.GetWindowsetDimensionAttributeValue(cmP.Attribute, oWSQT.oWS, oD);
                        foreach (AdditionalAttribute a in oWG.LibraryObject.GetWindowsetDimensionAdditionalAttributes(oWSQT.oWS, oD))
                        {
                            lAlts.Add(new PropAttributeItem(a.Name, a.Value));
                        }                        
                    }
                    cmP.AlternateAttributes = lAlts.ToArray();
                }

                if (isWindowSetDimension == true)
                {
                    WindowSetQuestionTag oWSQT = (WindowSetQuestionTag)oTag;
                    cmP.ID = CacheWSID(oWSQT.oWS.ID, oD.DimensionID);
                }
                else
                {
                    if (this.m_lUsedDimensionIDs.ContainsKey(oD.DimensionID) == false)
                    {
                        cmP.ID = oD.DimensionID;
                        this.m_lUsedDimensionIDs.Add(oD.DimensionID, null);
                    }
                }

                cmP.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(oD.StopType, this.oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && cmP.Locked);
                
                oPCI.AttributePropItems.Add(cmP);

                // With several sets, no resizing of stacked units and no custom mulling in the
                // first set, centerline dimensions are locked. With an edited set, the lock
                // applies unless that set is center stacked; without one, it always applies.
                if (this.oWG.WindowSets.Count > 1 && (AppConfig.AllowResizingOfStackedUnits == false) &&
                    this.oWG.WindowSets[0] != null && (this.oWG.WindowSets[0].CustomMulling == false))
                {

                    if (((oD.MeasurementKind == MeasurementTypes.EntryDim_to_CL)
                         || (oD.MeasurementKind == MeasurementTypes.RODim_to_CL)))
                    {
                        if (ixWS > -1)
                        {
                            if (this.oWG.WindowSets[ixWS].CenterStacked == false)
                            {
                                cmP.Locked = true;
                            }
                        }
                        else
                        {
                            cmP.Locked = true;
                        }
                    }
                }
                // Any unlocked item qualifies here, answered or not.
                if (m_gFirstUnlockedWindowAttribute == Guid.Empty)
                {
                    if (!cmP.Locked)
                    {
                        m_gFirstUnlockedWindowAttribute = cmP.ID;
                    }
                }
            }
        }

        /// <summary>
        /// Two-level lookup that creates and stores a new GUID the first time a window set and
        /// dimension pair is seen, so later rebuilds reuse it.
        /// </summary>
        private Guid CacheWSID(Guid windowsetID, Guid dimensionID)
        {
            Dictionary<Guid, Guid> oDicDim = null;
            if (!m_oWindowSetDimensionCache.TryGetValue(windowsetID, out oDicDim))
            {
                oDicDim = new Dictionary<Guid, Guid>();
                m_oWindowSetDimensionCache.Add(windowsetID, oDicDim);
            }

            Guid gDim;
            if (!oDicDim.TryGetValue(dimensionID, out gDim))
            {
                gDim = Guid.NewGuid();
                oDicDim.Add(dimensionID, gDim);
            }

            return gDim;
        }

        /// <summary>
        /// Adds a common question item unless the windows disagree on its answer. It follows the
        /// same all-units rule, alternate-value lookup by the tag's window list and first-use ID
        /// rule as common dimensions, using m_lUsedQuestionIDs. Grille app and pattern questions
        /// also come through here, with a null question group in the tag.
        /// </summary>
        private void AddQuestion(Question oQ, WindowCommonQuestionTag oWCQT, PropCategoryItem oPCI)
        {
            string sValue = null;
            PropAttributeType ePAT = PropAttributeType.Unspecified;
            ArrayList lValues = new ArrayList();
            bool mixedAnswers = false;
            sValue = PropControlHelper.GetQuestionAnswerString(oQ, this.sMixedAnswerLabel, true, lValues, ref ePAT, ref mixedAnswers, this.m_oNumericDisplayParameters);

            if (!mixedAnswers)
            {
                string sDisplayName = oQ.DisplayName;
                bool needsAllUnits = false;
                if ((oQ.RequireAllUnitsInWindowSetSelected) && (!BusinessLogicQandA.AllUnitsSelected(oWG, m_alWindows, oQ, oWCQT.oQG, false)))
                {
                    needsAllUnits = true;
                    sDisplayName += sAllUnitsRequired;
                }

                PropAttributeItem cmP = new PropAttributeItem(sDisplayName, sValue);
                cmP.Tag = oWCQT;
                cmP.Type = ePAT;
                cmP.Locked = oQ.Locked || needsAllUnits;
                cmP.Values = lValues;

                // Bug #43: Set up Information Link settings
                if (oQ.InfoLinkDefined() && oQ.InfoLinkIconDefined())
                {
                    cmP.InfoLinkURL = oQ.InfoLinkURL;
                    cmP.InfoLinkIcon = this.oWG.DataAccess.ConfiguratorImagesPath + "\\" + oQ.InfoLinkIconURL;
                }
                if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                {
                    cmP.AlternateAttributeValue = oWG.LibraryObject.GetWindowCommonQuestionAttributeValue(cmP.Attribute, oWCQT.oWL, oQ);
                }
                if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                {
                    List<PropAttributeItem> lAlts = new List<PropAttributeItem>();
                    foreach (AdditionalAttribute a in oWG.LibraryObject.GetWindowCommonQuestionAdditionalAttributes(oWCQT.oWL, oQ))
                    {
                        lAlts.Add(new PropAttributeItem(a.Name, a.Value));
                    }
                    cmP.AlternateAttributes = lAlts.ToArray();
                }
                if (this.m_lUsedQuestionIDs.ContainsKey(oQ.QuestionID) == false)
                {
                    cmP.ID = oQ.QuestionID;
                    this.m_lUsedQuestionIDs.Add(oQ.QuestionID, null);
                }

                cmP.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(oQ.StopType, this.oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && cmP.Locked);

                if (m_gFirstUnlockedWindowAttribute == Guid.Empty)
                {
                    if (!cmP.Locked)
                    {
                        m_gFirstUnlockedWindowAttribute = cmP.ID;
                    }
                }                
                
                oPCI.AttributePropItems.Add(cmP);
            }
        }
        
        
        /// <summary>
        /// Sets m_bDisposing before unhooking the grid handlers so that late change events are
        /// ignored, then disposes the designer components.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                m_bDisposing = true;
                propControl1.PropertyChanged -= OnPropChanged;
                propControl1.ButtonClick -= OnButtonClick;
                propControl1.HelpButton -= OnHelpClick;
                propControl1.ProcessTab -= propControl1_ProcessTab;
                propControl1.NoNextAutoAdvanceControl -= propControl1_NoNextAutoAdvanceControl;
                propControl1.FoundNextAutoAdvanceControl -= propControl1_FoundNextAutoAdvanceControl;
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary> 
        ///	Required method for Designer support - do not modify 
        ///	the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WindowQuestionCommonControlB));
            this.propControl1 = new DorroTo.PropControl.PropControl();
            this.SuspendLayout();
            // 
            // propControl1
            // 
            this.propControl1.AutoAdvanceToAnyProperty = false;
            this.propControl1.BackColor = System.Drawing.SystemColors.ControlLightLight;
            resources.ApplyResources(this.propControl1, "propControl1");
            this.propControl1.EnableAutoAdvance = true;
            this.propControl1.GoToNextControlOnEnter = true;
            this.propControl1.HelpDisabled = false;
            this.propControl1.HideSelection = true;
            this.propControl1.Name = "propControl1";
            this.propControl1.SelectedID = System.Guid.Empty;
            this.propControl1.PropAttributeInfoLinkClicked += new DorroTo.PropControl.PropControl.OnPropControlClicked(this.propControl1_PropInfoLinkClicked);
            this.propControl1.PropCategoryInfoLinkClicked += new DorroTo.PropControl.PropControl.OnPropControlClicked(this.propControl1_PropInfoLinkClicked);
            // 
            // WindowQuestionCommonControlB
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.propControl1);
            this.Name = "WindowQuestionCommonControlB";
            this.ResumeLayout(false);

        }
        #endregion


        #region PropControl Event Handlers
        /// <summary>
        /// Opens the help dialog for the clicked question when it has help; items whose tag holds
        /// no question return early. If the dialog changed the current answer, the answer with the
        /// same display name is found in the question's answer list and its index is selected in
        /// the grid's active combo box. Any exception, including a tag of another type, ends in an
        /// error message box.
        /// </summary>
        private void OnHelpClick(object o, PropChangeEventArgs e)
        {
            try
            {
                if (e != null)
                {
                    Question oQuestion = ((WindowCommonQuestionTag)e.Attribute.Tag).oQ;
                    if (oQuestion == null)
                    {
                        return;
                    }

                    if (oQuestion.HasHelp)
                    {
                        Answer oAnswer = oQuestion.CurrentAnswer;
                        AnswerList oAnswerList = oQuestion.Answers;
                        WindowQuestionHelp oWQuestionHelp = new WindowQuestionHelp();

                        oWQuestionHelp.Initialize(oQuestion, oAnswerList, this.m_AppIcon,
                                                  this.AppConfig.LogoName, this.AppConfig.BannerName);
                        oWQuestionHelp.ShowDialog(this);

                        // The answer captured before the dialog is compared by ID to detect a
                        // change made inside it.
                        if (oAnswer.ID != oQuestion.CurrentAnswer.ID)
                        {
                            for (int i = 0; i < oAnswerList.Count; i++)
                            {
                                if (oAnswerList[i].DisplayName == oQuestion.CurrentAnswer.DisplayName)
                                {
                                    this.propControl1.ActiveComboBox.SelectedIndex = i;
                                    break;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(
                    DECResources.Strings.ThereWasAnErrorLaunchingTheF1HelpFunctionalityItCouldBeThatTheFunctionalityIsNotSetUpCorrectlyPleaseContactYourSystemAdministrator +
                    ex.Message, DECResources.Strings.F1Help, MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }
        }

        /// <summary>
        /// Handles the three button kinds by the tag's type; any other type is ignored.
        /// </summary>
        private void OnButtonClick(object o, PropChangeEventArgs e)
        {
            WindowCommonQuestionTag oWGQT = (WindowCommonQuestionTag)e.Attribute.Tag;

            switch (oWGQT.oType)
            {
                // Shows the connection point dialog repeatedly, collecting one chosen point per
                // confirmed pass into List1 from the available points in List2. The loop ends when
                // Finish is pressed or every point has been chosen, so three available points end
                // it after the third pick. Cancel on any pass discards all picks and returns
                // without changes.
                case WindowCommonEnum.GrilleConnectionPoints:
                    {
                        WeltaRia.PointList List1 = new WeltaRia.PointList();
                        WeltaRia.PointList List2 = new WeltaRia.PointList();
                        // Uses ixWS; this button is only built when a window set is being edited.
                        WeltaRia.AWindowset oWS = oWG.WindowSets[ixWS];
                        this.oWG.GrilleEngine.SetupSteps();
                        List2 = oWG.GrilleEngine.GetConnectionPointsWindowSet(oWS);
                        bool fShowMe = true;
                        do
                        {
                            WeltaRia.UI.GrilleConnectionPoints GrilleConnForm = new WeltaRia.UI.GrilleConnectionPoints((WeltaRia.AWindow)null, oWS, List2, List1, this.AppConfig, false);
                            GrilleConnForm.Description = "Please select a connection point";
                            // With nothing chosen yet, Finish is disabled and -1 is passed as the
                            // count, so at least one point must be picked before finishing.
                            if (List1.Count == 0)
                            {
                                GrilleConnForm.CurrentSelectedCount = -1;
                                GrilleConnForm.FinishEnable = false;
                            }
                            else
                            {
                                GrilleConnForm.CurrentSelectedCount = List1.Count;
                            }
                            GrilleConnForm.ShowDialog(this);
                            // Any result other than Cancel counts as a confirmed pass, even when
                            // no point was selected.
                            if (GrilleConnForm.DialogResult != DialogResult.Cancel)
                            {
                                if (GrilleConnForm.SelectedPoint != null)
                                {
                                    List1.Add(GrilleConnForm.SelectedPoint);
                                }
                                if (GrilleConnForm.PressedFinish ||
                                    (List1.Count == List2.Count))
                                {
                                    fShowMe = false;
                                }
                            }
                            else
                            {
                                List1.Clear();
                                GrilleConnForm.Dispose();
                                return;
                            }
                            GrilleConnForm.Dispose();
                        }
                        while (fShowMe);

                        // The picks are applied to the whole window set, and the host is told
                        // through PropertyChanged(false).
                        if (List1.Count > 0)
                        {
                            oWG.GrilleEngine.ApplyConnectionPointsToWindowSet(oWS, List1);
                            if (this.PropertyChanged != null)
                            {
                                this.PropertyChanged(false);
                            }
                        }
                    }
                    break;

                // The chosen file goes to every window in the flattened tag list, nested subunits
                // included, that shows the apply-image question.
                case WindowCommonEnum.ApplyImage:
                    {
                        OpenFileDialog oDlgImages = new OpenFileDialog();
                        oDlgImages.RestoreDirectory = true;
                        oDlgImages.Filter = APPLIED_IMAGE_FILTER;
                        if (oDlgImages.ShowDialog() == DialogResult.OK)
                        {
                            WindowList oSelectedWindows = GetFlatWindowList(oWGQT.oWL);
                            WindowList oApplyWindows = new WindowList();
                            foreach (AWindow window in oSelectedWindows)
                            {
                                if (window.ApplyImageQuestionVisible)
                                {
                                    oApplyWindows.Add(window);
                                }
                            }
                            foreach (AWindow window in oApplyWindows)
                            {
                                window.SetAppliedImage(oDlgImages.FileName);
                            }
                            PropertyChanged(false);
                        }
                    }
                    break;

                // After a Yes confirmation, the applied image is removed from every such window.
                case WindowCommonEnum.ResetAppliedImage:
                    {
                        ZALDETIAMessageBox oMessageBox = new ZALDETIAMessageBox("Are you sure you want to remove the image from the selected panel(s)?", "Remove Image Confirmation", MessageBoxButtons.YesNo);
                        if (oMessageBox.ShowDialog() == DialogResult.Yes)
                        {
                            WindowList oSelectedWindows = GetFlatWindowList(oWGQT.oWL);
                            WindowList oResetWindows = new WindowList();
                            foreach (AWindow window in oSelectedWindows)
                            {
                                if (window.ApplyImageQuestionVisible)
                                {
                                    oResetWindows.Add(window);
                                }
                            }
                            foreach (AWindow window in oResetWindows)
                            {
                                window.ResetAppliedImage();
                            }
                            PropertyChanged(false);
                        }
                    }
                    break;

            }
        }

        /// <summary>
        /// Applies an edit according to the item's tag type: common items go through
        /// CommonPropChanged, window set items through WindowsetPropChanged, window group items
        /// through WindowGroupPropChanged, and wrapping items through the wrapping logic. A wait
        /// cursor is shown, and finally blocks around the common, window set and window group calls
        /// restore the previous one.
        /// </summary>
        private void OnPropChanged(object o, PropChangeEventArgs e)
        {
            if (m_bDisposing == false)
            {
                PropAttributeItem p = e.Attribute;

                AWindowset SelectedWS = null;

                // TIME
                DateTime dtTimeStarted;
                DateTime dtTimeEnded;

                TimedInfoOperation eOperation = TimedInfoOperation.NoOperation;
                bool bTriggeredChange = false;
                System.Windows.Forms.Cursor oCursor;

                oCursor = System.Windows.Forms.Cursor.Current;

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                dtTimeStarted = DateTime.Now;

                if (p.Tag is WindowCommonQuestionTag)
                {
                    #region Window Common Question(WCQ Tag)
                    WindowCommonQuestionTag oWGQT = (WindowCommonQuestionTag)p.Tag;

                    // SelectedWS is null at this point; the edited set is identified by ixWS, and
                    // the apply-to-all flag, the selected IDs and the tag's window list are passed
                    // along.
                    CommonPropChangedParams oCPCP =
                        new CommonPropChangedParams(oWGQT.oQG,
                                                    oWGQT.oQ,
                                                    oWGQT.oD,
                                                    oWGQT.oType,
                                                    SelectedWS,
                                                    this.oWG,
                                                    this.ixWS,
                                                    m_fApplyToAll,
                                                    PropControlHelper.GetPropChangedAnswer(e),
                                                    m_alWindows,
                                                    oWGQT.oWL,
                                                    oWGQT.CommonGrilleApps,
                                                    oWGQT.CommonGrillePatterns);
                    try
                    {
                        bool bGrillesOut = false;
                        BusinessLogicQandA.CommonPropChanged(oCPCP, this.m_oNumericDisplayParameters, ref bGrillesOut, AnsweredBy.System);
                        // Only the Global Common item feeds back into the shared apply-to-all
                        // flag.
                        if (oWGQT.oType == WindowCommonEnum.ApplyToAll)
                        {
                            m_fApplyToAll = oCPCP.ApplyToAll;
                        }
                    }
                    finally
                    {
                        System.Windows.Forms.Cursor.Current = oCursor;
                    }
                    // Set before PropertyChanged is raised, so a selection event that follows the
                    // host's rebuild is not forwarded.
                    m_bIgnoreSelection = true;
                    if (PropertyChanged != null)
                    {
                        PropertyChanged(oCPCP.ResetGrilleTruncation);
                    }

                    eOperation = oCPCP.Operation; // TIME Operation
                    bTriggeredChange = oCPCP.TriggerChange; // TIME TriggeredChange
                    #endregion
                }
                else if (p.Tag is WindowSetQuestionTag)
                {
                    #region Window Set Question(WSQ Tag)
                    WindowSetQuestionTag oWSQT = (WindowSetQuestionTag)p.Tag;

                    DimensionList SourceDims = new DimensionList();
                    // For an editable tip-to-tip item, every editable tip-to-tip dimension in the
                    // same category is collected and passed as SourceDims.
                    if (oWSQT.eType == WindowSetQuestionEnum.TipToTipDimension)
                    {
                        PropCategoryItem cat = propControl1.FindParentCategory(p);
                        if (cat != null)
                        {
                            foreach (PropAttributeItem item in cat.AttributePropItems)
                            {
                                WindowSetQuestionTag tagInfo = (WindowSetQuestionTag)item.Tag;
                                if (tagInfo != null && tagInfo.eType == WindowSetQuestionEnum.TipToTipDimension)
                                {
                                    SourceDims.Add(tagInfo.oD);
                                }
                            }
                        }
                    }

                    WindowsetPropChangedParams oWPCP =
                        new WindowsetPropChangedParams(
                            oWSQT.oD,
                            PropControlHelper.GetPropChangedAnswer(e),
                            oWSQT.eType,
                            oWSQT.oWS,
                            this.oWG,
                            BusinessLogicQandA.ShowDrawingCoords(this.oWG),
                            SourceDims);

                    try
                    {
                        BusinessLogicQandA.WindowsetPropChanged(oWPCP, this.m_oNumericDisplayParameters, AnsweredBy.System);

                        if (oWPCP.MajorChanged) // Bug #896 - drawing coordinate changes for ws are add/edit but do not require a refresh
                        {
                            if (this.PropertyChanged != null)
                            {
                                this.PropertyChanged(true);
                            }
                            // Returning here skips the timing record below, while the finally
                            // block still restores the cursor.
                            return;
                        }

                        // A triggered change refreshes the set's windows, applies center stacking
                        // again when the set is center stacked, and asks the host to refresh with
                        // grille truncation reset.
                        if (oWPCP.TriggerChange)
                        {
                            oWSQT.oWS.FillWindowsWrap();

                            if (oWSQT.oWS.CenterStacked)
                            {
                                Applicator oAppy = new Applicator(this.oWG);
                                oAppy.ApplyCenterStack(oWSQT.oWS, true);
                            }

                            if (this.PropertyChanged != null)
                            {
                                this.PropertyChanged(true);
                            }
                        }
                    }
                    finally
                    {
                        System.Windows.Forms.Cursor.Current = oCursor;
                    }

                    eOperation = oWPCP.Operation; // TIME Operation
                    bTriggeredChange = oWPCP.TriggerChange; // TIME TriggeredChange
                    #endregion

                }
                else if (p.Tag is WindowGroupQuestionTag)
                {
                    #region Window Group Question(WCQT Tag)
                    WindowGroupQuestionTag oWGQT = (WindowGroupQuestionTag)p.Tag;

                    // Every item in the parent category is read as a window group tag, and the
                    // editable tip-to-tip dimensions among them become SourceDims, whatever kind
                    // of item was edited.
                    DimensionList SourceDims = new DimensionList();
                    PropCategoryItem cat = propControl1.FindParentCategory(p);
                    if (cat != null)
                    {
                        foreach (PropAttributeItem item in cat.AttributePropItems)
                        {
                            WindowGroupQuestionTag tagInfo = (WindowGroupQuestionTag)item.Tag;
                            if (tagInfo.eType == WindowGroupQuestionEnum.TipToTipDimension)
                            {
                                SourceDims.Add(tagInfo.oD);
                            }
                        }
                    }

                    WindowGroupPropChangedParams oWPCP = new WindowGroupPropChangedParams(oWGQT.oD, PropControlHelper.GetPropChangedAnswer(e), oWGQT.eType, this.oWG, SourceDims);
                                   
                    try
                    {
                        BusinessLogicQandA.WindowGroupPropChanged(oWPCP, this.m_oNumericDisplayParameters, AnsweredBy.System);
                    }
                    finally
                    {
                        System.Windows.Forms.Cursor.Current = oCursor;
                    }

                    // The host is asked to refresh only when the change was triggered.
                    if (oWPCP.TriggerChange && this.PropertyChanged != null)
                    {
                        this.PropertyChanged(false);
                    }

                    eOperation = oWPCP.Operation; // TIME Operation
                    bTriggeredChange = oWPCP.TriggerChange; // TIME TriggeredChange
                    #endregion Window Group Question(WCQT Tag)
                }
                else if (p.Tag is WrapQuestionTag)
                {
                    #region WrapQuestionTag
                    WrapQuestionTag oWQT = (WrapQuestionTag)p.Tag;
                    // Update the collapsed categories for the mull groups
                    if (oWG != null)
                    {
                        // Copies each wrapping category's expanded state, found by question group
                        // name, back into the mull group's question groups before the answer is
                        // applied.
                        foreach (QuestionGroup qGroup in oWG.mullWindowGroups[oWQT.gMullWindowGroupID].WrappingDLL.QuestionGroups)
                        {
                            PropCategoryItem oPCI = propControl1.FindCategory(qGroup.Name);
                            if (oPCI != null)
                            {
                                if (oPCI.Expanded)
                                {
                                    qGroup.CurrentState = ExpandedState.Expanded;
                                }
                                else
                                {
                                    qGroup.CurrentState = ExpandedState.Collapsed;
                                }
                            }
                        }
                    }
                    // A line-item comment goes to SetLineItemComment; when it changes, the grid's
                    // answer is replaced by the display string the wrapping logic returns.
                    if (oWQT.IsRoomComment)
                    {
                        String DisplayString;
                        bTriggeredChange = m_oBusinessLogicWrapping.SetLineItemComment(this.oWG, this.GetMullGroupIndex(oWG.mullWindowGroups, oWQT.gMullWindowGroupID), e.Answer.ToString(), out DisplayString);
                        if (bTriggeredChange)
                        {
                            e.Answer = DisplayString;
                        }
                    }
                    else
                    {
                        // Free text and free numeric answers are sent as strings with the display
                        // conversion settings. List answers send the chosen answer's ID, and
                        // nothing is sent when no list answer is chosen. PropertyChanged(false) is
                        // raised in every case.
                        if (oWQT.oQ.QuestionType == QuestionTypes.FreeNumeric || oWQT.oQ.QuestionType == QuestionTypes.FreeText)
                        {
                            bTriggeredChange = m_oBusinessLogicWrapping.SetAnswer(this.oWG, this.GetMullGroupIndex(oWG.mullWindowGroups, oWQT.gMullWindowGroupID), oWQT.oQ, e.Answer.ToString(), this.m_oNumericDisplayParameters.ConvertMeasurementValues, this.m_oNumericDisplayParameters.BackendMeasurementType, this.m_oNumericDisplayParameters.DisplayMeasurementType, AnsweredBy.System);
                        }
                        else if (oWQT.oQ.QuestionType == QuestionTypes.MultiChoiceNumeric || oWQT.oQ.QuestionType == QuestionTypes.MultiChoiceText)
                        {
                            PropListAnswer PLA = e.ListAnswer;
                            if (PLA != null)
                            {
                                bTriggeredChange = m_oBusinessLogicWrapping.SetAnswer(this.oWG, this.GetMullGroupIndex(oWG.mullWindowGroups, oWQT.gMullWindowGroupID), oWQT.oQ, PLA.ID, AnsweredBy.System);
                            }
                        }
                    }
                    if (PropertyChanged != null)
                        PropertyChanged(false);
                    #endregion
                }

                // Take the time stamps that bracket this one event and print them to the logdb
                if (bTriggeredChange)
                {
                    // The elapsed time is recorded only when a change was triggered, the operation
                    // is known, performance recording is on and the static recorder exists.
                    if (eOperation != TimedInfoOperation.NoOperation)
                    {
                        dtTimeEnded = DateTime.Now;

                        if (this.m_oConfigApp != null && this.m_oConfigApp.RecordPerformanceData)
                        {
                            if (ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null)
                            {
                                ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(dtTimeStarted,
                                                                                    dtTimeEnded,
                                                                                    eOperation,
                                                                                    true,
                                                                                    ConfiguratorTypes.WindowSet,
                                                                                    String.Empty,
                                                                                    this.m_oConfigApp.ConfiguratorSessionID,
                                                                                    false,
                                                                                    oWG.DataAccess.CurrentBrandID);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns the position of the mull group with the given ID, or the list count when none
        /// matches: with IDs [a, b, c], b gives 1 and an unknown ID gives 3.
        /// </summary>
        private int GetMullGroupIndex(MullWindowGroupList mullWindowGroupList, Guid ID)
        {
            int i = 0;
            foreach (AMullWindowGroup mull in mullWindowGroupList)
            {
                if (mull.ID == ID)
                    return i;
                i++;
            }
            return i;
        }

        /// <summary>
        /// Info links on items and on categories both arrive here and open the viewer with the
        /// parent form and its icon.
        /// </summary>
        private void propControl1_PropInfoLinkClicked(string InfoLinkURL)
        {
            InfoLinkViewerForm.LaunchInfoLinkViewerForm(InfoLinkURL, this.AppConfig, ParentForm, ParentForm.Icon, this.oWG.DataAccess.ConfiguratorImagesPath, (System.Windows.Window)null);
        }

        #endregion
    }
}
