/*
 * A WinForms user control that shows the current window's questions, dimensions, grilles,
 * standards, applied-image items and wrapping questions in a single property grid (propControl1),
 * together with the items of its windowset and window group, and sends the user's edits back to
 * the business logic. Initialize stores the model objects and the configuration but does not build
 * anything. Update clears the grid and rebuilds every category through AddCategories and its Add*
 * helpers, and each item gets a tag object recording which model object it edits. During a rebuild
 * the helpers record the first unlocked items in two fields, which SelectFirstAutoAdvanceControl
 * reads later. Grid events arrive in OnPropChanged, OnButtonClick and OnHelpClick, which dispatch
 * on the tag type and raise PropertyChanged so the host can rebuild.
 */
#region using
    using System;
    using System.Drawing;
    using System.Collections;
    using System.ComponentModel;
    using System.Windows.Forms;
    using System.Collections.Generic;
    using DorroTo.PropControl;
    using PropControlResources = DorroTo.PropControl.PropControlResources;
    using WeltaRia.UI;
    using WeltaRia.BusinessLogic;
    using ZALDETIA.CommonLibrary.PerformanceData;
    #endregion  //using

namespace WeltaRia.DEC
{
    #region Class WindowQuestionControl
    /// <summary>The windowQuestionControl class.</summary>
    public class WindowQuestionControlB : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Labels for the Apply Image category and its three items, used by AddApplyImage. The
        /// category and the select item share the same text, so a lookup by this label alone cannot
        /// tell them apart.
        /// </summary>
        public const string APPLY_IMAGE_CATEGORY_LABEL = "Apply Image";
        public const string APPLY_IMAGE_LABEL = "Apply Image";
        public const string APPLY_IMAGE_RESET_LABEL = "Remove Applied Image";
        public const string APPLY_IMAGE_PATH_LABEL = "Applied Image Path";
 
        /// <summary>
        /// Re-raised unchanged from propControl1's event of the same name, as
        /// FoundNextAutoAdvanceControl is below, so the host can react when the grid's auto-advance
        /// search ends or finds a target.
        /// </summary>
        public event NoNextAutoAdvanceControlHandler NoNextAutoAdvanceControl;
        public delegate void NoNextAutoAdvanceControlHandler();
        public event FoundNextAutoAdvanceControllHandler FoundNextAutoAdvanceControl;
        public delegate void FoundNextAutoAdvanceControllHandler();
        /// <summary>
        /// Raised after an edit has changed the model. OnPropChanged fills the two flags from the
        /// business-logic parameter object, while the button handlers and the window group branch
        /// raise it with (false, false).
        /// </summary>
        public event OnPropertyChangeHandler PropertyChanged;
        public delegate void OnPropertyChangeHandler(bool WindowDimension, bool ResetGrilleTruncation);
        /// <summary>
        /// Lets the host decide how a Tab inside the grid is handled. propControl1_ProcessTab
        /// returns false when nothing is subscribed.
        /// </summary>
        public event ProcessPropControlTabHandler ProcessPropControlTab;
        public delegate bool ProcessPropControlTabHandler(bool Forward, bool HasNextControl);
        /// <summary>
        /// Re-raised from the grid's selection event with only the event arguments, without the
        /// sender.
        /// </summary>
        public event OnPropertySelectedHandler PropertySelected;
        public delegate void OnPropertySelectedHandler(PropChangeEventArgs e);

        #region Operational Variables

        /// <summary>
        /// Model objects set by Initialize. Every rebuild reads them. oIDA supplies
        /// ConfiguratorImagesPath, which is joined with a backslash to each relative info-link icon
        /// URL.
        /// </summary>
        private AWindowset oWS;
        private AWindow oW;
        private WeltaRia.Data.IDataAccess oIDA;
        private AWindowGroup oWG;
        /// <summary>
        /// Set to true by Initialize and cleared by Update and Refresh. The control never reads it
        /// itself; the host reads it through NeedsRefreshing to decide when to rebuild.
        /// </summary>
        private bool m_bNeedsRefreshing;
        /// <summary>
        /// One-shot flag. Initialize sets it when graphic DEC mode is on and a different window is
        /// passed. The next Update uses it to jump to the first unanswered question and then clears
        /// it.
        /// </summary>
        private bool m_bSelectFirstUnAnsweredQuestion;
        /// <summary>
        /// Suffixes added to item labels by AddQuestion and the window-level AddDimension. The
        /// first marks items locked at the common layer; the second marks items that need every
        /// unit in the windowset selected.
        /// </summary>
        private const string sLockedName = " (CHANGE ON COMMON)";
        private const string sAllUnitsRequired = " (SELECT ALL UNITS)";
        /// <summary>
        /// File filter for the OpenFileDialog in the ApplyImage button case: a description and a
        /// pattern list separated by a pipe.
        /// </summary>
        private const string APPLIED_IMAGE_FILTER = "Images (*.bmp;*.gif;*.ico;*.jpg;*.jpeg;*.png;*.tiff)|*.bmp;*.gif;*.ico;*.jpg;*.jpeg;*.png;*.tiff";
        /// <summary>
        /// Resource text passed as the mixed-answer label to the PropControlHelper formatters and
        /// to GetAppliedImagePath.
        /// </summary>
        private string m_sMixedAnswerLabel = PropControlResources.Strings.AnswersDiffer;
        /// <summary>
        /// Copied from Initialize's bAllowResizeStackedUnits and read only by the window-level
        /// AddDimension. The windowset-level AddDimension reads the AllowResizingOfStackedUnits
        /// config flag instead, so the two can disagree.
        /// </summary>
        private bool m_bAllowResizeStackedUnits;

        #endregion  //Operational Variables

        #region Constructor

        /// <summary>Default constructor.</summary>
        public WindowQuestionControlB()
        {
            // InitializeComponent creates propControl1, so it must run before the event
            // subscriptions below, which would otherwise hit a null field.
            InitializeComponent();

            // These IDs, and m_gKeepGrowID and m_gTipToTipID below, are created once per control
            // instance. The Facing, StartX, Sizing and Measurement Type items therefore keep the
            // same ID on every rebuild, which lets RestoreState and ReselectSelectedControl find
            // them again.
            m_gFacingID = Guid.NewGuid();
            m_gStartXID = Guid.NewGuid();

            // Per-rebuild tables of the dimension and question IDs already given to an item.
            // Update clears them. When a second item has the same model ID, it keeps its default
            // ID rather than sharing one.
            m_lUsedDimensionIDs = new Hashtable();
            m_lUsedQuestionIDs = new Hashtable();

            m_gKeepGrowID = Guid.NewGuid();
            m_gTipToTipID = Guid.NewGuid();

            // Offset-to-ID map used by GetMyDimensionID for the window group tip-to-tip copies. It
            // lives as long as the control.
            alTipToTipDimensionIDs = new Dictionary<int, Guid>();
            // Both sections start out visible. ReDraw and the Add* helpers copy these flags into
            // each category's Visible property.
            ShowDimensions = true;
            ShowQuestions = true;

            // All grid events are wired here. The three pass-through handlers below only re-raise
            // events to the host.
            propControl1.PropertyChanged += new PropControl.OnPropertyChangeHandler(this.OnPropChanged);
            propControl1.PropertySelected += new PropControl.OnPropertyChangeHandler(propControl1_PropertySelected);
            propControl1.ButtonClick += new PropControl.OnPropControlButtonClick(this.OnButtonClick);
            propControl1.HelpButton += new PropControl.OnPropControlButtonClick(this.OnHelpClick);
            propControl1.ProcessTab += new PropControl.ProcessTabHandler(this.propControl1_ProcessTab);
            propControl1.NoNextAutoAdvanceControl += new PropControl.NoNextAutoAdvanceControlHandler(propControl1_NoNextAutoAdvanceControl);
            propControl1.FoundNextAutoAdvanceControl += new PropControl.FoundNextAutoAdvanceControllHandler(propControl1_FoundNextAutoAdvanceControl);
        }

        /// <summary>
        /// With no subscriber, the &amp;&amp; short-circuits and false is returned, leaving the Tab
        /// to the grid's default behaviour.
        /// </summary>
        bool propControl1_ProcessTab(bool Forward, bool HasNextControl)
        {
            return ProcessPropControlTab != null && ProcessPropControlTab(Forward, HasNextControl);
        }

        private void propControl1_NoNextAutoAdvanceControl()
        {
            // Relays the grid's events only when someone is subscribed, so an unsubscribed event
            // never throws.
            if (NoNextAutoAdvanceControl != null)   {NoNextAutoAdvanceControl();}
        }
        private void propControl1_FoundNextAutoAdvanceControl()
        {
            if (FoundNextAutoAdvanceControl != null)   {FoundNextAutoAdvanceControl();}
        }

        private void propControl1_PropertySelected(object o, PropChangeEventArgs e)
        {
            if (PropertySelected != null)   {PropertySelected(e);}
        }

        /// <summary>
        /// Exposes the refresh flag. The control does not check it itself; the host calls Update or
        /// Refresh when it is true.
        /// </summary>
        public bool NeedsRefreshing
        {
            get { return m_bNeedsRefreshing; }
            set { m_bNeedsRefreshing = value; }
        }
        #endregion    //Constructor

        #region Methods
        /// <summary>
        /// Plain pass-throughs to the grid. They are the same moves that F6 and F7 trigger in
        /// UserKey.
        /// </summary>
        public void GotoPrevControl()
        {
            propControl1.GotoPrevControl();
        }
        public void GotoNextControl()
        {
            propControl1.GotoNextControl();
        }
        /// <summary>
        /// Selects the first control if it is enabled.  If not, selects the first unlocked control.  If there
        /// are no unlocked controls, does nothing.
        /// </summary>
        public void SelectFirstAutoAdvanceControl(bool DoNotThrowEvent)
        {
            // The custom order applies only when both config flags are on. It tries, in turn, the
            // first unlocked and unanswered window group or windowset item, then the first
            // unlocked window item, then the grid's own search. Both IDs are recorded during
            // Update, so before any Update they are Guid.Empty and the grid handles the call. oWG
            // must already be set by Initialize.
            if ((oWG.ParadigmPlusAppConfig.CombineAllDimensionsWithQuestions) && // Don't change behavior when deactivated.
                (oWG.ParadigmPlusAppConfig.AutoAdvanceToAnyProperty))            // Goes to the next auto advance property on a new unit
            {
                if (! SelectFirstUnlockedAndUnAnsweredWGorWSDimension())         // Try to select first unlocked and unanswered dimension
                {
                    if (! SelectFirstUnlockedWindowQuestion())                   // Try to select first unlocked question on the window
                    {
                        propControl1.SelectFirstAutoAdvanceControl(DoNotThrowEvent); // Pass to Propcontrol
                    }
                }
            }
            else
            {
                propControl1.SelectFirstAutoAdvanceControl(DoNotThrowEvent); // Pass to Propcontrol
            }
        }
        private bool SelectFirstUnlockedWindowQuestion()
        {
            // Guid.Empty means the last rebuild recorded no unlocked window item. SelectControl
            // also returns false while the control is being disposed or when the grid does not
            // find the ID.
            if (m_gFirstUnlockedWindowAttribute == Guid.Empty)   {return false;}
            return SelectControl(m_gFirstUnlockedWindowAttribute);
        }
        private bool SelectFirstUnlockedAndUnAnsweredWGorWSDimension()
        {
            // The window group and windowset helpers record this ID only for an unlocked item
            // whose displayed answer is empty or whitespace.
            if (m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty)   {return false;}
            return SelectControl(m_gFirstUnlockedAndUnansweredOverallAttribute);
        }
        /// <summary>
        /// Returns true for an unlocked multi-choice numeric dimension with no current answer or a
        /// blank one, and for an unlocked free numeric dimension whose Value is the -1 sentinel,
        /// which the add helpers also display as empty text. Locked dimensions and all other
        /// question types return false.
        /// </summary>
        private bool IsDimensionUnlockedAndUnanswered(Dimension oD)
        {
            if (!oD.Locked)
            {
                if (oD.QuestionType == QuestionTypes.MultiChoiceNumeric)
                {
                    if (oD.CurrentAnswer == null || oD.CurrentAnswer.IsBlankAnswer())
                        return true;
                }
                else if (oD.QuestionType == QuestionTypes.FreeNumeric)
                {
                    if (oD.Value == -1.0f)
                        return true;
                }
            }
            return false;
        }
        public void UserKey(Keys key, bool DoNotThrowEvent, bool DoNotLoopSearch)
        {
            // F6 moves to the previous item, F7 to the next, and F8 to the next auto-advance item,
            // passing both flags through. Other keys are ignored. Update calls this with F8 and
            // events suppressed to reach the first unanswered question.
            switch (key)
            {
                case (Keys.F6):
                    propControl1.GotoPrevControl();
                    break;
                case (Keys.F7):
                    propControl1.GotoNextControl();
                    break;
                case (Keys.F8):
                    propControl1.GotoNextAutoAdvanceControl(DoNotThrowEvent, DoNotLoopSearch);
                    break;
            }		
        }

        public bool SelectUnansweredInCurrentPropList()
        {
            // Returns the grid's result, so the caller can tell whether an unanswered item was
            // found.
            return propControl1.GoToFirstUnansweredControl(false);
        }

        public bool TrySelectNextControl()
        {
            // Moves forward only when a next item exists. The return value tells the caller
            // whether focus actually moved.
            if (propControl1.HasNextControl())
            {
                propControl1.GotoNextControl();
                return true;
            }
           return false;
        }

        /// <summary>Gets the window id.</summary>
        /// <value>Guid</value>
        public Guid WindowID
        {
            get
            {
                // Before Initialize provides a window, Guid.Empty is returned.
                if (oW != null)
                {
                    return oW.ID;
                }
                return Guid.Empty;
            }
        }

        public AWindow Window
        {
            get { return oW; }
        }

        public bool SelectQuestion(Question q)
        {
            bool b = false;
            // Selects by the model's question ID. That equals a grid item's ID only for the first
            // item that claimed it in m_lUsedQuestionIDs, so repeats cannot be selected this way.
            // Returns false during disposal; SelectDimension follows the same rules.
            if (!this.Disposing)
            {
                b = propControl1.SelectControl(q.QuestionID);
            }
            return b;
        }

        public bool SelectDimension(Dimension d)
        {
            bool b = false;
            if (!this.Disposing)
            {
                b = propControl1.SelectControl(d.DimensionID);
            }
            return b;
        }

        private bool SelectControl(Guid id)
        {
            // Shared by the two auto-advance helpers. It skips the grid call while the control is
            // being disposed.
            return !this.Disposing && propControl1.SelectControl(id);
        }

        /// <summary>The initialize method.</summary>
        /// <param name="oW">The o w.</param>
        /// <param name="oWS">The o w s.</param>
        /// <param name="oIDA">The o i d a.</param>
        /// <param name="NumericDisplayParameters">The numeric display parameters.</param>
        /// <param name="AppIcon">The app icon.</param>
        /// <param name="logoName">The logo name.</param>
        /// <param name="bannerName">The banner name.</param>
        public void Initialize(AWindow oW, AWindowset oWS, WeltaRia.Data.IDataAccess oIDA, WeltaRia.BusinessLogic.NumericDisplayParameters NumericDisplayParameters, Icon AppIcon, string logoName, string bannerName, AWindowGroup wg, bool bAllowResizeStackedUnits, ParadigmPlusAppConfig AppConfig, ConfiguratorAppObject oConfigApp)
        {
            // In graphic DEC mode, switching to a different window arms the one-shot jump to the
            // first unanswered question. Passing the same window again leaves the flag unchanged.
            if (AppConfig.UseGraphicDec)
            {
                if (this.oW != oW)
                {
                    m_bSelectFirstUnAnsweredQuestion = true;
                }
            }
            m_oConfigApp = oConfigApp;
            m_oNumericDisplayParameters = NumericDisplayParameters;

            // A new wrapping helper is created on each Initialize. AddWrapQuestion reads alternate
            // attributes from it, and the wrap branch of OnPropChanged saves answers through it.
            m_oBusinessLogicWrapping = new BusinessLogicWrapping(m_oConfigApp, false);
            this.oW = oW;
            this.oWS = oWS;
            this.oIDA = oIDA;
            oWG = wg;
            // F1 help is disabled in graphic DEC mode. The other methods read
            // oWG.ParadigmPlusAppConfig directly, so a rebuild needs a window group with a config.
            if ((oWG != null) && (oWG.ParadigmPlusAppConfig != null))
            {
                this.propControl1.HelpDisabled = oWG.ParadigmPlusAppConfig.UseGraphicDec;
            }


            // The grid's own auto-advance setting follows the app config on every Initialize.
            propControl1.AutoAdvanceToAnyProperty = AppConfig.AutoAdvanceToAnyProperty;//removes a double configuration

            // The held mirror choice is reset on each Initialize, so AddAdditional shows "No"
            // until the user picks Mirror again.
            fMirrorHold = false;
            // New interrogators bound to the window group. They supply the dimension and question
            // lists for every rebuild.
            m_InterrD = GetInterrogator2D(oWG);
            m_InterrQ = GetInterrogator2Q(oWG);
            // The icon, logo and banner are kept only for the F1 help dialog opened in
            // OnHelpClick.
            m_AppIcon = AppIcon;
            m_sLogoName = logoName;
            m_sBannerName = bannerName;
            m_bAllowResizeStackedUnits = bAllowResizeStackedUnits;

            // Initialize itself does not rebuild the grid. The host must call Update or Refresh
            // afterwards.
            this.m_bNeedsRefreshing = true;

            if (AppConfig != null)
            {
                m_bGrillePatternBackgroundIndication = AppConfig.GrillePatternBackgroundIndication;
            }
        }

        /// <summary>The re draw method.</summary>
        public void ReDraw()
        {
            // Changes only visibility, without rebuilding any items. The combined dimensions root
            // follows ShowDimensions, and every other top-level category follows ShowQuestions,
            // including StartX, Facing and wrapping categories.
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
            // Repaints the grid so the visibility changes appear.
            propControl1.UpdateMe();
        }

        /// <summary>The refresh method.</summary>
        public void Refresh()
        {
            // Refresh and Update are declared with Control's member names without override, so
            // they hide them. A call through a Control reference runs the base version, not this
            // rebuild.
            Update();
            m_bNeedsRefreshing = false;
        }

        /// <summary>
        /// Adds a "Standard" category only when the window has a standards list with at least one
        /// visible standard. The category holds a static status line and an Apply Standard button
        /// item whose values are the visible standards; OnButtonClick passes those values to the
        /// standards dialog. AddCategories calls this before any question pass, so one of these
        /// items can become the first unlocked window item ahead of the questions.
        /// </summary>
        private void SetupStandardDisplay()
        {
            PropAttributeItem oParentAttributeItem;
        
            // ADDED FOR 5.2 COMMON ONLY VISIBLE STANDARDS
            StandardList oStandardList = oW.StandardsCouldBeNull;
            if (oStandardList != null && oStandardList.VisibleCount > 0)
            {
                PropCategoryItem oWinStandardCategory = new PropCategoryItem("Standard");
                oWinStandardCategory.Visible = ShowQuestions;
                propControl1.AddCategory(oWinStandardCategory);
                PropAttributeItem oPAIApplyStandard;
                // ADD CURRENT STATUS
                oParentAttributeItem = new PropAttributeItem("Status - " + oW.WhatIsTheStandardStatus(), "");
                oParentAttributeItem.Type = PropAttributeType.StaticText;
                oParentAttributeItem.Values.Add("hey fix me");
                WindowQuestionTag oWQT_ADD_STATUS = new WindowQuestionTag();
                oWQT_ADD_STATUS.eType = WindowQuestionType.StatusStandard;
                oWQT_ADD_STATUS.oQ = null;
                oWQT_ADD_STATUS.oW = oW;
                oWQT_ADD_STATUS.oAL = null;
                oWQT_ADD_STATUS.oD = null;
                oParentAttributeItem.Tag = oWQT_ADD_STATUS;
                // Only the first unlocked item of the whole rebuild is recorded. Later items see a
                // non-empty ID and skip this step.
                if (m_gFirstUnlockedWindowAttribute == Guid.Empty && !oParentAttributeItem.Locked)
                {
                    m_gFirstUnlockedWindowAttribute = oParentAttributeItem.ID;
                }
                oWinStandardCategory.AttributePropItems.Add(oParentAttributeItem);

                // ADD STANDARD CONTROL
                oPAIApplyStandard = new PropAttributeItem("Apply Standard", "");
                oPAIApplyStandard.Type = PropAttributeType.CustomA;
                // Only visible standards go into the list that the dialog later offers.
                foreach (Standard oS in oStandardList)
                {
                    if (oS.Visible)
                    { //this list only displays visible values.
                        oPAIApplyStandard.Values.Add(oS);
                    }
                }
                WindowQuestionTag oWQT_Standard = new WindowQuestionTag();
                oWQT_Standard.eType = WindowQuestionType.ApplyStandard;
                oWQT_Standard.oQ = null;
                oWQT_Standard.oW = oW;
                oWQT_Standard.oAL = null;
                oWQT_Standard.oD = null;
                oPAIApplyStandard.Tag = oWQT_Standard;
                if (m_gFirstUnlockedWindowAttribute == Guid.Empty && !oPAIApplyStandard.Locked)
                {
                    m_gFirstUnlockedWindowAttribute = oPAIApplyStandard.ID;
                }
                oWinStandardCategory.AttributePropItems.Add(oPAIApplyStandard);
            }
        }

        /// <summary>The update method.</summary>
        public void Update()
        {
            // The order matters. Expanded states and the grid state are saved before ClearMe
            // removes the items. The per-rebuild ID tables and first-unlocked IDs are reset so
            // they describe only the new items. The states are restored once the new categories
            // exist, and ReselectSelectedControl then puts the selection back by ID. Nothing
            // happens while the control is disposing.
            if (!this.Disposing)
            {
                if (m_oPCIDimension != null)
                {
                    SaveDimensionsExpandedState(m_oPCIDimension, String.Empty);
                }
                propControl1.SaveState();
                this.propControl1.ClearMe();
                this.propControl1.SuspendLayout();
                m_lUsedDimensionIDs.Clear();
                m_lUsedQuestionIDs.Clear();
                m_gFirstUnlockedWindowAttribute = Guid.Empty;
                m_gFirstUnlockedAndUnansweredOverallAttribute = Guid.Empty;

                if (oW != null)
                {
                    // The subunits feeding the common-layer items. AddDimensions and AddQuestions
                    // read this list, and OnPropChanged passes it to the business logic with each
                    // window-level edit.
                    m_lSubunitsForCommon = BusinessLogicQandA.GetSubunitsForCommon(oW);
                    this.AddCategories();
                }
                // m_oPCIDimension is replaced only when dimensions are combined with questions.
                // Otherwise it keeps whatever value it had, which may be null.
                if (m_oPCIDimension != null)
                {
                    RestoreDimensionsExpandedState(m_oPCIDimension, String.Empty);
                }
                this.propControl1.ResumeLayout();
                propControl1.UpdateMe();

                propControl1.RestoreState();
                propControl1.ReselectSelectedControl();

                // One-shot jump. When the window still has an unanswered question, the selections
                // are cleared and F8 is simulated with events suppressed. The flag is cleared in
                // both cases, so this happens only on the first rebuild after a window change.
                if (m_bSelectFirstUnAnsweredQuestion)
                {
                    if (oW.HasUnAnsweredQuestion(true))
                    {
                        propControl1.ClearSelections();
                        UserKey(Keys.F8, true, false);
                    }
                    m_bSelectFirstUnAnsweredQuestion = false;
                }

                m_bNeedsRefreshing = false;
            }
        }

        /// <summary>
        /// Records each category's Expanded flag under a path of labels joined by "||", recursing
        /// into sub-categories. Labels starting with "Selected Unit" are shortened to that prefix,
        /// because AddDimensions appends the window's dimension group name to it; this lets the
        /// state carry over to another window. Example: root "Dims" holding "Selected Unit A"
        /// holding "Facing" gives the keys "Dims", "Dims||Selected Unit" and "Dims||Selected
        /// Unit||Facing".
        /// </summary>
        private void SaveDimensionsExpandedState(PropCategoryItem oPCIDimension, string sPath)
        {
            if (oPCIDimension.Label.StartsWith("Selected Unit"))
            {
                sPath += "Selected Unit";
            }
            else
            {
                sPath += oPCIDimension.Label;
            }
            // The dictionary is never cleared, so entries last as long as the control and later
            // windows reuse them.
            m_oPCIDimensionExpanded[sPath] = oPCIDimension.Expanded;
            foreach (PropAttributeItem oPAI in oPCIDimension.AttributePropItems)
            {
                if (oPAI.Type == PropAttributeType.SubCategory)
                {
                    // A SubCategory item holds its sub-category as its first value. That is the only
                    // way the recursion reaches nested categories.
                    SaveDimensionsExpandedState((PropCategoryItem)oPAI.Values[0], sPath + "||");
                }
            }
        }

        /// <summary>
        /// Builds paths with the same rules as Save, so the keys match. A category with no saved
        /// entry keeps the Expanded value it was given while being built.
        /// </summary>
        private void RestoreDimensionsExpandedState(PropCategoryItem oPCIDimension, string sPath)
        {
            bool b = oPCIDimension.Expanded;
            if (oPCIDimension.Label.StartsWith("Selected Unit"))
            {
                sPath += "Selected Unit";
            }
            else
            {
                sPath += oPCIDimension.Label;
            }
            // The initial value of b is overwritten by the out parameter and is applied only when
            // the path exists.
            if (m_oPCIDimensionExpanded.TryGetValue(sPath, out b))
            {
                oPCIDimension.Expanded = b;
            }
            foreach (PropAttributeItem oPAI in oPCIDimension.AttributePropItems)
            {
                if (oPAI.Type == PropAttributeType.SubCategory)
                {
                    RestoreDimensionsExpandedState((PropCategoryItem)oPAI.Values[0], sPath + "||");
                }
            }
        }

        public void ClearPropControlSelection()
        {
            propControl1.ClearSelections();
        }

        public Guid SelectedID
        {
            get
            {
                // When no visible selection exists, for example because HideSelection is on, the
                // grid's hidden selected ID is used instead. Guid.Empty is returned if neither is
                // set.
                Guid id = Guid.Empty;
                id = propControl1.SelectedID;
                if (id == Guid.Empty)
                {
                    id = propControl1.HiddenSelectedID;
                }
                return id;
            }
        }

        public bool HideSelection
        {
            get { return propControl1.HideSelection; }
            set { propControl1.HideSelection = value; }
        }

        public bool ShowDimensions { get; set; }

        public bool ShowQuestions { get; set; }


        private WeltaRia.CommonQAManagement.IInterrogator2D GetInterrogator2D(WeltaRia.AWindowGroup oWG)
        {
            // Each call creates a new interrogator for the given group. Initialize calls both
            // factories once per initialisation.
            return new WeltaRia.CommonQAManagement.Interrogator2D(oWG);
        }

        private WeltaRia.CommonQAManagement.IInterrogator2Q GetInterrogator2Q(WeltaRia.AWindowGroup oWG)
        {
            return new WeltaRia.CommonQAManagement.Interrogator2Q(oWG);
        }

        private void AddDimensions(AWindow window, PropCategoryItem oContainingCat)
        {
            //adds the dimensions to the current category if the containing category is null and a new one is created
            string displayName = window.DimensionGroup.DisplayName;
            // When dimensions are combined, the window's category label gets the "Selected Unit "
            // prefix that the expanded-state paths rely on. StartX and Facing are then placed
            // inside it as sub-categories.
            if (this.oWG.ParadigmPlusAppConfig.CombineAllDimensionsWithQuestions)
            {
                displayName = "Selected Unit " + displayName;
            }
            PropCategoryItem oPCI = new PropCategoryItem(displayName);

            if (this.oWG.ParadigmPlusAppConfig.CombineAllDimensionsWithQuestions)
            {
                AddStartX(oPCI);
                AddFacing(oPCI);
            }

            // Reads the control's window rather than the window parameter. AddCategories passes
            // oW, so the two are the same there.
            oPCI.Expanded = oW.DimensionGroup.CurrentState == ExpandedState.Expanded;

            //Get dimensions from window
            foreach (Dimension d in m_InterrD.MakeDimensions(window))
            {
                // Only visible window dimensions are shown. They are tagged Dimension and added
                // with Common false.
                if (d.Visible)
                {
                    WindowQuestionTag oWQT = new WindowQuestionTag();
                    oWQT.eType = WindowQuestionType.Dimension;
                    oWQT.oD = d;
                    oWQT.oW = window;
                    AddDimension(d, oWQT, oPCI, false);
                }
            }
            //Get common dimensions from subunits
            foreach (Dimension d in m_InterrD.MakeCommonDimensions(this.m_lSubunitsForCommon))
            {
                WindowQuestionTag oWQT = new WindowQuestionTag();
                oWQT.eType = WindowQuestionType.CommonDimension;
                oWQT.oD = d;
                oWQT.oW = window;
                AddDimension(d, oWQT, oPCI, true);
            }

            // An empty category is dropped. A null container makes it top-level; otherwise it
            // becomes a sub-category with a group bar.
            if (oPCI.AttributePropItems.Count != 0)
            {
                if (oContainingCat == null)
                {
                    propControl1.AddCategory(oPCI);
                }
                else
                {
                    //adds modifier
                    oPCI.DrawGroupBar = true;
                    oContainingCat.AddSubCategory(oPCI);
                }
            }
        }

        private void AddQuestions(AWindow window, PropCategoryItem oContainingCat)
        {
            // Passes the full int range. Because the filter is strict, every group is kept except
            // groups whose order is int.MinValue or int.MaxValue.
            AddQuestions(window, oContainingCat, int.MinValue, int.MaxValue);
        }

        private void AddQuestions(AWindow window, PropCategoryItem oContainingCat, int iGreaterThanValue, int iLessThanValue)
        {
            // Merges the window's question groups with the common-layer groups. It then builds
            // categories only for groups whose GroupOrder lies strictly between the two bounds.
            // Example: bounds 3 and 5 keep a group with order 4 and drop groups with 3 or 5. A
            // group whose order equals a bound therefore appears in none of the three
            // AddCategories passes.
            QuestionGroupList lQG_list = m_InterrQ.MakeQuestions(window);
            QuestionGroupList lQG_CommonWithWindow = new QuestionGroupList();
            // Shallow copy: the group objects are shared with lQG_list until they are replaced by
            // a clone below.
            lQG_CommonWithWindow.AddRange(lQG_list);
            List<Question> lQ_CommonWithWindow = new List<Question>();

            // Every common question is collected so the category loop can tag it CommonQuestion,
            // whatever group it ends up in.
            foreach (QuestionGroup oQG in m_InterrQ.MakeCommonQuestions(m_lSubunitsForCommon))
            {
                foreach (Question oQ in oQG.Questions)
                {
                    lQ_CommonWithWindow.Add(oQ);
                }

                bool groupFound = false;

                for (int i = 0; i < lQG_CommonWithWindow.Count; ++i)
                {
                    QuestionGroup oExisting_QG = lQG_CommonWithWindow[i];
                    // Groups match only when both Name and BackendName are equal.
                    if ((oExisting_QG.Name == oQG.Name) && (oExisting_QG.BackendName == oQG.BackendName))
                    {
                        // While the slot still holds the window's own group, it is replaced by a
                        // clone that then receives the original's questions. Inserting common
                        // questions therefore never changes the group held in lQG_list. A later
                        // common group with the same names finds the clone and inserts into it
                        // directly.
                        if (lQG_list.Contains(oExisting_QG))
                        {
                            lQG_CommonWithWindow[i] = oExisting_QG.Clone(true); //clone since a question group can contain more than one window
                            lQG_CommonWithWindow[i].Questions.AddRange(oExisting_QG.Questions);
                            oExisting_QG = lQG_CommonWithWindow[i];
                        }

                        foreach (Question oQ in oQG.Questions)
                        {
                            oExisting_QG.Questions.InsertInOrder(oQ);
                        }

                        groupFound = true;
                        break;
                    }
                }
                // A common group with no window counterpart is inserted in order as a whole group.
                if (!groupFound)
                {
                    // Group wasn't found
                    lQG_CommonWithWindow.InsertInOrder(oQG);
                }
            }

            foreach (QuestionGroup oQG in lQG_CommonWithWindow)
            {
                if (oQG.GroupOrder > iGreaterThanValue &&
                    oQG.GroupOrder < iLessThanValue)
                {
                    PropCategoryItem oPCI = new PropCategoryItem(oQG.Name);
                    oPCI.Visible = ShowQuestions;

                    // The info link is set only when both the link and its icon exist. The tooltip
                    // is added only when it is also defined.
                    if (oQG.InfoLinkDefined() &&
                        oQG.InfoLinkIconDefined())
                    {
                        oPCI.InfoLinkURL = oQG.InfoLinkURL;
                        oPCI.InfoLinkIcon = oIDA.ConfiguratorImagesPath + "\\" + oQG.InfoLinkIconURL;

                        if (oQG.InfoLinkToolTipMessageDefined())
                        {
                            oPCI.InfoLinkMessage = oQG.InfoLinkToolTipMessage;
                        }
                    }

                    // The category starts expanded or collapsed according to the group's stored
                    // state. Update may then override this from the saved paths.
                    oPCI.Expanded = oQG.CurrentState == ExpandedState.Expanded;

                    foreach (Question oQ in oQG.Questions)
                    {
                        // Common questions are added even when not Visible, with the Common flag
                        // set. Window questions are added only when Visible.
                        if (lQ_CommonWithWindow.Contains(oQ))
                        {
                            WindowQuestionTag oWQT = new WindowQuestionTag();
                            oWQT.eType = WindowQuestionType.CommonQuestion;
                            oWQT.oQ = oQ;
                            oWQT.oQG = oQG;
                            oWQT.oW = window;
                            AddQuestion(oQ, oWQT, oPCI, true);
                        }
                        else if (oQ.Visible)
                        {
                            WindowQuestionTag oWQT = new WindowQuestionTag();
                            oWQT.eType = WindowQuestionType.Question;
                            oWQT.oQ = oQ;
                            oWQT.oQG = oQG;
                            oWQT.oW = window;
                            AddQuestion(oQ, oWQT, oPCI, false);
                        }
                    }

                    // Empty categories are dropped. With a null container the category becomes
                    // top-level.
                    if (oPCI.AttributePropItems.Count != 0)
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


        /// <summary>The add categories method.</summary>
        private void AddCategories()
        {
            // When dimensions are combined, a new dimensions root is built on each rebuild. It
            // holds the window group dimensions (if configured) and the windowset dimensions with
            // drawing coordinates; the window's own dimensions are added to it later by
            // AddDimensions.
            if (oWG.ParadigmPlusAppConfig.CombineAllDimensionsWithQuestions)
            {
                m_oPCIDimension = new PropCategoryItem(WeltaRia.BusinessLogic.Resources.Strings.DimensionsSection);
                m_oPCIDimension.Visible = ShowDimensions;

                //Add the window group Dimensions to the category list
                if (oWG.ParadigmPlusAppConfig.ShowWindowGroupDimensions)
                {
                    this.AddWindowGroupDimensions(m_oPCIDimension);
                }

                // Adds the windowset dimensions and drawing co-ordinates
                this.AddWindowSetDimensions(oWS, m_oPCIDimension);
            }

            // A GroupOrder of 0 counts as unset: dimensions then go first (int.MinValue) and
            // grilles last (int.MaxValue). Example: dimension order 5 and grille order 3 give
            // iMinValue 3 and iMaxValue 5. The page then reads: questions below 3, mirror and
            // grilles, questions between 3 and 5, dimensions, questions above 5.
            int iDimensionOrder = (oW.DimensionGroup.GroupOrder == 0) ? int.MinValue : oW.DimensionGroup.GroupOrder;
            int iGrillesOrder = (oW.GrilleQuestionGroup.GroupOrder == 0) ? int.MaxValue : oW.GrilleQuestionGroup.GroupOrder;

            int iMinValue, iMaxValue;

            if (iDimensionOrder < iGrillesOrder)
            {
                iMinValue = iDimensionOrder;
                iMaxValue = iGrillesOrder;
            }
            else
            {
                iMinValue = iGrillesOrder;
                iMaxValue = iDimensionOrder;
            }


            // Without combining, StartX and Facing become top-level categories ahead of the
            // standards and all questions.
            if (!this.oWG.ParadigmPlusAppConfig.CombineAllDimensionsWithQuestions)
            {
                this.AddStartX(null);	//!this.oWG.ParadigmPlusAppConfig.CombineAllDimensionsWithQuestions
                this.AddFacing(null);	//!this.oWG.ParadigmPlusAppConfig.CombineAllDimensionsWithQuestions
            }

            // SET UP STANDARD DISPLAY - I am adding this here because of fussing on Link 3.6. So if it
            // causes problems in Link it is okay to remove it.
            SetupStandardDisplay();

            // The first of three question passes. Together they place the question groups before,
            // between and after the dimension and grille blocks.
            AddQuestions(oW, null, int.MinValue, iMinValue);

            // Dimensions come first here. When m_oPCIDimension is null, AddDimensions adds the
            // window category at top level, and the null check skips the root.
            if (iDimensionOrder == iMinValue)
            {
                AddDimensions(oW, m_oPCIDimension);
                if (m_oPCIDimension != null && m_oPCIDimension.AttributePropItems.Count != 0)
                {
                    this.propControl1.AddCategory(m_oPCIDimension);
                }
            }
            else if (iGrillesOrder == iMinValue)
            {
                // The mirror category always comes right before the grilles.
                AddAdditional();
                AddGrilles();
            }

            // Questions between the two blocks. When both orders are equal, this range is empty.
            AddQuestions(oW, null, iMinValue, iMaxValue);

            // When both orders are equal, iMinValue and iMaxValue are the same, so the grilles
            // are added here, after the dimensions.
            if (iDimensionOrder == iMaxValue && iGrillesOrder != iMaxValue)
            {
                AddDimensions(oW, m_oPCIDimension);
                if (m_oPCIDimension != null && m_oPCIDimension.AttributePropItems.Count != 0)
                {
                    this.propControl1.AddCategory(m_oPCIDimension);
                }
            }
            else if (iGrillesOrder == iMaxValue)
            {
                AddAdditional();
                AddGrilles();
            }

            // Questions ordered after both blocks.
            AddQuestions(oW, null, iMaxValue, int.MaxValue);

            // Adding Applied image attribute. This is an inactive and hidden attribute. Link Wrap control can change the
            // value of this attribute to one of the available images defined in Configurator.
            AddApplyImage();

            // Wrapping questions get the flat list of the window and its units. AddWrapQuestions
            // shows them only when that list covers every window in the group.
            AddWrapQuestions(BusinessLogicQandA.GetFlatWindowList(oW));
        }

        /// <summary>The add window set dimensions method.</summary>
        /// <param name="oWS">The o w s.</param>
        /// <param name="oContainingCat">The containing cat.</param>
        private void AddWindowSetDimensions(AWindowset oWS, PropCategoryItem oContainingCat)
        {
            // The windowset category holds, in order: Measurement Type (here when
            // MeasurementTypeMovedUp), visible windowset dimensions, tip-to-tip dimensions,
            // Measurement Type (otherwise), Facing, Sizing and drawing coordinates. UpdateTipToTip
            // may reset the windowset's TipToTipType to None. When it runs first, that reset
            // affects which sets UpdateTipToTipDimensions adds, for instance by allowing the
            // rough-opening set that a WallMeasuresRO type would exclude. oContainingCat must not
            // be null.
            PropCategoryItem oPCI = new PropCategoryItem(oWS.Name);

            if (oWG.ParadigmPlusAppConfig.MeasurementTypeMovedUp)
            {
                this.UpdateTipToTip(oWS, oPCI);
            }

            foreach (Dimension oD in oWS.Dimensions)
            {
                if (oD.Visible)
                {
                    WindowSetQuestionTag oWSQT = new WindowSetQuestionTag();
                    oWSQT.eType = WindowSetQuestionEnum.Dimension;
                    oWSQT.oD = oD;
                    oWSQT.oWS = oWS;
                    AddDimension(oWS, oPCI, oD, oWSQT);
                }
            }
            UpdateTipToTipDimensions(oWS, oPCI);

            if (!oWG.ParadigmPlusAppConfig.MeasurementTypeMovedUp)
            {
                this.UpdateTipToTip(oWS, oPCI);
            }

            //add facing
            if (oWS.Facing != FacingTypes.NotSupported)
            {
                // The Facing item ID comes from m_oStaticPropIDs under the windowset ID with slot
                // 1. Sizing uses slot 2, Measurement Type slot 5, and the drawing coordinates use
                // their WindowSetQuestionEnum value.
                PropAttributeItem oFacingPAI = new PropAttributeItem("Facing", oWS.Facing.ToString());
                oFacingPAI.ID = WeltaRia.BusinessLogic.BusinessLogicQandA.GetStaticWSPropID(oWS.ID, 1, m_oStaticPropIDs);
                oFacingPAI.Type = PropAttributeType.DropList;
                oFacingPAI.Values.Add(FacingTypes.Left.ToString());
                oFacingPAI.Values.Add(FacingTypes.Right.ToString());
                WindowSetQuestionTag oWSQT = new WindowSetQuestionTag();
                oWSQT.eType = WindowSetQuestionEnum.Facing;
                oWSQT.oWS = oWS;
                oFacingPAI.Tag = oWSQT;
                // Only an unlocked item whose displayed answer is empty or whitespace counts as
                // first unanswered. The Facing text comes from the facing value, so it counts only
                // if that text is blank.
                if (m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty && !oFacingPAI.Locked)
                {
                    if (oFacingPAI.Attribute == null || oFacingPAI.Attribute.Trim().Length == 0)
                    {
                        m_gFirstUnlockedAndUnansweredOverallAttribute = oFacingPAI.ID;
                    }
                }
                oPCI.AttributePropItems.Add(oFacingPAI);
            }

            //add size
            if (oWS.KeepGrowVisible)
            {
                // The displayed choice follows GrowSize: true shows GrowAsNeeded, false shows
                // KeepSize.
                string s = oWS.GrowSize ? WeltaRia.BusinessLogic.Resources.Strings.GrowAsNeeded : WeltaRia.BusinessLogic.Resources.Strings.KeepSize;
                PropAttributeItem oGrowSizePAI = new PropAttributeItem(WeltaRia.BusinessLogic.Resources.Strings.Sizing, s);
                oGrowSizePAI.ID = WeltaRia.BusinessLogic.BusinessLogicQandA.GetStaticWSPropID(oWS.ID, 2, m_oStaticPropIDs);
                oGrowSizePAI.Type = PropAttributeType.DropList;
                oGrowSizePAI.Values.Add(WeltaRia.BusinessLogic.Resources.Strings.GrowAsNeeded);
                oGrowSizePAI.Values.Add(WeltaRia.BusinessLogic.Resources.Strings.KeepSize);
                WindowSetQuestionTag oWSQT = new WindowSetQuestionTag();
                oWSQT.eType = WindowSetQuestionEnum.Sizing;
                oWSQT.oWS = oWS;
                oGrowSizePAI.Tag = oWSQT;
                if (m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty && !oGrowSizePAI.Locked)
                {
                    if (oGrowSizePAI.Attribute == null || oGrowSizePAI.Attribute.Trim().Length == 0)
                    {
                        m_gFirstUnlockedAndUnansweredOverallAttribute = oGrowSizePAI.ID;
                    }
                }
                oPCI.AttributePropItems.Add(oGrowSizePAI);
            }

            // A static helper, so the ID map and the display parameters are passed in explicitly.
            AddWindowSetDrawingCoordinates(oWG,oWS, oPCI, m_oStaticPropIDs, m_oNumericDisplayParameters);

            //add attribute item to the end of the category list
            if (oPCI.AttributePropItems.Count != 0)
            {
                oPCI.DrawGroupBar = true;
                oContainingCat.AddSubCategory(oPCI);
            }
        }

        /// <summary>Adds the drawing coordinates of a windowset.</summary>
        internal static void AddWindowSetDrawingCoordinates(AWindowGroup oWG, AWindowset oWS, PropCategoryItem oContainingCat, Dictionary<Guid, Dictionary<int, Guid>> StaticPropIDs, NumericDisplayParameters NumericDisplayParameters)
        {
            PropCategoryItem oCoordinatesPCI;
            // When drawing coordinates are shown, one collapsed section holds four edit items
            // whose values and locks come from GetDrawingCoordinateValues. StartX and StartY share
            // one lock flag. The early return skips the per-windowset StartX and StartY sections
            // below.
            if (BusinessLogicQandA.ShowDrawingCoords(oWG))
            {
                string sStartX, sEndX, sStartY, sEndY;
                bool bStartLocked, bEndXLocked, bEndYLocked;
                BusinessLogicQandA.GetDrawingCoordinateValues(oWG, oWS, out sStartX, out sEndX, out sStartY, out sEndY, out bStartLocked, out bEndXLocked, out bEndYLocked, NumericDisplayParameters);
                oCoordinatesPCI = new PropCategoryItem(WeltaRia.DEC.DECResources.Strings.DrawingCoordinatesSectionName);
                oContainingCat.AddSubCategory(oCoordinatesPCI);
                oCoordinatesPCI.Expanded = false;
                AddDrawingCoordinateQuestion(oWG, oWS, oCoordinatesPCI, WeltaRia.BusinessLogic.Resources.Strings.DrawingCoordinatesStartXQuestionName, sStartX, bStartLocked, WindowSetQuestionEnum.StartX, false, StaticPropIDs);
                AddDrawingCoordinateQuestion(oWG, oWS, oCoordinatesPCI, WeltaRia.BusinessLogic.Resources.Strings.DrawingCoordinatesEndXQuestionName, sEndX, bEndXLocked, WindowSetQuestionEnum.EndX, false, StaticPropIDs);
                AddDrawingCoordinateQuestion(oWG, oWS, oCoordinatesPCI, WeltaRia.BusinessLogic.Resources.Strings.DrawingCoordinatesStartYQuestionName, sStartY, bStartLocked, WindowSetQuestionEnum.StartY, false, StaticPropIDs);
                AddDrawingCoordinateQuestion(oWG, oWS, oCoordinatesPCI, WeltaRia.BusinessLogic.Resources.Strings.DrawingCoordinatesEndYQuestionName, sEndY, bEndYLocked, WindowSetQuestionEnum.EndY, false, StaticPropIDs);
                return;
            }

            // Otherwise StartX and StartY each get their own collapsed section when the windowset
            // asks for it. Each value is locked unless its override is true, and the override is
            // an unlocked False/True drop list.
            if (oWS.ShowStartXInDec)
            {
                oCoordinatesPCI = new PropCategoryItem("StartX");
                oContainingCat.AddSubCategory(oCoordinatesPCI);
                oCoordinatesPCI.Expanded = false;
                AddDrawingCoordinateQuestion(oWG, oWS, oCoordinatesPCI, "StartX", oWS.StartX.ToString(), !oWS.XOffSetOverRide, WindowSetQuestionEnum.StartX, false, StaticPropIDs);
                AddDrawingCoordinateQuestion(oWG, oWS, oCoordinatesPCI, "StartX Override", oWS.XOffSetOverRide.ToString(), false, WindowSetQuestionEnum.StartXOverRide, true, StaticPropIDs);
            }

            if (oWS.ShowStartYInDec)
            {
                oCoordinatesPCI = new PropCategoryItem("StartY");
                oContainingCat.AddSubCategory(oCoordinatesPCI);
                oCoordinatesPCI.Expanded = false;
                AddDrawingCoordinateQuestion(oWG, oWS, oCoordinatesPCI, "StartY", oWS.StartY.ToString(), !oWS.YOffSetOverRide, WindowSetQuestionEnum.StartY, false, StaticPropIDs);
                AddDrawingCoordinateQuestion(oWG, oWS, oCoordinatesPCI, "StartY Override", oWS.YOffSetOverRide.ToString(), false, WindowSetQuestionEnum.StartYOverRide, true, StaticPropIDs);
            }
        }

        private static void AddDrawingCoordinateQuestion(AWindowGroup WG, AWindowset WS, PropCategoryItem ParentSection, string QuestionText, string AnswerText, bool Locked, WindowSetQuestionEnum CoordinateType, bool IsOverride, Dictionary<Guid, Dictionary<int, Guid>> StaticPropIDs)
        {
            // The item ID comes from the map under the windowset ID, with the coordinate enum
            // value as the slot.
            PropAttributeItem oPAI = new PropAttributeItem(QuestionText, AnswerText);
            oPAI.ID = BusinessLogicQandA.GetStaticWSPropID(WS.ID, (int)CoordinateType, StaticPropIDs);
            // Override items offer "False" and "True", the same text bool.ToString produces, so
            // the current value matches one entry. Other coordinates are free edit text.
            if (IsOverride)
            {
                oPAI.Type = PropAttributeType.DropList;
                oPAI.Values.Add("False");
                oPAI.Values.Add("True");
            }
            else
            {
                oPAI.Type = PropAttributeType.EditText;
            }
            WindowSetQuestionTag oWSQT = new WindowSetQuestionTag();
            oWSQT.eType = CoordinateType;
            oWSQT.oWS = WS;
            oPAI.Tag = oWSQT;
            oPAI.Locked = Locked;
            // Stop type None, so the background turns grey only when the item is locked and the
            // config asks for grey locked fields.
            oPAI.BackGroundColor = WeltaRia.CommonFunctions.GetBackgroundColorForStopType(ZALDETIA.CommonLibrary.StopTypeEnum.None, WG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked);
            ParentSection.AttributePropItems.Add(oPAI);
        }

        /// <summary>Updates the tip to tip dimensions.</summary>
        /// <param name="oWS">The o w s.</param>
        /// <param name="oPCI">The o p c i.</param>
        private void UpdateTipToTipDimensions(AWindowset oWS, PropCategoryItem oPCI)
        {
            // regular tiptotip
            if (oWS.TipToTipType != TipToTipTypes.None &&
                this.oWG.ParadigmPlusAppConfig.TipToTip &&
                this.oWG.WindowSets.Count == 1 &&
                oWS.TipToTipVisible &&
                !oWS.HasAlignedWithMulls())
            {
                // The regular tip-to-tip dimensions need all of the following: a set type,
                // TipToTip enabled, exactly one windowset in the group, a visible tip-to-tip
                // setting and no alignment with mulls. These copies are editable.
                UpdateTipToTipDimensions(oWS, oPCI, oWS.TipToTipType, false);
            }

            // RO dimensions
            if (oWS.TipToTipType != TipToTipTypes.WallMeasuresRO &&
                this.oWG.ParadigmPlusAppConfig.AlwaysShowRODimensions)
            {
                // The rough-opening set is added as locked display-only copies whenever the config
                // asks and the current type is not already WallMeasuresRO, so both sets can appear
                // together.
                UpdateTipToTipDimensions(oWS, oPCI, TipToTipTypes.WallMeasuresRO, true);
            }
        }

        /// <summary>Updates the tip to tip dimensions.</summary>
        /// <param name="oWS">The o w s.</param>
        /// <param name="oPCI">The o PCI.</param>
        /// <param name="TipToTipType">Type of the tip to tip.</param>
        private void UpdateTipToTipDimensions(AWindowset oWS, PropCategoryItem oPCI, TipToTipTypes TipToTipType, bool DisplayOnly)
        {
            // Only visible free numeric windowset dimensions serve as inputs.
            DimensionList oInputDimList = new DimensionList();
            foreach (Dimension oD in oWS.Dimensions)
            {
                if (oD.Visible && oD.QuestionType == QuestionTypes.FreeNumeric)
                {
                    oInputDimList.Add(oD);
                }
            }

            DimensionList oOutputDimList = new DimensionList();

            // Each copy gets an ID from the map at a descending slot starting at int.MaxValue,
            // which keeps it away from the small fixed slots. Two inputs use int.MaxValue and
            // int.MaxValue - 1. Display-only copies get Guid.Empty and a lock instead.
            int iDimensionOffset = int.MaxValue;
            foreach (Dimension oD in oInputDimList)
            {
                Dimension oDNew = (Dimension)oD.Clone();
                oDNew.DimensionID = WeltaRia.BusinessLogic.BusinessLogicQandA.GetStaticWSPropID(oWS.ID, iDimensionOffset, m_oStaticPropIDs);
                oDNew.QuestionType = QuestionTypes.FreeNumeric;
                // The copies lose their answers and get the tip-to-tip type's display name as a
                // label prefix.
                oDNew.Answers.Clear();
                oDNew.DisplayName = oWG.ParadigmPlusAppConfig.TipToTipTypesWrapper.GetName(TipToTipType) + " " + oDNew.DisplayName;
                if (DisplayOnly)
                {
                    oDNew.DimensionID = Guid.Empty;
                    oDNew.Locked = true;
                }
                oOutputDimList.Add(oDNew);
                iDimensionOffset--;
            }
            // The first mull group's common library fills the output copies from the inputs for
            // the chosen type, so mullWindowGroups must hold at least one group.
            oWG.mullWindowGroups[0].CommonDLL.GetTipToTipFromFrame(oInputDimList, oOutputDimList, TipToTipType, oWS);

            foreach (Dimension oD in oOutputDimList)
            {
                WindowSetQuestionTag oWSQT = new WindowSetQuestionTag();
                // The tag type tells OnPropChanged whether the item is editable. An editable
                // tip-to-tip edit gathers all its siblings of this type.
                if (DisplayOnly)
                {
                    oWSQT.eType = WindowSetQuestionEnum.TipToTipDisplayOnly;
                }
                else
                {
                    oWSQT.eType = WindowSetQuestionEnum.TipToTipDimension;
                }
                oWSQT.oD = oD;
                oWSQT.oWS = oWS;
                AddTipToTipDimension(oWS, oPCI, oD, oWSQT);
            }
        }

        /// <summary>Updates the tip to tip.</summary>
        /// <param name="oWS">The o w s.</param>
        /// <param name="oPCI">The o p c i.</param>
        private void UpdateTipToTip(AWindowset oWS, PropCategoryItem oPCI)
        {
            // Uses the same conditions as the regular tip-to-tip dimensions except the type check.
            // The choices come from the measurement entry types available for this windowset.
            if (this.oWG.ParadigmPlusAppConfig.TipToTip &&
                this.oWG.WindowSets.Count == 1 &&
                oWS.TipToTipVisible &&
                !oWS.HasAlignedWithMulls())
            {
                PropAttributeItem oTTPAI = new PropAttributeItem("Measurement Type",
                    oWG.ParadigmPlusAppConfig.TipToTipTypesWrapper.GetName(oWS.TipToTipType));
                oTTPAI.ID = WeltaRia.BusinessLogic.BusinessLogicQandA.GetStaticWSPropID(oWS.ID, 5, m_oStaticPropIDs);
                oTTPAI.Type = PropAttributeType.DropList;
                foreach (string s in BusinessLogicQandA.GetAvailableMeasurementEntryTypesDisplayNames(null, oWS, oWG.ParadigmPlusAppConfig.TipToTipTypesWrapper))
                {
                    oTTPAI.Values.Add(s);
                }
                WindowSetQuestionTag oWSQT = new WindowSetQuestionTag();
                oWSQT.eType = WindowSetQuestionEnum.TipToTip;
                oWSQT.oWS = oWS;
                oTTPAI.Tag = oWSQT;
                if (m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty && !oTTPAI.Locked)
                {
                    if (oTTPAI.Attribute == null || oTTPAI.Attribute.Trim().Length == 0)
                    {
                        m_gFirstUnlockedAndUnansweredOverallAttribute = oTTPAI.ID;
                    }
                }
                oPCI.AttributePropItems.Add(oTTPAI);
            }
            else
            {
                // When the item is not shown, the windowset's type is forced to None. Building the
                // display therefore also changes the model.
                oWS.TipToTipType = TipToTipTypes.None;
            }
        }

        /// <summary>The add dimension method.</summary>
        /// <param name="oWS">The o w s.</param>
        /// <param name="oPCI">The o p c i.</param>
        /// <param name="oD">The o d.</param>
        /// <param name="oWSQT">The o w s q t.</param>
        private void AddDimension(AWindowset oWS, PropCategoryItem oPCI, Dimension oD, WindowSetQuestionTag oWSQT)
        {
            // Builds one windowset dimension item. Multi-choice numeric dimensions become drop
            // lists of visible answers and free numeric ones become edit text, with values
            // converted through the numeric display parameters. Free text and multi-choice text
            // dimensions produce no item. The lock follows the tip-to-tip type, then the
            // stacked-unit rule below. Finally the item may become the first unlocked unanswered
            // overall item.
            PropAttributeItem oPAI = null;
            string s;
            switch (oD.QuestionType)
            {                    
                case QuestionTypes.MultiChoiceNumeric:
                    //format answer for display
                    if (oD.CurrentAnswer == null)
                        s = String.Empty;
                    else
                        s = ZALDETIA.CommonLibrary.GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, oD.ConvertUOM, m_oNumericDisplayParameters.FractionTolerance, oD.CurrentAnswer.DisplayName);

                    //add dimension name and current answer to PropControl
                    oPAI = new PropAttributeItem(oD.DisplayName, s);
                    oPAI.Type = PropAttributeType.DropList;
                    oPAI.Tag = oWSQT;
                    //add info link if available
                    if (oD.InfoLinkDefined() && oD.InfoLinkIconDefined())
                    {
                        oPAI.InfoLinkURL = oD.InfoLinkURL;
                        oPAI.InfoLinkIcon = oIDA.ConfiguratorImagesPath + "\\" + oD.InfoLinkIconURL;
                    }

                    //fill alternate values
                    if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                    {
                        // With alternate values enabled, the library object supplies a second
                        // value for the displayed text and a list of extra name/value pairs for
                        // this dimension.
                        oPAI.AlternateAttributeValue = oWG.LibraryObject.GetWindowsetDimensionAttributeValue(oPAI.Attribute, oWS, oD);
                    }
                    //fill alternate attributes
                    if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                    {
                        System.Collections.Generic.List<PropAttributeItem> oAlternateAttributes = new System.Collections.Generic.List<PropAttributeItem>();
                        foreach (AdditionalAttribute entry in oWG.LibraryObject.GetWindowsetDimensionAdditionalAttributes(oWS, oD))
                        {
                            oAlternateAttributes.Add(new PropAttributeItem(entry.Name, entry.Value));
                        }
                        oPAI.AlternateAttributes = oAlternateAttributes.ToArray();
                    }
                    // Multi-choice dimensions lock for Rough, WallMeasuresRO, Loose and ROLocked.
                    // The free numeric case below also locks for Slight.
                    if (oWS.TipToTipType == TipToTipTypes.Rough || oWS.TipToTipType == TipToTipTypes.WallMeasuresRO || oWS.TipToTipType == TipToTipTypes.Loose || oWS.TipToTipType == TipToTipTypes.ROLocked)
                    {
                        oPAI.Locked = true;
                    }
                    else
                    {
                        oPAI.Locked = oD.Locked;
                    }
                    //Guid must be used rather than string to make sure that even a dimension with similar name can be locked if required by the business rules
                    oPAI.ID = oD.DimensionID;
                    oPAI.BackGroundColor = WeltaRia.CommonFunctions.GetBackgroundColorForStopType(oD.StopType, oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked);

                    //Loads all answers
                    foreach (Answer a in oD.Answers)
                    {
                        if (a.Visible)
                        {
                            PropListAnswer oPLA = new PropListAnswer();
                            oPLA.DisplayName = ZALDETIA.CommonLibrary.GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, oD.ConvertUOM, m_oNumericDisplayParameters.FractionTolerance, a.DisplayName);
                            oPLA.ID = a.ID;
                            oPAI.Values.Add(oPLA);
                        }
                    }

                    oPCI.AttributePropItems.Add(oPAI);
                    break;
                // A Value of -1 means no answer and is shown as empty text, which also lets the
                // item count as unanswered below.
                case QuestionTypes.FreeNumeric:
                    //format answer for display
                    if (oD.Value == -1)
                        s = String.Empty;
                    else
                        s = ZALDETIA.CommonLibrary.GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, oD.ConvertUOM, m_oNumericDisplayParameters.FractionTolerance, oD.Value);

                    //add dimension name and current answer to PropControl
                    oPAI = new PropAttributeItem(oD.DisplayName, s);
                    oPAI.Type = PropAttributeType.EditText;
                    oPAI.Tag = oWSQT;
                    //add info link if available
                    if (oD.InfoLinkDefined() && oD.InfoLinkIconDefined())
                    {
                        oPAI.InfoLinkURL = oD.InfoLinkURL;
                        oPAI.InfoLinkIcon = oIDA.ConfiguratorImagesPath + "\\" + oD.InfoLinkIconURL;
                    }
                    //fill alternate values
                    if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                    {
                        oPAI.AlternateAttributeValue = oWG.LibraryObject.GetWindowsetDimensionAttributeValue(oPAI.Attribute, oWS, oD);
                    }
                    //if MULI - lock dims
                    if (oWS.TipToTipType == TipToTipTypes.Rough || oWS.TipToTipType == TipToTipTypes.WallMeasuresRO || oWS.TipToTipType == TipToTipTypes.Slight || oWS.TipToTipType == TipToTipTypes.ROLocked || oWS.TipToTipType == TipToTipTypes.Loose)
                    {
                        oPAI.Locked = true;
                    }
                    //if not MULI
                    else
                    {
                        oPAI.Locked = oD.Locked;
                    }
                    //Guid must be used rather than string to make sure that even a dimension with similar name can be locked if required by the business rules
                    oPAI.ID  = oD.DimensionID;

                    // The item is added before its alternate attributes and colour are set; those
                    // are then set on the same object.
                    oPCI.AttributePropItems.Add(oPAI);

                    //fill alternate attributes
                    if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                    {
                        System.Collections.Generic.List<PropAttributeItem> oAlternateAttributes = new System.Collections.Generic.List<PropAttributeItem>();
                        foreach (AdditionalAttribute entry in oWG.LibraryObject.GetWindowsetDimensionAdditionalAttributes(oWS, oD))
                        {
                            oAlternateAttributes.Add(new PropAttributeItem(entry.Name, entry.Value));
                        }
                        oPAI.AlternateAttributes = oAlternateAttributes.ToArray();
                    }
                    oPAI.BackGroundColor = WeltaRia.CommonFunctions.GetBackgroundColorForStopType(oD.StopType, oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked);

                    break;
                case QuestionTypes.FreeText:
                    // not implemented
                    break;
                case QuestionTypes.MultiChoiceText:
                    // not implemented
                    break;
            }

            // In a group of several windowsets without custom mulling, overall-size and opening
            // dimensions lock unless the config allows resizing stacked units or the windowset is
            // centre stacked. oPAI is null for the two unhandled types, hence the check.
            if (oWG.WindowSets.Count > 1 && !oWS.CustomMulling)
            {
                if (oD.MeasurementKind == MeasurementTypes.OverallSize || oD.MeasurementKind == MeasurementTypes.Opening)
                {
                    if (!oWG.ParadigmPlusAppConfig.AllowResizingOfStackedUnits && !oWS.CenterStacked)
                    {
                        if (oPAI != null)
                        {
                            oPAI.Locked = true;
                        }
                    }
                }
            }
            
            // Runs last so that the stacked-unit lock is already applied.
            if (oPAI != null && m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty && !oPAI.Locked)
            {
                if (oPAI.Attribute == null || oPAI.Attribute.Trim().Length == 0)
                {
                    m_gFirstUnlockedAndUnansweredOverallAttribute = oPAI.ID;
                }
            }
        }

        private void AddTipToTipDimension(AWindowset oWS, PropCategoryItem oPCI, Dimension oD, WindowSetQuestionTag oWSQT)
        {
            // Builds items the same way as the windowset AddDimension but without tip-to-tip or
            // stacked-unit locking. The lock comes from the dimension alone, which keeps
            // display-only copies locked. The first-unanswered check runs just before each item is
            // added.
            PropAttributeItem oPAI = null;
            string s;
            switch (oD.QuestionType)
            {
                case QuestionTypes.MultiChoiceNumeric:
                    //format answer for display
                    if (oD.CurrentAnswer == null)
                        s = String.Empty;
                    else
                        s = ZALDETIA.CommonLibrary.GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, oD.ConvertUOM, m_oNumericDisplayParameters.FractionTolerance, oD.CurrentAnswer.DisplayName);

                    //add dimension name and current answer to PropControl
                    oPAI = new PropAttributeItem(oD.DisplayName, s);
                    oPAI.Type = PropAttributeType.DropList;
                    oPAI.Tag = oWSQT;
                    oPAI.Locked = oD.Locked;
                    oPAI.ID = oD.DimensionID;
                    //add info link if available
                    if (oD.InfoLinkDefined() && oD.InfoLinkIconDefined())
                    {
                        oPAI.InfoLinkURL = oD.InfoLinkURL;
                        oPAI.InfoLinkIcon = oIDA.ConfiguratorImagesPath + "\\" + oD.InfoLinkIconURL;
                    }

                    //fill alternate values
                    if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                    {
                        oPAI.AlternateAttributeValue = oWG.LibraryObject.GetWindowsetDimensionAttributeValue(oPAI.Attribute, oWS, oD);
                    }
                    //fill alternate attributes
                    if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                    {
                        System.Collections.Generic.List<PropAttributeItem> oAlternateAttributes = new System.Collections.Generic.List<PropAttributeItem>();
                        foreach (AdditionalAttribute entry in oWG.LibraryObject.GetWindowsetDimensionAdditionalAttributes(oWS, oD))
                        {
                            oAlternateAttributes.Add(new PropAttributeItem(entry.Name, entry.Value));
                        }
                        oPAI.AlternateAttributes = oAlternateAttributes.ToArray();
                    }

                    oPAI.BackGroundColor = WeltaRia.CommonFunctions.GetBackgroundColorForStopType(oD.StopType, oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked);

                    //Loads all answers
                    foreach (Answer a in oD.Answers)
                    {
                        if (a.Visible)
                        {
                            PropListAnswer oPLA = new PropListAnswer();
                            oPLA.DisplayName = ZALDETIA.CommonLibrary.GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, oD.ConvertUOM, m_oNumericDisplayParameters.FractionTolerance, a.DisplayName);
                            oPLA.ID = a.ID;
                            oPAI.Values.Add(oPLA);
                        }
                    }

                    if (m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty && !oPAI.Locked)
                    {
                        if (oPAI.Attribute == null || oPAI.Attribute.Trim().Length == 0)
                        {
                            m_gFirstUnlockedAndUnansweredOverallAttribute = oPAI.ID;
                        }
                    }
                    oPCI.AttributePropItems.Add(oPAI);
                    break;
                case QuestionTypes.FreeNumeric:
                    //format answer for display
                    if (oD.Value == -1)
                        s = String.Empty;
                    else
                        s = ZALDETIA.CommonLibrary.GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, oD.ConvertUOM, m_oNumericDisplayParameters.FractionTolerance, oD.Value);

                    //add dimension name and current answer to PropControl
                    oPAI = new PropAttributeItem(oD.DisplayName, s);
                    oPAI.Type = PropAttributeType.EditText;
                    oPAI.Tag = oWSQT;
                    oPAI.Locked = oD.Locked;
                    oPAI.ID = oD.DimensionID;
                    //add info link if available
                    if (oD.InfoLinkDefined() && oD.InfoLinkIconDefined())
                    {
                        oPAI.InfoLinkURL = oD.InfoLinkURL;
                        oPAI.InfoLinkIcon = oIDA.ConfiguratorImagesPath + "\\" + oD.InfoLinkIconURL;
                    }
                    //fill alternate values
                    if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                    {
                        oPAI.AlternateAttributeValue = oWG.LibraryObject.GetWindowsetDimensionAttributeValue(oPAI.Attribute, oWS, oD);
                    }

                    //fill alternate attributes
                    if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                    {
                        System.Collections.Generic.List<PropAttributeItem> oAlternateAttributes = new System.Collections.Generic.List<PropAttributeItem>();
                        foreach (AdditionalAttribute entry in oWG.LibraryObject.GetWindowsetDimensionAdditionalAttributes(oWS, oD))
                        {
                            oAlternateAttributes.Add(new PropAttributeItem(entry.Name, entry.Value));
                        }
                        oPAI.AlternateAttributes = oAlternateAttributes.ToArray();
                    }

                    oPAI.BackGroundColor = WeltaRia.CommonFunctions.GetBackgroundColorForStopType(oD.StopType, oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked);

                    if (m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty && !oPAI.Locked)
                    {
                        if (oPAI.Attribute == null || oPAI.Attribute.Trim().Length == 0)
                        {
                            m_gFirstUnlockedAndUnansweredOverallAttribute = oPAI.ID;
                        }
                    }
                    oPCI.AttributePropItems.Add(oPAI);
                    break;
                case QuestionTypes.FreeText:
                    // not implemented
                    break;
                case QuestionTypes.MultiChoiceText:
                    // not implemented
                    break;
            }
        }

        private void AddWindowGroupDimensions(PropCategoryItem m_oPCIDimension)
        {
            // Builds "Overall Dimensions" from: Measurement Type (first or after the dimensions,
            // by MeasurementTypeMovedUp), the visible group dimensions, the tip-to-tip dimensions,
            // the rough-opening display set and Sizing. The tip-to-tip check below does not test
            // the TipToTip config flag, so a reset of the type to None by the measurement type
            // method, when it runs first, also suppresses those dimensions.
            PropCategoryItem oWGDimCat = new PropCategoryItem("Overall Dimensions");

            if (oWG.ParadigmPlusAppConfig.MeasurementTypeMovedUp)
            {
                this.AddWindowGroupTipToTipMeasurementType(oWGDimCat);
            }

            //Loads the WG Dimensions
            foreach (Dimension oD in m_InterrD.MakeDimensions(oWG))
            {
                if (oD.Visible)
                {
                    WindowGroupQuestionTag oWGQT = new WindowGroupQuestionTag();
                    oWGQT.eType = WindowGroupQuestionEnum.Dimension;
                    oWGQT.oD = oD;
                    this.AddWindowGroupDimension(oWGDimCat, oWGQT);
                }
            }

            //loads TipToTip dimensions
            if (this.oWG.TipToTipType != TipToTipTypes.None &&
                this.oWG.TipToTipVisible &&
                !this.oWG.HasAlignedWithMulls(false))
            {
                this.AddWindowGroupTipToTipDimensions(oWGDimCat, oWG.TipToTipType, false);
            }

            // RO dimensions
            if (this.oWG.TipToTipType != TipToTipTypes.WallMeasuresRO &&
                this.oWG.ParadigmPlusAppConfig.AlwaysShowRODimensions)
            {
                this.AddWindowGroupTipToTipDimensions(oWGDimCat, TipToTipTypes.WallMeasuresRO, true);
            }

            if (!this.oWG.ParadigmPlusAppConfig.MeasurementTypeMovedUp)
            {
                this.AddWindowGroupTipToTipMeasurementType(oWGDimCat);
            }

            //Loads the KeepGrow Values
            if (oWG.KeepGrowVisible)
            {
                // Sizing shows GrowAsNeeded or KeepSize according to GrowSize, and uses the fixed
                // m_gKeepGrowID.
                string s = oWG.GrowSize ? WeltaRia.BusinessLogic.Resources.Strings.GrowAsNeeded : WeltaRia.BusinessLogic.Resources.Strings.KeepSize;
                PropAttributeItem oGrowSizePAI = new PropAttributeItem(WeltaRia.BusinessLogic.Resources.Strings.Sizing, s);
                oGrowSizePAI.ID = m_gKeepGrowID;
                oGrowSizePAI.Type = PropAttributeType.DropList;
                oGrowSizePAI.Values.Add(WeltaRia.BusinessLogic.Resources.Strings.GrowAsNeeded);
                oGrowSizePAI.Values.Add(WeltaRia.BusinessLogic.Resources.Strings.KeepSize);
                WindowGroupQuestionTag oWSQT = new WindowGroupQuestionTag();
                oWSQT.eType = WindowGroupQuestionEnum.Sizing;
                oGrowSizePAI.Tag = oWSQT;
                if (m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty && !oGrowSizePAI.Locked)
                {
                    if (oGrowSizePAI.Attribute == null || oGrowSizePAI.Attribute.Trim().Length == 0)
                    {
                        m_gFirstUnlockedAndUnansweredOverallAttribute = oGrowSizePAI.ID;
                    }
                }
                oWGDimCat.AttributePropItems.Add(oGrowSizePAI);
            }

            // Added as a sub-category with a group bar only when it has items.
            if (oWGDimCat.AttributePropItems.Count != 0)
            {
                //adds the WGDim to the windowSets
                oWGDimCat.DrawGroupBar = true;
                m_oPCIDimension.AddSubCategory(oWGDimCat);
            }
        }

        private void AddWindowGroupDimension(PropCategoryItem oDimCat, WindowGroupQuestionTag oWGQT)
        {
            string s;
            PropAttributeType oType = PropAttributeType.StaticText;
            ArrayList oValues = new ArrayList();
            bool Readonly = false;

            //format answer for display
            s = PropControlHelper.GetDimensionAnswerString(oWGQT.oD, m_sMixedAnswerLabel, false, oValues, ref oType, ref Readonly, m_oNumericDisplayParameters);

            if (!Readonly)
            {
                string sDimName = oWGQT.oD.DisplayName;
                
                //add dimension name and current answer to PropControl
                PropAttributeItem oDimensionPAI = new PropAttributeItem(sDimName, s);
                oDimensionPAI.Type = oType;
                oDimensionPAI.Values = oValues;
                oDimensionPAI.Tag = oWGQT;
                //add info link if available
                if (oWGQT.oD.InfoLinkDefined() && oWGQT.oD.InfoLinkIconDefined())
                {
                    oDimensionPAI.InfoLinkURL = oWGQT.oD.InfoLinkURL;
                    oDimensionPAI.InfoLinkIcon = oIDA.ConfiguratorImagesPath + "\\" + oWGQT.oD.InfoLinkIconURL;
                }

                //fill alternate values
                if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                {
                    oDimensionPAI.AlternateAttributeValue = oWG.LibraryObject.GetWindowGroupDimensionAttributeValue(oDimensionPAI.Attribute, oWG, oWGQT.oD);
                }
                //fill alternate attributes
                if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                {
                    System.Collections.Generic.List<PropAttributeItem> oAlternateAttributes = new System.Collections.Generic.List<PropAttributeItem>();
                    foreach (AdditionalAttribute entry in oWG.LibraryObject.GetWindowGroupDimensionAdditionalAttributes(oWG, oWGQT.oD))
                    {
                        oAlternateAttributes.Add(new PropAttributeItem(entry.Name, entry.Value));
                    }
                    oDimensionPAI.AlternateAttributes = oAlternateAttributes.ToArray();
                }

                // Ordinary group dimensions lock for Rough, WallMeasuresRO, Loose, Slight and
                // ROLocked. Tip-to-tip copies keep their own lock, so display-only copies stay
                // locked.
                if (oWGQT.eType != WindowGroupQuestionEnum.TipToTipDimension)
                {
                    if (oWG.TipToTipType == TipToTipTypes.Rough || oWG.TipToTipType == TipToTipTypes.WallMeasuresRO || oWG.TipToTipType == TipToTipTypes.Loose || oWG.TipToTipType == TipToTipTypes.Slight || oWG.TipToTipType == TipToTipTypes.ROLocked)
                    {
                        oDimensionPAI.Locked = true;
                    }
                    else
                    {
                        oDimensionPAI.Locked = oWGQT.oD.Locked;
                    }
                }
                else
                {
                    oDimensionPAI.Locked = oWGQT.oD.Locked;
                }

                // Only the first item for a dimension ID receives that ID. A repeat in the same
                // rebuild keeps its default ID.
                if (!m_lUsedDimensionIDs.ContainsKey(oWGQT.oD.DimensionID))
                {
                    oDimensionPAI.ID = oWGQT.oD.DimensionID;
                    m_lUsedDimensionIDs.Add(oWGQT.oD.DimensionID, null);
                }
                oDimensionPAI.BackGroundColor = WeltaRia.CommonFunctions.GetBackgroundColorForStopType(oWGQT.oD.StopType, oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oDimensionPAI.Locked);
                // Only unlocked items with a blank displayed answer can become the overall
                // first-unanswered item.
                if (m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty && !oDimensionPAI.Locked)
                {
                    if (oDimensionPAI.Attribute == null || oDimensionPAI.Attribute.Trim().Length == 0)
                    {
                        m_gFirstUnlockedAndUnansweredOverallAttribute = oDimensionPAI.ID;
                    }
                }
                oDimCat.AttributePropItems.Add(oDimensionPAI);

            }
        }

        private void AddWindowGroupTipToTipMeasurementType(PropCategoryItem oWGDimCat)
        {
            // Shown when TipToTip is enabled, the setting is visible and the group is not aligned
            // with mulls. Unlike the windowset version, the windowset count is not checked.
            if (this.oWG.ParadigmPlusAppConfig.TipToTip &&
                this.oWG.TipToTipVisible &&
                !this.oWG.HasAlignedWithMulls(false))
            {
                PropAttributeItem oTTPAI = new PropAttributeItem("Measurement Type",
                    oWG.ParadigmPlusAppConfig.TipToTipTypesWrapper.GetName(oWG.TipToTipType));
                oTTPAI.ID = m_gTipToTipID;
                oTTPAI.Type = PropAttributeType.DropList;
                // The choices come from the measurement entry types available for the group, with
                // no windowset passed.
                foreach (string s in BusinessLogicQandA.GetAvailableMeasurementEntryTypesDisplayNames(oWG, null, oWG.ParadigmPlusAppConfig.TipToTipTypesWrapper))
                {
                    oTTPAI.Values.Add(s);
                }
                WindowGroupQuestionTag oWGQT = new WindowGroupQuestionTag();
                oWGQT.eType = WindowGroupQuestionEnum.TipToTip;
                oWGQT.oD = null;
                oTTPAI.Tag = oWGQT;
                if (m_gFirstUnlockedAndUnansweredOverallAttribute == Guid.Empty && !oTTPAI.Locked)
                {
                    if (oTTPAI.Attribute == null || oTTPAI.Attribute.Trim().Length == 0)
                    {
                        m_gFirstUnlockedAndUnansweredOverallAttribute = oTTPAI.ID;
                    }
                }
                oWGDimCat.AttributePropItems.Add(oTTPAI);
            }
            else
            {
                //makes sure that if there are no tip to tips that 
                this.oWG.TipToTipType = TipToTipTypes.None;
            }
        }

        private void AddWindowGroupTipToTipDimensions(PropCategoryItem oDimCat, TipToTipTypes TipToTipType, bool DisplayOnly)
        {
            DimensionList oInputDimList = new DimensionList();
            foreach (Dimension oD in oWG.Dimensions)
            {
                if (oD.Visible && oD.QuestionType == QuestionTypes.FreeNumeric)
                {
                    oInputDimList.Add(oD);
                }
            }
            DimensionList oOutputDimList = new DimensionList();

            // The group's tip-to-tip copies count upward from 0 through GetMyDimensionID and
            // alTipToTipDimensionIDs; three inputs use offsets 0, 1 and 2. Display-only copies get
            // Guid.Empty and a lock instead.
            int iDimensionOffset = 0;
            foreach (Dimension oD in oInputDimList)
            {
                Dimension oDNew = (Dimension)oD.Clone();
                oDNew.DimensionID = WeltaRia.BusinessLogic.BusinessLogicQandA.GetMyDimensionID(iDimensionOffset, alTipToTipDimensionIDs);
                oDNew.QuestionType = QuestionTypes.FreeNumeric;
                oDNew.Answers.Clear();
                oDNew.DisplayName = oWG.ParadigmPlusAppConfig.TipToTipTypesWrapper.GetName(TipToTipType) + " " + oDNew.DisplayName;
                if (DisplayOnly)
                {
                    oDNew.DimensionID = Guid.Empty;
                    oDNew.Locked = true;
                }
                oOutputDimList.Add(oDNew);
                iDimensionOffset++;
            }

            // The group fills the output copies from the inputs for the chosen type before they
            // become items.
            oWG.GetTipToTipFromFrame(oInputDimList, oOutputDimList, TipToTipType);

            foreach (Dimension oD in oOutputDimList)
            {
                WindowGroupQuestionTag oWGQT = new WindowGroupQuestionTag();
                if (DisplayOnly)
                {
                    oWGQT.eType = WindowGroupQuestionEnum.TipToTipDisplayOnly;
                }
                else
                {
                    oWGQT.eType = WindowGroupQuestionEnum.TipToTipDimension;
                }
                oWGQT.oD = oD;
                this.AddWindowGroupDimension(oDimCat, oWGQT);
            }
        }

        private void AddAdditional()
        {
            // The Mirror item appears only when the window is not always mirrored, has no subunit
            // type, graphic DEC mode is off and the windowset is more than one unit wide. It shows
            // the held mirror choice, which OnPropChanged updates after Mirror edits.
            if (!oW.AllwaysMirror && oW.SubUnitType == SubUnitTypes.NotSpecified && !oWG.ParadigmPlusAppConfig.UseGraphicDec && oWS.NumberWide > 1)
            {
                string sf = (fMirrorHold) ? "Yes" : "No";
                PropCategoryItem m_oPCIAdditional = new PropCategoryItem(WeltaRia.DEC.DECResources.Strings.Additional);
                m_oPCIAdditional.Visible = ShowQuestions;

                PropAttributeItem m_oMirrorPAI = new PropAttributeItem("Mirror", sf);
                m_oMirrorPAI.Type = PropAttributeType.DropList;
                m_oMirrorPAI.Values.Add("No");
                m_oMirrorPAI.Values.Add("Yes");
                // gIDMirror is created once per control, so the Mirror item keeps its ID across
                // rebuilds.
                m_oMirrorPAI.ID = gIDMirror;
                WindowQuestionTag oWQT = new WindowQuestionTag();
                oWQT.eType = WindowQuestionType.Mirror;
                oWQT.oQ = null;
                oWQT.oW = oW;
                oWQT.oAL = null;
                oWQT.oD = null;
                m_oMirrorPAI.Tag = oWQT;
                if (m_gFirstUnlockedWindowAttribute == Guid.Empty && !m_oMirrorPAI.Locked)
                {
                    m_gFirstUnlockedWindowAttribute = m_oMirrorPAI.ID;
                }
                	
                m_oPCIAdditional.AttributePropItems.Add(m_oMirrorPAI);
                propControl1.AddCategory(m_oPCIAdditional);
            }
        }

        private void AddStartX(PropCategoryItem oDimCat)
        {
            // Shown only when the window asks for StartX. With a container it becomes a
            // sub-category; with null it becomes a top-level category. Its ID is the fixed
            // m_gStartXID.
            if (oW.ShowStartXInDec)
            {
                PropCategoryItem oStartXPCI = new PropCategoryItem("StartX");
                PropAttributeItem oStartXPAI = new PropAttributeItem("StartX", oW.StartX.ToString());
                oStartXPAI.ID = m_gStartXID;
                oStartXPAI.Type = PropAttributeType.EditText;
                WindowQuestionTag oWQT = new WindowQuestionTag();
                oWQT.eType = WindowQuestionType.StartX;
                oStartXPAI.Tag = oWQT;
                if (m_gFirstUnlockedWindowAttribute == Guid.Empty && !oStartXPAI.Locked)
                {
                    m_gFirstUnlockedWindowAttribute = oStartXPAI.ID;
                }
                oStartXPCI.AttributePropItems.Add(oStartXPAI);
                
                if (oDimCat != null)
                {
                    oDimCat.AddSubCategory(oStartXPCI);
                }
                else
                {
                    propControl1.AddCategory(oStartXPCI);
                }
            }
        }

        private void AddFacing(PropCategoryItem oDimCat)
        {
            // Needs ShowFacing and a supported facing. The drop list holds Left and Right as their
            // enum text, matching the displayed value, and uses the fixed m_gFacingID.
            if (oW.ShowFacing && oW.Facing != FacingTypes.NotSupported)
            {
                PropCategoryItem oFacingPCI = new PropCategoryItem("Facing");
                PropAttributeItem oFacingPAI = new PropAttributeItem("Facing", oW.Facing.ToString());
                oFacingPAI.ID = m_gFacingID;
                oFacingPAI.Type = PropAttributeType.DropList;
                oFacingPAI.Values.Add(FacingTypes.Left.ToString());
                oFacingPAI.Values.Add(FacingTypes.Right.ToString());
                WindowQuestionTag oWQT = new WindowQuestionTag();
                oWQT.eType = WindowQuestionType.Facing;
                oFacingPAI.Tag = oWQT;
                if (m_gFirstUnlockedWindowAttribute == Guid.Empty && !oFacingPAI.Locked)
                {
                    m_gFirstUnlockedWindowAttribute = oFacingPAI.ID;
                }
                oFacingPCI.AttributePropItems.Add(oFacingPAI);
                
                if (oDimCat != null)
                {
                    oDimCat.AddSubCategory(oFacingPCI);
                }
                else
                {
                    propControl1.AddCategory(oFacingPCI);
                }
            }
        }

        private void AddGrilles()
        {
            // Does nothing unless the business logic reports the grilles as visible. The category
            // is named after the window's grille question group when there is one, otherwise
            // "Grilles", and it is added only when it has items. It holds the grille type item and
            // the chosen type's questions, the pattern item, the chosen pattern's and each glass's
            // questions, and a Connection Points button.
            if (BusinessLogicQandA.AreGrillesVisible(oW))
            {
                PropCategoryItem oGrilleDesignCategory;
                if (oW != null &&
                    oW.GrilleQuestionGroup != null)
                {
                    oGrilleDesignCategory = new PropCategoryItem(oW.GrilleQuestionGroup.Name);
                    oGrilleDesignCategory.Expanded = oW.GrilleQuestionGroup.CurrentState == ExpandedState.Expanded;

                    if (oW.GrilleQuestionGroup.InfoLinkDefined() &&
                        oW.GrilleQuestionGroup.InfoLinkIconDefined())
                    {
                        oGrilleDesignCategory.InfoLinkURL = oW.GrilleQuestionGroup.InfoLinkURL;
                        oGrilleDesignCategory.InfoLinkIcon = oIDA.ConfiguratorImagesPath + "\\" + oW.GrilleQuestionGroup.InfoLinkIconURL;

                        if (oW.GrilleQuestionGroup.InfoLinkToolTipMessageDefined())
                        {
                            oGrilleDesignCategory.InfoLinkMessage = oW.GrilleQuestionGroup.InfoLinkToolTipMessage;
                        }
                    }
                }
                else
                {
                    oGrilleDesignCategory = new PropCategoryItem("Grilles");
                }
                oGrilleDesignCategory.Visible = ShowQuestions;

                // Current grille type text: the chosen type's name, otherwise the question's
                // none-selected text, otherwise "None".
                string s = "";
                AGrilleApp oGrilleApp = null;
                if (oW.Grilleapp != null)
                {
                    s = oW.Grilleapp.DisplayName;
                    oGrilleApp = oW.Grilleapp;
                }
                else if (oW != null && oW.GrilleQuestionGroup != null && oW.GrilleQuestionGroup.GrilleTypeQuestion != null)
                {
                    s = oW.GrilleQuestionGroup.GrilleTypeQuestion.NoneSelectedName;
                }
                else
                {
                    s = "None";
                }
                PropAttributeItem oPAI;
                if (oW != null && oW.GrilleQuestionGroup != null)
                {
                    oPAI = new PropAttributeItem(oW.GrilleQuestionGroup.GrilleTypeQuestion.DisplayName, s);
                    if (oW.GrilleQuestionGroup.GrilleTypeQuestion.InfoLinkDefined() && oW.GrilleQuestionGroup.GrilleTypeQuestion.InfoLinkIconDefined())
                    {
                        oPAI.InfoLinkURL = oW.GrilleQuestionGroup.GrilleTypeQuestion.InfoLinkURL;
                        oPAI.InfoLinkIcon = oIDA.ConfiguratorImagesPath + "\\" + oW.GrilleQuestionGroup.GrilleTypeQuestion.InfoLinkIconURL;
                    }
                }
                else
                {
                    oPAI = new PropAttributeItem("Grille Type", s);
                }
                oPAI.Type = PropAttributeType.DropList;
                oPAI.BackGroundColor = WeltaRia.CommonFunctions.GetBackgroundColorForStopType(oW != null && oW.GrilleQuestionGroup != null ? oW.GrilleQuestionGroup.GrilleTypeQuestion.StopType : ZALDETIA.CommonLibrary.StopTypeEnum.None, oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked);
                foreach (AGrilleApp oGA in oW.AllGrilleApps)
                {
                    if (oGA.Visible)
                    {
                        oPAI.Values.Add(oGA.DisplayName);
                        oPAI.ID = oGA.ID;
                    }
                }

                WindowQuestionTag oWQT = new WindowQuestionTag();
                oWQT.eType = WindowQuestionType.GrilleApp;
                oWQT.oQ = null;
                oWQT.oW = oW;
                oWQT.oAL = null;
                oWQT.oD = null;
                oPAI.Tag = oWQT;
                // The grille type item is added only when its question is visible. Each of the
                // chosen type's questions is added only when flagged ShowInDEC and Visible.
                if (oW == null || (oW.GrilleQuestionGroup != null && oW.GrilleQuestionGroup.GrilleTypeQuestion.Visible))
                {
                    if (m_gFirstUnlockedWindowAttribute == Guid.Empty && !oPAI.Locked)
                    {
                        m_gFirstUnlockedWindowAttribute = oPAI.ID;
                    }
                    oGrilleDesignCategory.AttributePropItems.Add(oPAI);
                }

                if (oGrilleApp != null)
                {
                    foreach (Question oQ in oGrilleApp.Questions)
                    {
                        if (oQ.ShowInDEC && oQ.Visible)
                        {
                            oWQT = new WindowQuestionTag();
                            oWQT.eType = WindowQuestionType.GrilleAppQuestion;
                            oWQT.oW = oW;
                            oWQT.oQ = oQ;
                            AddQuestion(oQ, oWQT, oGrilleDesignCategory, false);
                        }
                    }
                }

                // The grille pattern item follows the same rules as the grille type item, using
                // the pattern question and the window's pattern list.
                s = "";
                AGrillePattern oGrillePattern = null;
                if (oW.Grillepattern != null)
                {
                    oGrillePattern = oW.Grillepattern;
                    s = oGrillePattern.DisplayName;
                }
                else if (oW.GrilleQuestionGroup != null)
                {
                    s = oW.GrilleQuestionGroup.GrillePatternQuestion.NoneSelectedName;
                }
                else
                {
                    s = "None";
                }
                if (oW != null && oW.GrilleQuestionGroup != null)
                {
                    oPAI = new PropAttributeItem(oW.GrilleQuestionGroup.GrillePatternQuestion.DisplayName, s);
                    if (oW.GrilleQuestionGroup.GrillePatternQuestion.InfoLinkDefined() && oW.GrilleQuestionGroup.GrillePatternQuestion.InfoLinkIconDefined())
                    {
                        oPAI.InfoLinkURL = oW.GrilleQuestionGroup.GrillePatternQuestion.InfoLinkURL;
                        oPAI.InfoLinkIcon = oIDA.ConfiguratorImagesPath + "\\" + oW.GrilleQuestionGroup.GrillePatternQuestion.InfoLinkIconURL;
                    }
                }
                else
                {
                    oPAI = new PropAttributeItem("Grille Pattern", s);
                }
                oPAI.Type = PropAttributeType.DropList;

                if (m_bGrillePatternBackgroundIndication)
                {
                    oPAI.BackGroundColor = System.Drawing.Color.SkyBlue;
                }

                oPAI.BackGroundColor = WeltaRia.CommonFunctions.GetBackgroundColorForStopType(oW != null && oW.GrilleQuestionGroup != null ? oW.GrilleQuestionGroup.GrillePatternQuestion.StopType : ZALDETIA.CommonLibrary.StopTypeEnum.None, oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked);
                foreach (AGrillePattern oGP in oW.AllGrillePatterns)
                {
                    if (oGP.Visible)
                    {
                        oPAI.Values.Add(oGP.DisplayName);
                        oPAI.ID = oGP.ID;
                    }
                }
                oWQT = new WindowQuestionTag();
                oWQT.eType = WindowQuestionType.GrillePattern;
                oWQT.oQ = null;
                oWQT.oW = oW;
                oWQT.oAL = null;
                oWQT.oD = null;
                oPAI.Tag = oWQT;
                if (oW != null && oW.GrilleQuestionGroup != null && oW.GrilleQuestionGroup.GrillePatternQuestion.Visible)
                {
                    if (m_gFirstUnlockedWindowAttribute == Guid.Empty && !oPAI.Locked)
                    {
                        m_gFirstUnlockedWindowAttribute = oPAI.ID;
                    }
                    oGrilleDesignCategory.AttributePropItems.Add(oPAI);
                }

                if (oGrillePattern != null)
                {
                    foreach (Question oQ in oGrillePattern.Questions)
                    {
                        if (oQ.ShowInDEC && oQ.Visible)
                        {
                            oWQT = new WindowQuestionTag();
                            oWQT.eType = WindowQuestionType.GrillePatternQuestion;
                            oWQT.oW = oW;
                            oWQT.oQ = oQ;
                            AddQuestion(oQ, oWQT, oGrilleDesignCategory, false);
                        }
                    }

                    // Glass questions are listed only when a pattern is chosen, and they use the
                    // GrillePatternQuestion tag type.
                    foreach (Glass oG in oW.glass)
                    {
                        foreach (Question oQ in oG.Questions)
                        {
                            if (oQ.ShowInDEC && oQ.Visible)
                            {
                                oWQT = new WindowQuestionTag();
                                oWQT.eType = WindowQuestionType.GrillePatternQuestion;
                                oWQT.oW = oW;
                                oWQT.oQ = oQ;
                                AddQuestion(oQ, oWQT, oGrilleDesignCategory, false);
                            }
                        }
                    }
                }

                // SetupSteps runs before connection points are queried. OnButtonClick repeats it
                // before reading the points.
                oW.GrilleEngine.SetupSteps();

                if (oW.GrilleEngine.HasConnectionPointsWindow(oW))
                {
                    oPAI = new PropAttributeItem("Connection Points", "");
                    oPAI.Type = PropAttributeType.CustomA;
                    oWQT = new WindowQuestionTag();
                    oWQT.eType = WindowQuestionType.GrilleConnectionPoints;
                    oWQT.oQ = null;
                    oWQT.oW = oW;
                    oWQT.oAL = null;
                    oWQT.oD = null;
                    oPAI.Tag = oWQT;
                    if (m_gFirstUnlockedWindowAttribute == Guid.Empty && !oPAI.Locked)
                    {
                        m_gFirstUnlockedWindowAttribute = oPAI.ID;
                    }
                    oGrilleDesignCategory.AttributePropItems.Add(oPAI);
                }

                if (oGrilleDesignCategory.AttributePropItems.Count != 0)
                {
                    propControl1.AddCategory(oGrilleDesignCategory);
                }
            }
        }

    	private void AddApplyImage()
    	{
            // Shown when the business logic allows applied images for the window and its units.
            // Adds a select button, a remove button and a locked static item showing the current
            // path, which may be the mixed-answer label. Being locked, the path item never becomes
            // the first unlocked item.
            WindowList oSourceWindows = BusinessLogicQandA.GetFlatWindowList(oW);
            if (BusinessLogicQandA.ShowApplyImage(oSourceWindows))
            {
                string s = BusinessLogicQandA.GetAppliedImagePath(oSourceWindows, m_sMixedAnswerLabel);
                PropCategoryItem oApplyImagePCI = new PropCategoryItem(APPLY_IMAGE_CATEGORY_LABEL);
                PropAttributeItem oPAI;
                WindowQuestionTag oWQT;

                oApplyImagePCI.Visible = ShowQuestions;

                // Add Select Image
                oPAI = new PropAttributeItem(APPLY_IMAGE_LABEL, "");
                oPAI.Type = PropAttributeType.CustomA;
                oWQT = new WindowQuestionTag();
                oWQT.eType = WindowQuestionType.ApplyImage;
                oWQT.oQ = null;
                oWQT.oW = oW;
                oWQT.oAL = null;
                oWQT.oD = null;
                oPAI.Tag = oWQT;
                if (m_gFirstUnlockedWindowAttribute == Guid.Empty && !oPAI.Locked)
                {
                    m_gFirstUnlockedWindowAttribute = oPAI.ID;
                }
                oApplyImagePCI.AttributePropItems.Add(oPAI);

                // Add Reset Image
                oPAI = new PropAttributeItem(APPLY_IMAGE_RESET_LABEL, "");
                oPAI.Type = PropAttributeType.CustomA;
                oWQT = new WindowQuestionTag();
                oWQT.eType = WindowQuestionType.ResetAppliedImage;
                oWQT.oQ = null;
                oWQT.oW = oW;
                oWQT.oAL = null;
                oWQT.oD = null;
                oPAI.Tag = oWQT;
                if (m_gFirstUnlockedWindowAttribute == Guid.Empty && !oPAI.Locked)
                {
                    m_gFirstUnlockedWindowAttribute = oPAI.ID;
                }
                oApplyImagePCI.AttributePropItems.Add(oPAI);

                // Add Display Path
                oPAI = new PropAttributeItem(APPLY_IMAGE_PATH_LABEL, s);
                oPAI.Type = PropAttributeType.StaticText;
                oPAI.Locked = true;
                if (m_gFirstUnlockedWindowAttribute == Guid.Empty && !oPAI.Locked)
                {
                    m_gFirstUnlockedWindowAttribute = oPAI.ID;
                }
                oApplyImagePCI.AttributePropItems.Add(oPAI);

                propControl1.AddCategory(oApplyImagePCI);
            }
        }
    
        public void GotoFirstUnlockedControl()
        {
            // Skips the grid call during disposal, like the select methods.
            if (!this.Disposing)
            {
                propControl1.GotoFirstUnlockedControl();
            }
        }

        /// <summary>The add question method.</summary>
        /// <param name="oQ">The o q.</param>
        /// <param name="oWQT">The o w q t.</param>
        /// <param name="oPCI">The o p c i.</param>
        private void AddQuestion(Question oQ, WindowQuestionTag oWQT, PropCategoryItem oPCI, bool Common)
        {
            // The helper sets the display text, item type, list values and whether the question is
            // read-only. A read-only question gets no item.
            string slAnswer;
            bool Readonly = false;
            PropAttributeType oType = PropAttributeType.StaticText;
            ArrayList oValues = new ArrayList();

            //format the answer for display
            slAnswer = PropControlHelper.GetQuestionAnswerString(oQ, m_sMixedAnswerLabel, Common, oValues, ref oType, ref Readonly, m_oNumericDisplayParameters);

            if (!Readonly)
            {
                string sQuestionName = oQ.DisplayName;
                // When a question needs all units selected and the windowset has more than one
                // window question with its backend name, the item is locked and gets the all-units
                // suffix. Otherwise a non-common question locked at the common layer gets the
                // common-lock suffix.
                bool groupLock = false;

                //add warning message if oQ is selectable subunit
                if (oQ.RequireAllUnitsInWindowSetSelected && oWS.WindowQuestionCount(oQ.BackendName, false) > 1)//uses non common count in case a common is set to require all units
                {
                    groupLock = true;
                    sQuestionName += WeltaRia.DEC.WindowQuestionControlB.sAllUnitsRequired;
                }
                else
                {
                    //add warning message if oQ is locked from common layer
                    if (!Common && oQ.Locked && oQ.CommonLocked == CommonLock.Locked)
                    {
                        sQuestionName += WeltaRia.DEC.WindowQuestionControlB.sLockedName;
                    }
                }

                //add Question name and current answer to PropControl
                PropAttributeItem oQuestionPAI = new PropAttributeItem(sQuestionName, slAnswer);
                oQuestionPAI.Tag = oWQT;
                oQuestionPAI.Type = oType;
                oQuestionPAI.Locked = oQ.Locked || groupLock;
                oQuestionPAI.Values = oValues;
                //add info link if available
                if (oQ.InfoLinkDefined() && oQ.InfoLinkIconDefined())
                {
                    oQuestionPAI.InfoLinkURL = oQ.InfoLinkURL;
                    oQuestionPAI.InfoLinkIcon = oIDA.ConfiguratorImagesPath + "\\" + oQ.InfoLinkIconURL;
                }

                //fill alternate values
                if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                {
                    oQuestionPAI.AlternateAttributeValue = oWG.LibraryObject.GetWindowQuestionAttributeValue(oQuestionPAI.Attribute, oW, oQ);
                }
                //fill alternate attributes
                if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                {
                    System.Collections.Generic.List<PropAttributeItem> oAlternateAttributes = new System.Collections.Generic.List<PropAttributeItem>();
                    foreach (AdditionalAttribute entry in oWG.LibraryObject.GetWindowQuestionAdditionalAttributes(oW, oQ))
                    {
                        oAlternateAttributes.Add(new PropAttributeItem(entry.Name, entry.Value));
                    }
                    oQuestionPAI.AlternateAttributes = oAlternateAttributes.ToArray();
                }

                // Only the first item for a question ID takes that ID. Repeats in the same rebuild
                // keep their default ID.
                if (!m_lUsedQuestionIDs.ContainsKey(oQ.QuestionID))
                {
                    oQuestionPAI.ID = oQ.QuestionID;
                    m_lUsedQuestionIDs.Add(oQ.QuestionID, null);
                }
                oQuestionPAI.BackGroundColor = WeltaRia.CommonFunctions.GetBackgroundColorForStopType(oQ.StopType, oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oQuestionPAI.Locked);
                // Unlike the overall helpers, the first unlocked window item is recorded whether
                // or not it has an answer.
                if (m_gFirstUnlockedWindowAttribute == Guid.Empty && !oQuestionPAI.Locked)
                {
                    m_gFirstUnlockedWindowAttribute = oQuestionPAI.ID;
                }
                oPCI.AttributePropItems.Add(oQuestionPAI);
            }
        }

        /// <summary>
        /// One map per mull group, from question ID to a generated item ID; the room comment uses
        /// the mull group ID as its key. The maps are never cleared, so the same pair gets the same
        /// ID on every rebuild.
        /// </summary>
        private Dictionary<Guid, Dictionary<Guid, Guid>> m_dctWrappingPropIDs = new Dictionary<Guid, Dictionary<Guid, Guid>>();

        /// <summary>
        /// Category IDs use the same scheme, keyed by question group ID, or by the room item's ID
        /// for the Line Item category.
        /// </summary>
        private Dictionary<Guid, Dictionary<Guid, Guid>> m_dctWrappingCatIDs = new Dictionary<Guid, Dictionary<Guid, Guid>>();

        private void AddWrapQuestions(WindowList SourceWindows)
        {
            // Wrapping questions appear only when the config asks and the source windows cover the
            // whole group: the number of non-subunit windows in the flat list must equal the total
            // window count of all windowsets. Windowsets with 2 and 1 windows give 3, so a flat
            // list with 3 non-subunit windows shows them and one with 2 does not.
            if ((oWG != null) && (oWG.ParadigmPlusAppConfig.ShowWrappingQuestionsWithAllUnits))
            {
                int iWindowCount = 0;
                int iSourceWindowCount = 0;
                
                foreach (AWindowset oWS in oWG.WindowSets)
                {
                    iWindowCount += oWS.Windows.Count;
                }
                
                foreach (AWindow oW in SourceWindows)
                {
                    if (!oW.IsSubUnit)
                    {
                        iSourceWindowCount++;
                    }
                }

                if (iWindowCount == iSourceWindowCount)
                {
                    for (int iMullIndex = 0; iMullIndex < oWG.mullWindowGroups.Count; iMullIndex++)
                    {
                        AMullWindowGroup oMWG = oWG.mullWindowGroups[iMullIndex];

                        PropCategoryItem oMuilGroupCategory = null;
                        // With more than one mull group, each group's categories go under "Mull
                        // Group n", numbered from 1, with group bars. With a single group they are
                        // added at top level.
                        if (oWG.mullWindowGroups.Count > 1)
                        {
                            oMuilGroupCategory = new PropCategoryItem("Mull Group " + (iMullIndex + 1).ToString());
                        }
                        foreach (QuestionGroup oQG in oMWG.WrappingDLL.QuestionGroups)
                        {
                            PropCategoryItem oPCI = new PropCategoryItem(oQG.Name);
                            // The category ID comes from the wrapping map, so it stays the same
                            // across rebuilds.
                            oPCI.ID = GetWrappingCatID(oMWG.ID, oQG.ID);

                            if (oWG.mullWindowGroups.Count > 1)
                            {
                                oPCI.DrawGroupBar = true;
                            }
                            if (oQG.InfoLinkDefined() &&
                                oQG.InfoLinkIconDefined())
                            {
                                oPCI.InfoLinkURL = oQG.InfoLinkURL;
                                oPCI.InfoLinkIcon = oIDA.ConfiguratorImagesPath + "\\" + oQG.InfoLinkIconURL;

                                if (oQG.InfoLinkToolTipMessageDefined())
                                {
                                    oPCI.InfoLinkMessage = oQG.InfoLinkToolTipMessage;
                                }
                            }

                            // Only visible questions are added. Their tags carry the mull group ID
                            // so OnPropChanged can find the group again.
                            foreach (Question oQ in oQG.Questions.VisibleQuestions)
                            {
                                WeltaRia.Wrap.WrapQuestionControlB.WrapQuestionTag oWQT = 
                                    new WeltaRia.Wrap.WrapQuestionControlB.WrapQuestionTag();
                                oWQT.gMullWindowGroupID = oMWG.ID;
                                oWQT.oQ = oQ;
                                oWQT.oQG = oQG;
                                oWQT.IsRoomComment = false;
                                AddWrapQuestion(oQ, oWQT, oPCI, iMullIndex);
                            }
                            if (oPCI.AttributePropItems.Count != 0)
                            {
                                if (oWG.mullWindowGroups.Count > 1)
                                {
                                    oMuilGroupCategory.AddSubCategory(oPCI);
                                }
                                else
                                {
                                    this.propControl1.AddCategory(oPCI);
                                }
                            }
                        }

                        // The Line Item room comment field is added unless the config lets PK set
                        // it or hides it. Its title and length limit come from the config.
                        if (!oWG.ParadigmPlusAppConfig.LetPKSetCommentRoomField &&
                            !oWG.ParadigmPlusAppConfig.HideCommentRoomField)
                        {
                            PropCategoryItem oPCI = new PropCategoryItem("Line Item");

                            if (oWG.mullWindowGroups.Count > 1)
                            {
                                oPCI.DrawGroupBar = true;
                            }

                            PropAttributeItem oPAI_Room = 
                                new PropAttributeItem(oWG.ParadigmPlusAppConfig.CommentRoomFieldTitle, oMWG.CommonDLL.CommentRoomField);
                            // The mull group ID serves as the question key for the room item. The
                            // category ID is then keyed on the room item's ID.
                            oPAI_Room.ID = GetWrappingPropID(oMWG.ID, oMWG.ID);
                            oPCI.ID = GetWrappingCatID(oMWG.ID, oPAI_Room.ID);
                            oPAI_Room.DataType = PropDataType.Character;
                            oPAI_Room.Type = PropAttributeType.EditText;
                            oPAI_Room.MaxLength = oWG.ParadigmPlusAppConfig.CommentRoomFieldLength;
                            WeltaRia.Wrap.WrapQuestionControlB.WrapQuestionTag oWQT = 
                                new WeltaRia.Wrap.WrapQuestionControlB.WrapQuestionTag();
                            oWQT.gMullWindowGroupID = oMWG.ID;
                            oWQT.IsRoomComment = true;
                            oPAI_Room.Tag = oWQT;
                            oPCI.AttributePropItems.Add(oPAI_Room);

                            if (oWG.mullWindowGroups.Count > 1)
                            {
                                oMuilGroupCategory.AddSubCategory(oPCI);
                            }
                            else
                            {
                                this.propControl1.AddCategory(oPCI);
                            }
                        }
                        if (oWG.mullWindowGroups.Count > 1)
                        {
                            this.propControl1.AddCategory(oMuilGroupCategory);
                        }
                    }
                }
            }
        }

        private void AddWrapQuestion(Question oQ, WeltaRia.Wrap.WrapQuestionControlB.WrapQuestionTag oWQT, PropCategoryItem oPCI, int mullIndex)
        {
            string slAnswer;
            PropAttributeType oType = PropAttributeType.EditText;
            ArrayList oValues = new ArrayList();

            // Builds the item by question type. Multi-choice numeric becomes a drop list of
            // visible answers with unit conversion. Free numeric becomes edit text, with -1 shown
            // as empty. Multi-choice text becomes a drop list of visible answers without
            // conversion. Free text becomes edit text. Any other type returns without adding an
            // item.
            switch (oQ.QuestionType)
            {
                // MS Q's
                case QuestionTypes.MultiChoiceNumeric:

                    oType = PropAttributeType.DropList;

                    if (oQ.CurrentAnswer == null)
                    {
                        slAnswer = string.Empty;
                    }
                    else
                    {
                        slAnswer = ZALDETIA.CommonLibrary.GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, 
                            m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, 
                            oQ.UOMConversion, m_oNumericDisplayParameters.FractionTolerance, oQ.CurrentAnswer.DisplayName);
                    }

                    //fill available answers                    
                    foreach (Answer a in oQ.Answers)
                    {
                        if (a.Visible)
                        {
                            // display formating
                            PropListAnswer oPLA = new PropListAnswer();
                            oPLA.DisplayName = ZALDETIA.CommonLibrary.GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, oQ.UOMConversion, m_oNumericDisplayParameters.FractionTolerance, a.DisplayName);
                            oPLA.ID = a.ID;
                            oValues.Add(oPLA);
                        }
                    }
                    break;
                case QuestionTypes.FreeNumeric:
                    oType = PropAttributeType.EditText;
                    if (oQ.CurrentFloatValue == -1)
                        slAnswer = String.Empty;
                    else
                        slAnswer = ZALDETIA.CommonLibrary.GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, oQ.UOMConversion, m_oNumericDisplayParameters.FractionTolerance, oQ.CurrentFloatValue);
                    break;
                case QuestionTypes.MultiChoiceText:
                    oType = PropAttributeType.DropList;
                    //format the answer for display
                    if (oQ.CurrentAnswer == null)
                    {
                        slAnswer = "";
                    }
                    else
                    {
                        slAnswer = oQ.CurrentAnswer.DisplayName;
                    }

                    //format the available answers
                    foreach (Answer a in oQ.Answers.GetVisibleAnswers())
                    {
                        PropListAnswer oPLA = new PropListAnswer();
                        oPLA.DisplayName = a.DisplayName;
                        oPLA.ID = a.ID;
                        oValues.Add(oPLA);
                    }
                    break;

                // NS Q's
                case QuestionTypes.FreeText:


                    oType = PropAttributeType.EditText;
                    if (oQ.CurrentStringValue == "")
                        slAnswer = "";
                    else
                        slAnswer = oQ.CurrentStringValue;
                    break;
                default:
                    return;
            }

            // LETS ADD IT TO THE PROP CONTROL
            PropAttributeItem oQuestionItem = new PropAttributeItem(oQ.DisplayName, slAnswer);
            oQuestionItem.Tag = oWQT;
            oQuestionItem.Type = oType;
            oQuestionItem.Locked = oQ.Locked;
            oQuestionItem.Values = oValues;

            //add info link if available
            if (oQ.InfoLinkDefined() && oQ.InfoLinkIconDefined())
            {
                oQuestionItem.InfoLinkURL = oQ.InfoLinkURL;
                oQuestionItem.InfoLinkIcon = oIDA.ConfiguratorImagesPath + "\\" + oQ.InfoLinkIconURL;
            }

            //fill alternate values
            string sAlternateValue = null;
            AdditionalAttribute[] oAlternateAttributes = null;
            // The alternate value and attributes come from the wrapping helper by mull index. Each
            // is applied only when the helper returns something non-null.
            m_oBusinessLogicWrapping.GetAlternateAttributes(this.oWG, oQuestionItem.Attribute, mullIndex, oQ, out sAlternateValue, out oAlternateAttributes);
            if (sAlternateValue != null)
            {
                oQuestionItem.AlternateAttributeValue = sAlternateValue;
            }

            //fill alternate attributes
            if (oAlternateAttributes != null)
            {
                System.Collections.Generic.List<PropAttributeItem> oAlternateAttributes2 = new System.Collections.Generic.List<PropAttributeItem>();
                foreach (AdditionalAttribute entry in oAlternateAttributes)
                {
                    oAlternateAttributes2.Add(new PropAttributeItem(entry.Name, entry.Value));
                }
                oQuestionItem.AlternateAttributes = oAlternateAttributes2.ToArray();
            }

            // The item ID comes from GetWrappingPropID, so it is the same on every rebuild and the
            // grid can restore the selection.
            oQuestionItem.ID = this.GetWrappingPropID(oWQT.gMullWindowGroupID, oQ.QuestionID);
            oQuestionItem.BackGroundColor = WeltaRia.CommonFunctions.GetBackgroundColorForStopType(oQ.StopType, oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oQuestionItem.Locked);
            oPCI.AttributePropItems.Add(oQuestionItem);
        }

        /// <summary>
        /// Creates IDs lazily, two levels deep. The first call with mull M and question Q1 creates
        /// M's map and a new ID A; calling again with M and Q1 returns A; M with Q2 adds a new ID
        /// B.
        /// </summary>
        private Guid GetWrappingPropID(Guid mullID, Guid questionID)
        {
            Dictionary<Guid, Guid> dctQuestionIDs;
            Guid gPropID;

            if (m_dctWrappingPropIDs.ContainsKey(mullID))
            {
                dctQuestionIDs = m_dctWrappingPropIDs[mullID];

                if (dctQuestionIDs.ContainsKey(questionID))
                {
                    return dctQuestionIDs[questionID];
                }
                else
                {
                    gPropID = Guid.NewGuid();
                    dctQuestionIDs.Add(questionID, gPropID);
                    return gPropID;
                }
            }
            else
            {
                Guid gMullPropID = Guid.NewGuid();
                dctQuestionIDs = new Dictionary<Guid, Guid>();
                dctQuestionIDs.Add(questionID, gMullPropID);
                m_dctWrappingPropIDs.Add(mullID, dctQuestionIDs);
                return gMullPropID;
            }
        }

        /// <summary>
        /// Same lazy two-level scheme as GetWrappingPropID, applied to the category map.
        /// </summary>
        private Guid GetWrappingCatID(Guid mullID, Guid questionGroupID)
        {
            Dictionary<Guid, Guid> dctQuestionGroupIDs;
            Guid gCatID;

            if (m_dctWrappingCatIDs.ContainsKey(mullID))
            {
                dctQuestionGroupIDs = m_dctWrappingCatIDs[mullID];

                if (dctQuestionGroupIDs.ContainsKey(questionGroupID))
                {
                    return dctQuestionGroupIDs[questionGroupID];
                }
                else
                {
                    gCatID = Guid.NewGuid();
                    dctQuestionGroupIDs.Add(questionGroupID, gCatID);
                    return gCatID;
                }
            }
            else
            {
                Guid gMullCatID = Guid.NewGuid();
                dctQuestionGroupIDs = new Dictionary<Guid, Guid>();
                dctQuestionGroupIDs.Add(questionGroupID, gMullCatID);
                m_dctWrappingCatIDs.Add(mullID, dctQuestionGroupIDs);
                return gMullCatID;
            }
        }

        /// <summary>The add dimension method.</summary>
        /// <param name="oD">The o d.</param>
        /// <param name="oTag">The o tag.</param>
        /// <param name="oPCI">The o p c i.</param>
        /// <param name="Common">The common.</param>
        private void AddDimension(Dimension oD, object oTag, PropCategoryItem oPCI, bool Common)
        {
            // Window-level counterpart of AddQuestion for dimensions. The helper formats the
            // answer and may mark it read-only, in which case no item is added. The suffixes, the
            // first-ID rule and the first-unlocked recording work as in AddQuestion. oTag is
            // stored as given; AddDimensions passes a WindowQuestionTag.
            string slAnswer;
            bool Readonly = false;
            PropAttributeType oType = PropAttributeType.StaticText;
            ArrayList oValues = new ArrayList();

            slAnswer = PropControlHelper.GetDimensionAnswerString(oD, m_sMixedAnswerLabel, Common, oValues, ref oType, ref Readonly, m_oNumericDisplayParameters);

            if (!Readonly)
            {
                //format the question name for display
                string sDimName = oD.DisplayName;
                bool groupLock = false;

                //add warning message if oD is selectable subunit
                if (oD.RequireAllUnitsInWindowSetSelected && oWS.WindowDimensionCount(oD.BackendName, false) > 1)//uses non common count in case a common is set to require all units
                {
                    groupLock = true;
                    sDimName += sAllUnitsRequired;
                }
                else
                {
                    //add warning message if oD is locked from common layer
                    if (!Common && oD.Locked && oD.CommonLocked == CommonLock.Locked)
                    {
                        sDimName += sLockedName;
                    }
                }

                //add dimension name and current answer to PropControl
                PropAttributeItem oDimensionPAI = new PropAttributeItem(sDimName, slAnswer);
                oDimensionPAI.Tag = oTag;
                oDimensionPAI.Type = oType;
                oDimensionPAI.Locked = oD.Locked || groupLock;
                oDimensionPAI.Values = oValues;
                //add info link if available
                if (oD.InfoLinkDefined() && oD.InfoLinkIconDefined())
                {
                    oDimensionPAI.InfoLinkURL = oD.InfoLinkURL;
                    oDimensionPAI.InfoLinkIcon = oIDA.ConfiguratorImagesPath + "\\" + oD.InfoLinkIconURL;
                }

                //fill alternate values
                if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                {
                    oDimensionPAI.AlternateAttributeValue = oWG.LibraryObject.GetWindowDimensionAttributeValue(oDimensionPAI.Attribute, oW, oD);
                }
                //fill alternate attributes
                if (oWG.ParadigmPlusAppConfig.AlternateValuesEnabled)
                {
                    System.Collections.Generic.List<PropAttributeItem> oAlternateAttributes = new System.Collections.Generic.List<PropAttributeItem>();
                    foreach (AdditionalAttribute entry in oWG.LibraryObject.GetWindowDimensionAdditionalAttributes(oW, oD))
                    {
                        oAlternateAttributes.Add(new PropAttributeItem(entry.Name, entry.Value));
                    }
                    oDimensionPAI.AlternateAttributes = oAlternateAttributes.ToArray();
                }



                if (!m_lUsedDimensionIDs.ContainsKey(oD.DimensionID))
                {
                    oDimensionPAI.ID = oD.DimensionID;
                    m_lUsedDimensionIDs.Add(oD.DimensionID, null);
                }
                // THIS IS A WEIRD WAY TO DO THIS....
                if (!m_bAllowResizeStackedUnits && oWG.WindowSets.Count > 1 && !oWS.CustomMulling)
                {
                    // The stacked-unit rule of the windowset AddDimension, except that permission
                    // comes from Initialize's bAllowResizeStackedUnits rather than the config
                    // flag. It runs after the suffix logic, so an item locked here gets no suffix.
                    if (oD.MeasurementKind == MeasurementTypes.OverallSize || oD.MeasurementKind == MeasurementTypes.Opening)
                    {
                        if (!oWS.CenterStacked)
                        {
                            oDimensionPAI.Locked = true;
                        }
                    }
                }

                oDimensionPAI.BackGroundColor = WeltaRia.CommonFunctions.GetBackgroundColorForStopType(oD.StopType, oWG.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oDimensionPAI.Locked);
                // The first unlocked window item is recorded whether or not it has an answer.
                if (m_gFirstUnlockedWindowAttribute == Guid.Empty && !oDimensionPAI.Locked)
                {
                    m_gFirstUnlockedWindowAttribute = oDimensionPAI.ID;
                }
                oPCI.AttributePropItems.Add(oDimensionPAI);
            }
        }
        #endregion    //Methods


        # region Members

        // correctly dispose the managed resources = like fonts
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer container's components only on an explicit Dispose call; base
            // handles the rest.
            if( disposing )
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        /// <summary>
        /// Designer setup: creates propControl1 with auto-advance, go-to-next-on-Enter and hidden
        /// selection turned on, applies the layout resources, and sends both attribute and category
        /// info-link clicks to one handler.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WindowQuestionControlB));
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
            this.propControl1.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
            this.propControl1.PropAttributeInfoLinkClicked += new PropControl.OnPropControlClicked(this.propControl1_PropInfoLinkClicked);
            this.propControl1.PropCategoryInfoLinkClicked += new PropControl.OnPropControlClicked(this.propControl1_PropInfoLinkClicked);
            // 
            // WindowQuestionControlB
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.propControl1);
            this.Name = "WindowQuestionControlB";
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Handles F1 help for window questions. Items without a question return at once. When the
        /// question has help, the dialog opens; if it changes the current answer, the grid's active
        /// combo box selects the entry whose position matches the answer with the same display name
        /// in the question's answer list. A tag of another type fails the cast, and any exception
        /// ends in a message box.
        /// </summary>
        private void OnHelpClick(object o, PropChangeEventArgs e)
        {
            try
            {
                if (e != null)
                {
                    WindowQuestionTag oWQT = (WindowQuestionTag)e.Attribute.Tag;
                    Question oQ = oWQT.oQ;
                    if (oQ == null)
                    {
                        return;
                    }
                    if (oQ.HasHelp)
                    {
                        Answer oPreviousAnswer = oQ.CurrentAnswer;
                        AnswerList oAnswers = oWQT.oQ.Answers;
                        WindowQuestionHelp oHelp = new WindowQuestionHelp();
                        oHelp.Initialize(oQ, oAnswers, m_AppIcon, m_sLogoName, m_sBannerName);
                        oHelp.ShowDialog(this);
                        if (oQ.CurrentAnswer != null && (oPreviousAnswer == null || oPreviousAnswer.ID != oQ.CurrentAnswer.ID))
                        {
                            for (int i = 0; i < oAnswers.Count; i++)
                            {
                                if (oAnswers[i].DisplayName == oQ.CurrentAnswer.DisplayName)
                                {
                                    propControl1.ActiveComboBox.SelectedIndex = i;
                                    break;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("There was an error launching the F1 help functionality, it could be that the functionality is not set up correctly.  Please contact your system administrator: \n" + ex.Message, "F1 Help", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        /// <summary>
        /// Handles the custom button items, all of which carry a WindowQuestionTag.
        /// </summary>
        private void OnButtonClick(object o, PropChangeEventArgs e)
        {
            PropAttributeItem oPAI = e.Attribute;
            WindowQuestionTag oWQT = (WindowQuestionTag)oPAI.Tag;

            switch (oWQT.eType)
            {
                case WindowQuestionType.ApplyStandard:
                {
                    // The standards dialog receives the item's visible standards. On OK the choice
                    // is wrapped in new event arguments and passed to OnPropChanged, so it follows
                    // the same path as an ordinary edit.
                    CustomA oStandardsForm = new CustomA(oPAI.Values);
                    oStandardsForm.Text = "Window Standards";
                    oStandardsForm.ShowDialog();
                    if (oStandardsForm.DialogResult == DialogResult.OK)
                    {
                        PropChangeEventArgs oArgs = new PropChangeEventArgs();
                        oArgs.Attribute = oPAI;
                        oArgs.Answer = oStandardsForm.SelectedStandard;
                        OnPropChanged(this, oArgs);
                    }
                    break;
                }
                case WindowQuestionType.GrilleConnectionPoints:
                {
                    // Collects points one dialog at a time. On the first pass the count is -1 and
                    // Finish is disabled. Cancel discards every pick and returns without applying.
                    // The loop ends on Finish or once every available point is picked: with 3
                    // points and one pick per pass, the third pass ends it.
                    PointList oSelectedPoints = new PointList();
                    AWindow oWindow = oWQT.oW;
                    oWindow.GrilleEngine.SetupSteps();
                    PointList oAvailablePoints = oWindow.GrilleEngine.GetConnectionPointsWindow(oWindow);
                    bool bContinue = true;
                    do
                    {
                        GrilleConnectionPoints oPointsForm = new GrilleConnectionPoints(oWindow, null, oAvailablePoints, oSelectedPoints, oWG.ParadigmPlusAppConfig, false);
                        oPointsForm.Description = "Please select a connection point";
                        if (oSelectedPoints.Count == 0)
                        {
                            oPointsForm.CurrentSelectedCount = -1;
                            oPointsForm.FinishEnable = false;
                        }
                        else
                        {
                            oPointsForm.CurrentSelectedCount = oSelectedPoints.Count;
                        }
                        oPointsForm.ShowDialog(this);
                        if (oPointsForm.DialogResult == DialogResult.Cancel)
                        {
                            oSelectedPoints.Clear();
                            oPointsForm.Dispose();
                            return;
                        }
                        if (oPointsForm.SelectedPoint != null)
                        {
                            oSelectedPoints.Add(oPointsForm.SelectedPoint);
                        }
                        if (oPointsForm.PressedFinish || oSelectedPoints.Count == oAvailablePoints.Count)
                        {
                            bContinue = false;
                        }
                        oPointsForm.Dispose();
                    } while (bContinue);

                    // Points are applied only if at least one was picked, then the host is told to
                    // rebuild.
                    if (oSelectedPoints.Count > 0)
                    {
                        oWindow.GrilleEngine.ApplyConnectionPointsToWindow(oWindow, oSelectedPoints);
                        PropertyChanged(false, false);
                    }
                    break;
                }
                case WindowQuestionType.ApplyImage:
                {
                    AWindow oWindow = oWQT.oW;
                    OpenFileDialog oFileDialog = new OpenFileDialog();
                    oFileDialog.RestoreDirectory = true;
                    // The dialog starts at the window's current image path. On OK the business
                    // logic applies the chosen file and the host is notified.
                    oFileDialog.FileName = oWindow.AppliedImagePath;
                    oFileDialog.Filter = APPLIED_IMAGE_FILTER;
                    if (oFileDialog.ShowDialog() == DialogResult.OK)
                    {
                        BusinessLogicQandA.SetAppliedImage(oWindow, oFileDialog.FileName);
                        PropertyChanged(false, false);
                    }
                    break;
                }
                case WindowQuestionType.ResetAppliedImage:
                {
                    // Removal happens only after the user answers Yes.
                    ZALDETIA.CommonLibrary.ZALDETIAMessageBox oConfirm = new ZALDETIA.CommonLibrary.ZALDETIAMessageBox("Are you sure you want to remove the image from the selected panel(s)?", "Remove Image Confirmation", MessageBoxButtons.YesNo);
                    if (oConfirm.ShowDialog() == DialogResult.Yes)
                    {
                        BusinessLogicQandA.ResetAppliedImage(oWQT.oW);
                        PropertyChanged(false, false);
                    }
                    break;
                }
            }
        }

        /// <summary>
        /// The main edit handler. It returns at once when the arguments, the answer or the
        /// attribute is null. It shows a wait cursor, dispatches on the item's tag type to the
        /// matching business-logic call, and reads back whether a refresh is needed, the timed
        /// operation, and the window-dimension and grille-truncation flags. The shared tail then
        /// raises PropertyChanged and may write a performance record.
        /// </summary>
        private void OnPropChanged(object o, PropChangeEventArgs e)
        {
            if (e == null)
            {
                return;
            }
            PropAttributeItem oPAI = e.Attribute;
            DateTime dtStart = DateTime.MinValue;
            DateTime dtEnd = DateTime.MinValue;
            TimedInfoOperation eOperation = TimedInfoOperation.None;
            bool bTriggerChange = false;
            bool bWindowDimension = false;
            bool bResetGrilleTruncation = false;

            if (e.Answer == null)
            {
                return;
            }
            if (e.Attribute == null)
            {
                return;
            }

            Cursor oPreviousCursor = Cursor.Current;
            Cursor.Current = Cursors.WaitCursor;
            dtStart = DateTime.Now;
            try
            {
                if (oPAI.Tag is WindowQuestionTag)
                {
                    WindowQuestionTag oWQT = (WindowQuestionTag)oPAI.Tag;
                    bool bResult = false;
                    // The window-level parameters carry the window, windowset, group, common
                    // subunits and held mirror choice. Only a Mirror edit writes the mirror choice
                    // back.
                    PropChangedParams oParams = new PropChangedParams(oWQT.oQ, oWQT.oQG, oWQT.oD, oW, oWS, oWG, PropControlHelper.GetPropChangedAnswer(e), m_lSubunitsForCommon, oWQT.eType, fMirrorHold);
                    BusinessLogicQandA.PropChanged(oParams, m_oNumericDisplayParameters, ref bResult, AnsweredBy.User);
                    eOperation = oParams.Operation;
                    bTriggerChange = oParams.TriggerChange;
                    bWindowDimension = oParams.WindowDimension;
                    bResetGrilleTruncation = oParams.ResetGrilleTruncation;
                    if (oWQT.eType == WindowQuestionType.Mirror)
                    {
                        fMirrorHold = oParams.MirrorHold;
                    }
                }
                else if (oPAI.Tag is WindowSetQuestionTag)
                {
                    WindowSetQuestionTag oWSQT = (WindowSetQuestionTag)oPAI.Tag;
                    DimensionList oTipToTipDimensions = new DimensionList();
                    // For an editable tip-to-tip dimension, all its tip-to-tip siblings in the
                    // same category are passed along, so the business logic sees the complete set.
                    // Siblings with other tags are skipped by the tag check.
                    if (oWSQT.eType == WindowSetQuestionEnum.TipToTipDimension)
                    {
                        PropCategoryItem oParentPCI = propControl1.FindParentCategory(oPAI);
                        if (oParentPCI != null)
                        {
                            foreach (PropAttributeItem oItem in oParentPCI.AttributePropItems)
                            {
                                WindowSetQuestionTag oItemTag = (WindowSetQuestionTag)oItem.Tag;
                                if (oItemTag != null && oItemTag.eType == WindowSetQuestionEnum.TipToTipDimension)
                                {
                                    oTipToTipDimensions.Add(oItemTag.oD);
                                }
                            }
                        }
                    }
                    WindowsetPropChangedParams oParams = new WindowsetPropChangedParams(oWSQT.oD, PropControlHelper.GetPropChangedAnswer(e), oWSQT.eType, oWS, oWG, BusinessLogicQandA.ShowDrawingCoords(oWG), oTipToTipDimensions);
                    BusinessLogicQandA.WindowsetPropChanged(oParams, m_oNumericDisplayParameters, AnsweredBy.User);
                    eOperation = oParams.Operation;
                    bTriggerChange = oParams.TriggerChange;
                    // A major change raises PropertyChanged with the grille-truncation flag and
                    // returns from inside the try. The cursor is still restored, but the shared
                    // tail, including the performance record, is skipped.
                    if (oParams.MajorChanged)
                    {
                        if (PropertyChanged != null)
                        {
                            PropertyChanged(false, oParams.ResetGrilleTruncation);
                        }
                        return;
                    }
                    // On a triggering windowset change, the wrapping is refilled, and centre
                    // stacking is reapplied when the windowset is centre stacked.
                    if (oParams.TriggerChange)
                    {
                        oWS.FillWindowsWrap();
                        if (oWS.CenterStacked)
                        {
                            new WeltaRia.CommonQAManagement.Applicator(oWG).ApplyCenterStack(oWS, true);
                        }
                    }
                }
                else if (oPAI.Tag is WindowGroupQuestionTag)
                {
                    WindowGroupQuestionTag oWGQT = (WindowGroupQuestionTag)oPAI.Tag;
                    DimensionList oTipToTipDimensions = new DimensionList();
                    // Group edits always gather the sibling tip-to-tip dimensions, and every
                    // sibling tag is cast to WindowGroupQuestionTag.
                    PropCategoryItem oParentPCI = propControl1.FindParentCategory(oPAI);
                    if (oParentPCI != null)
                    {
                        foreach (PropAttributeItem oItem in oParentPCI.AttributePropItems)
                        {
                            WindowGroupQuestionTag oItemTag = (WindowGroupQuestionTag)oItem.Tag;
                            if (oItemTag.eType == WindowGroupQuestionEnum.TipToTipDimension)
                            {
                                oTipToTipDimensions.Add(oItemTag.oD);
                            }
                        }
                    }
                    WindowGroupPropChangedParams oParams = new WindowGroupPropChangedParams(oWGQT.oD, PropControlHelper.GetPropChangedAnswer(e), oWGQT.eType, oWG, oTipToTipDimensions);
                    // The cursor is restored before PropertyChanged is raised here. Because
                    // bTriggerChange is copied afterwards, the shared tail raises PropertyChanged
                    // again with (false, false).
                    try
                    {
                        BusinessLogicQandA.WindowGroupPropChanged(oParams, m_oNumericDisplayParameters, AnsweredBy.User);
                    }
                    finally
                    {
                        Cursor.Current = oPreviousCursor;
                    }
                    if (oParams.TriggerChange && PropertyChanged != null)
                    {
                        PropertyChanged(false, false);
                    }
                    eOperation = oParams.Operation;
                    bTriggerChange = oParams.TriggerChange;
                }
                else if (oPAI.Tag is WeltaRia.Wrap.WrapQuestionControlB.WrapQuestionTag)
                {
                    WeltaRia.Wrap.WrapQuestionControlB.WrapQuestionTag oWrapTag = (WeltaRia.Wrap.WrapQuestionControlB.WrapQuestionTag)oPAI.Tag;
                    if (oWG != null)
                    {
                        // Before a wrap answer is saved, the expanded state of each wrapping
                        // question group's category, found by the group name, is copied back to
                        // the model.
                        foreach (QuestionGroup oQG in oWG.mullWindowGroups[oWrapTag.gMullWindowGroupID].WrappingDLL.QuestionGroups)
                        {
                            PropCategoryItem oPCI = propControl1.FindCategory(oQG.Name);
                            if (oPCI != null)
                            {
                                if (oPCI.Expanded)
                                {
                                    oQG.CurrentState = ExpandedState.Expanded;
                                }
                                else
                                {
                                    oQG.CurrentState = ExpandedState.Collapsed;
                                }
                            }
                        }
                    }
                    if (oWrapTag.IsRoomComment)
                    {
                        string sComment = null;
                        // The business logic may rewrite the comment. When it triggers a change,
                        // the returned text replaces the event's answer.
                        bTriggerChange = m_oBusinessLogicWrapping.SetLineItemComment(oWG, GetMullGroupIndex(oWG.mullWindowGroups, oWrapTag.gMullWindowGroupID), e.Answer.ToString(), out sComment);
                        if (bTriggerChange)
                        {
                            e.Answer = sComment;
                        }
                    }
                    else if (oWrapTag.oQ.QuestionType == QuestionTypes.FreeNumeric || oWrapTag.oQ.QuestionType == QuestionTypes.FreeText)
                    {
                        // Free numeric and free text answers go in as text, along with the
                        // measurement conversion settings.
                        bTriggerChange = m_oBusinessLogicWrapping.SetAnswer(oWG, GetMullGroupIndex(oWG.mullWindowGroups, oWrapTag.gMullWindowGroupID), oWrapTag.oQ, e.Answer.ToString(), m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, AnsweredBy.User);
                    }
                    else if (oWrapTag.oQ.QuestionType == QuestionTypes.MultiChoiceNumeric || oWrapTag.oQ.QuestionType == QuestionTypes.MultiChoiceText)
                    {
                        // Multi-choice wrap answers are saved by answer ID. Without a list answer
                        // nothing is saved and no change is triggered.
                        PropListAnswer oListAnswer = e.ListAnswer;
                        if (oListAnswer != null)
                        {
                            bTriggerChange = m_oBusinessLogicWrapping.SetAnswer(oWG, GetMullGroupIndex(oWG.mullWindowGroups, oWrapTag.gMullWindowGroupID), oWrapTag.oQ, oListAnswer.ID, AnsweredBy.User);
                        }
                    }
                }
            }
            finally
            {
                Cursor.Current = oPreviousCursor;
            }

            // dtEnd is first taken right after the business logic, before any listener rebuilds
            // the view.
            if (bTriggerChange && eOperation != TimedInfoOperation.None)
            {
                dtEnd = DateTime.Now;
            }
            if (bTriggerChange && PropertyChanged != null)
            {
                PropertyChanged(bWindowDimension, bResetGrilleTruncation);
            }
            // A performance record needs a triggering timed operation, a config app that records
            // performance data, and a registered recorder. Unless only the business logic is
            // timed, dtEnd is taken again after PropertyChanged, so the listeners' work is
            // included.
            if (bTriggerChange && eOperation != TimedInfoOperation.None && m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
            {
                if (!m_oConfigApp.AppConfig.TimeBusinessLogicOnlyForPerformanceData)
                {
                    dtEnd = DateTime.Now;
                }
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(dtStart, dtEnd, eOperation, true, ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor, string.Empty, m_oConfigApp.ConfiguratorSessionID, false, oWS.DataAccess.CurrentBrandID);
            }
        }

        /// <summary>
        /// Turns the mull group ID from a wrap tag into the index the wrapping helper expects.
        /// </summary>
        private int GetMullGroupIndex(MullWindowGroupList mullWindowGroupList, Guid ID)
        {
            return mullWindowGroupList.GetMullGroupIndex(ID);
        }

        private void propControl1_PropInfoLinkClicked(string InfoLinkURL)
        {
            System.Windows.Window oOwnerWindow = null;
            // Opens the info link viewer with the parent form and its icon. The WPF owner window
            // is passed as null.
            InfoLinkViewerForm.LaunchInfoLinkViewerForm(InfoLinkURL, oWG.ParadigmPlusAppConfig, this.ParentForm, this.ParentForm.Icon, oWG.DataAccess.ConfiguratorImagesPath, oOwnerWindow);
        }

        #endregion  // Members

        #region Class Variables

        private DorroTo.PropControl.PropControl propControl1;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private Container components = null;
        /// <summary>
        /// Mirror choice kept in the control between edits. Initialize resets it, AddAdditional
        /// displays it, and OnPropChanged updates it.
        /// </summary>
        private bool fMirrorHold;

        private Guid gIDMirror = Guid.NewGuid();
        /// <summary>
        /// Defaults to true. Initialize overwrites it from the config whenever a config is given.
        /// </summary>
        private bool m_bGrillePatternBackgroundIndication = true;
        private Icon m_AppIcon;
        private string m_sLogoName;
        private string m_sBannerName;
        private Guid m_gFacingID;
        private Guid m_gStartXID;
        private WeltaRia.CommonQAManagement.IInterrogator2D m_InterrD;
        private WeltaRia.CommonQAManagement.IInterrogator2Q m_InterrQ;
        private Hashtable m_lUsedDimensionIDs;
        private Hashtable m_lUsedQuestionIDs;
        private WindowList m_lSubunitsForCommon;

        private ConfiguratorAppObject m_oConfigApp;
        private NumericDisplayParameters m_oNumericDisplayParameters;
        /// <summary>
        /// Root of the combined dimensions section. ReDraw uses it to choose which flag sets a
        /// category's visibility, and Update uses it to save and restore expanded states.
        /// </summary>
        private PropCategoryItem m_oPCIDimension;
        private Dictionary<string, bool> m_oPCIDimensionExpanded = new Dictionary<string, bool>();
        private Guid m_gKeepGrowID;
        private Guid m_gTipToTipID;
        /// <summary>
        /// The first unlocked window item, and the first unlocked window group or windowset item
        /// with a blank answer, from the last rebuild. Both are reset at the start of Update.
        /// </summary>
        private Guid m_gFirstUnlockedWindowAttribute = Guid.Empty;
        private Guid m_gFirstUnlockedAndUnansweredOverallAttribute = Guid.Empty;
        private Dictionary<int, Guid> alTipToTipDimensionIDs;
        /// <summary>
        /// ID map passed to GetStaticWSPropID, keyed by windowset ID and an integer slot. This
        /// control never clears it.
        /// </summary>
        private Dictionary<Guid, Dictionary<int, Guid>> m_oStaticPropIDs = new Dictionary<Guid, Dictionary<int, Guid>>();
        private BusinessLogicWrapping m_oBusinessLogicWrapping;
        #endregion   //Class Variables

        /// <summary>Tag attached to the window level prop items.</summary>
        public class WindowQuestionTag
        {
            /// <summary>
            /// eType decides which fields are set. Window dimensions set oD and oW. Questions set
            /// oQ, oQG and oW. Grille type, pattern, mirror, standard and image items set oW.
            /// Grille questions set oW and oQ. StartX and Facing set only eType. oAL is only ever
            /// set to null in this control.
            /// </summary>
            public WindowQuestionType eType;
            public Dimension oD;
            public AWindow oW;
            public Question oQ;
            public AnswerList oAL;
            public QuestionGroup oQG;
        }

    }
    #endregion	//Class
}
