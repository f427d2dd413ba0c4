/*
 * Pairs a drop-down or text box answer editor with an AnswerImageControl for one selected
 * question, dimension or window-set property, and writes user edits back into the shared
 * DecGraphicConfiguration. Initialize must run first to supply the configuration. SelectData then
 * clears the inputs, stores an AnswerControlData and lets LoadData pick a loader by its Type; each
 * loader fills the combo box or text box and sets which input is visible and enabled. Edits enter
 * through comboBoxAnswer_SelectedIndexChanged or textBoxAnswer_Leave and are routed to question,
 * dimension, grille or special processors. Those processors apply the value, refill the affected
 * window sets and raise PropertyChanged, and some also record timing data. Clicks in the image
 * control come back in by changing the combo selection, while m_bLoading and m_bSettingData keep
 * programmatic changes from being applied again.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia.CommonQAManagement;
using WeltaRia.DECGraphic.DecGraphicResources;
using System.ComponentModel;

namespace WeltaRia.DECGraphic
{
    using PropControlResources = DorroTo.PropControl.PropControlResources;
    /// <summary>
    /// Represents an answer control to display not only the Image Control but also the selection control
    /// </summary>
    public partial class AnswerControl : System.Windows.Forms.UserControl
    {
        #region Member Variables
        /// <summary>
        /// Supplied by Initialize and read by almost every loader, apply method and processor, so
        /// Initialize has to be called before SelectData or any user edit.
        /// </summary>
        private DecGraphicConfiguration m_oDECConfiguration;
        /// <summary>
        /// Built from the configuration in Initialize. It converts answer names and numbers into
        /// display form and checks whether all units of a window set are selected.
        /// </summary>
        private HelperFunctions m_oHelperFunctions;
        /// <summary>
        /// Set to true while ClearSelections or LoadData changes the combo box items, the selection
        /// or the text. comboBoxAnswer_SelectedIndexChanged and textBoxAnswer_Leave check it, so
        /// those programmatic changes are not sent back to the configuration as if the user had
        /// made them.
        /// </summary>
        private bool m_bLoading;
        /// <summary>
        /// True from the constructor onward unless ShowSelectionControls is set to false.
        /// ResetControls reads it to hide both inputs, and textBoxAnswer_Leave ignores leaves while
        /// it is false.
        /// </summary>
        private bool m_bShowSelectionControls;
        /// <summary>
        /// Re-entrancy guard that both input handlers set for the length of one apply. Processing
        /// can change the combo selection, for example through image control events that select a
        /// matching item, and the guard stops that from starting a second, nested apply.
        /// </summary>
        private bool m_bSettingData;
        /// <summary>
        /// Recomputed at the end of SelectData from the number of combo items and reset to false by
        /// ClearSelections, so text-box-only kinds report false.
        /// </summary>
        private bool m_HasAnswers;
        /// <summary>
        /// Used only to decide whether to record timing records and to supply their session ID.
        /// Every recording branch checks it for null first.
        /// </summary>
        private ConfiguratorAppObject m_oConfigApp;

        /// <summary>
        /// The data object for the current selection the control is loaded with
        /// </summary>
        private AnswerControlData m_oAnswerControlData;

        /// <summary>
        /// Special data wrapping a wrapping question.  Can be null is the question is not a wrapping question
        /// </summary>
        private AnswerControlWrapQuestion m_oWrapQuestionData;

        /// <summary>
        /// LoadQuestionData uses this label when a question has no current answer. For FreeNumeric
        /// questions it is written into the text box when the current float value equals exactly
        /// -666.666f.
        /// </summary>
        private string sMixedAnswerLabel = PropControlResources.Strings.AnswersDiffer;

        #endregion

        #region Events

        /// <summary>
        /// Raised with F6, F7 or F8 when the control itself receives those keys, with any key the
        /// image control forwards, and with F8 when a drop-down or grille selection leads to no
        /// change.
        /// </summary>
        public delegate void KeyDownHandler(System.Windows.Forms.Keys key);
        public event KeyDownHandler UserKeyDown;

        /// <summary>
        /// Consulted by ProcessTabKey only after the base class finds no next control to move to.
        /// Its return value becomes the result of the tab handling.
        /// </summary>
        public delegate bool ProcessTabHandler(bool Forward);
        public event ProcessTabHandler ProcessTab;

        /// <summary>
        /// Raised after an edit has been applied. Callers pass different pairs: grille selections
        /// pass (true, false), question drop-downs pass (true, true) for grille questions and
        /// (false, true) otherwise, and free-entry questions pass (AnswerChanged, true). Window
        /// dimension drop-downs pass (true, true), window free entry passes (true, false), and
        /// window set, window group, tip-to-tip and special edits pass (false, false).
        /// </summary>
        public delegate void OnPropertyChangeHandler(bool bResetGrilleTruncation, bool RefreshOnly);
        public event OnPropertyChangeHandler PropertyChanged;

        /// <summary>
        /// Relayed unchanged from the image control's event of the same name, so a host can
        /// subscribe here without reaching into the child control.
        /// </summary>
        public delegate void OnActiveQuestionSet(string DisplayName);
        public event OnActiveQuestionSet ActiveQuestionSet;


        #endregion

        #region Constructor

        /// <summary>
        /// Create a new AnswerControl
        /// </summary>
        public AnswerControl()
        {
            // Must come first, because the child controls that the subscriptions below attach to
            // are created inside InitializeComponent.
            InitializeComponent();

            // Selection controls start visible. A host that wants only the image sets
            // ShowSelectionControls to false afterwards.
            m_bShowSelectionControls = true;

            m_bLoading = false;

            // A typed value is committed on Leave rather than on each keystroke, so a number is
            // parsed and applied once, when focus moves away from the box.
            textBoxAnswer.Leave += (new EventHandler(textBoxAnswer_Leave));
            // Each image control change handler either selects the matching combo item, which
            // raises SelectedIndexChanged, or calls that handler directly when the item is already
            // selected. Clicks in the picture and picks in the drop-down therefore go through the
            // same apply path.
            answerImageControl1.AnswerChanged += answerImageControl1_AnswerChanged;
            answerImageControl1.GrilleAppChanged += answerImageControl1_GrilleAppChanged;
            answerImageControl1.GrillePatternChanged += answerImageControl1_GrillePatternChanged;
            answerImageControl1.StartXOverRideChanged += answerImageControl1_StartXOverRideChanged;
            answerImageControl1.StartYOverRideChanged += answerImageControl1_StartYOverRideChanged;
            answerImageControl1.FacingChanged += answerImageControl1_FacingChanged;
            answerImageControl1.GrowSizeChanged += answerImageControl1_GrowSizeChanged;
            answerImageControl1.UserKeyDown += answerImageControl1_UserKeyDown;
            // This event is only passed on to this control's own ActiveQuestionSet subscribers.
            answerImageControl1.ActiveQuestionSet += new AnswerImageControl.OnActiveQuestionSet(answerImageControl1_ActiveQuestionSet);
        }



        #endregion

        /// <summary>
        /// Initializes the control with the DEC Configuration object
        /// </summary>
        /// <param name="DECConfiguration"></param>
        public void Initialize(DecGraphicConfiguration DECConfiguration, ConfiguratorAppObject oConfigApp)
        {
            // Stored first because the helper built on the next line and later loaders both read
            // it.
            m_oDECConfiguration = DECConfiguration;
            m_oHelperFunctions = new HelperFunctions(m_oDECConfiguration);
            // May be null; it only controls whether timing records are written.
            m_oConfigApp = oConfigApp;
            // The image control gets the same configuration object, so both panes read and write
            // one shared model.
            answerImageControl1.Initialize(m_oDECConfiguration);
        }

        /// <summary>
        /// Write-only pass-through. It has no backing field here and only affects how the image
        /// control loads.
        /// </summary>
        public bool AllowThreadedLoad
        {
            set
            {
                // Applies only to the image control; the combo box and text box are always filled
                // on the calling thread.
                answerImageControl1.AllowThreadedLoad = value;
            }
        }

        /// <summary>
        /// Clears any selections and resets the control
        /// </summary>
        /// <param name="ClearImages">Whether to clear the image control as well</param>
        public void ClearSelections(bool ClearImages)
        {
            //Set loading = true only temporarily for the purpose of clearing out the comboboxes
            m_bLoading = true;

            //Clear the data object
            m_oAnswerControlData = null;
            // Also cleared so a later non-wrapping load cannot reuse a MullWindowGroupID left over
            // from an earlier wrapping selection.
            m_oWrapQuestionData = null;

            // BeginUpdate and EndUpdate keep the combo box from repainting while its items are
            // removed.
            comboBoxAnswer.BeginUpdate();
            //Clear the Answer combo box
            comboBoxAnswer.Items.Clear();
            comboBoxAnswer.EndUpdate();

            //If the ClearImages parameter is true then clear the image control selections
            if (ClearImages)
            {
                // SelectData passes false here because it hands the new data to the image
                // control's own SelectData immediately afterwards.
                answerImageControl1.ClearSelections(ClearImages);
            }

            //Clear the text entry box
            textBoxAnswer.Text = string.Empty;

            // Reset here; SelectData computes the new value after the loaders have run.
            m_HasAnswers = false;
            // This sets the flag to false directly rather than restoring an earlier value, so
            // calling ClearSelections while a load is running ends that load's suppression early.
            m_bLoading = false;
        }

        /// <summary>
        /// Clears any selections and resets the control then selects the loads the passed in data for a new selection
        /// </summary>
        /// <param name="data">Your basic AnswerControlData</param>
        /// <param name="UseThreadForAnswers">Whether to use a thread if loading answer images</param>
        public void SelectData(AnswerControlData data, bool UseThreadForAnswers)
        {
            //The Clear the Answers
            ClearSelections(false);

            //Store the new data
            m_oAnswerControlData = data;

            //Load this new data into the comboboxes, etc
            LoadData();

            //Load this new data into the Image control too
            answerImageControl1.SelectData(data, UseThreadForAnswers);

            // With null data LoadData does nothing and ClearSelections does not touch Enabled, so
            // both inputs are disabled here to block edits when there is no selection.
            if (m_oAnswerControlData == null)
            {
                comboBoxAnswer.Enabled = false;
                textBoxAnswer.Enabled = false;
            }

            // Only the loaders that fill the combo box add items. For example, a WSStartX
            // selection leaves zero items, so HasAnswers reads false.
            m_HasAnswers = comboBoxAnswer.Items.Count != 0;
        }

        /// <summary>
        /// Gets / Sets whether to show the selection controls on this pane.  If set to false then only the image control shows
        /// </summary>
        public bool ShowSelectionControls
        {
            // Reports the stored flag, not the actual visibility of the inputs.
            get { return m_bShowSelectionControls; }
            set
            {
                // The new value reaches the inputs on the next load, through ResetControls.
                m_bShowSelectionControls = value;
                // Only the false case changes layout. Setting true stores the flag but does not
                // restore the panel height or the tab stops.
                if (!m_bShowSelectionControls)
                {
                    // A zero-height panel leaves the image control with all of the space.
                    panelTop.Height = 0;
                    // Removing both inputs from the tab order stops tabbing from landing on hidden
                    // boxes.
                    textBoxAnswer.TabStop = false;
                    comboBoxAnswer.TabStop = false;
                }
            }
        }

        /// <summary>
        /// Read-only. The value is set in SelectData and cleared in ClearSelections.
        /// </summary>
        public bool HasAnswers
        {
            get { return m_HasAnswers; }
        }

        /// <summary>
        /// Setting SelectedItem to the item that is already selected raises no
        /// SelectedIndexChanged, so in that case the handler is called directly and the facing is
        /// still applied. The cast assumes the combo holds FacingTypes values, as LoadFacingData
        /// and LoadWSFacing put there.
        /// </summary>
        void answerImageControl1_FacingChanged(WeltaRia.FacingTypes type)
        {
            if ((comboBoxAnswer.SelectedItem == null) || (((FacingTypes)comboBoxAnswer.SelectedItem != type)))
            {
                comboBoxAnswer.SelectedItem = type;
            }
            else
            {
                comboBoxAnswer_SelectedIndexChanged(null, null);
            }
        }

        /// <summary>
        /// Same pattern as the facing handler, but the cast assumes the combo holds the boxed bool
        /// items added by LoadWSStartYOverRide.
        /// </summary>
        void answerImageControl1_StartYOverRideChanged(bool value)
        {
            if ((comboBoxAnswer.SelectedItem == null) || (((bool)comboBoxAnswer.SelectedItem != value)))
            {
                comboBoxAnswer.SelectedItem = value;
            }
            else
            {
                comboBoxAnswer_SelectedIndexChanged(null, null);
            }
        }

        /// <summary>
        /// Mirrors the Y override handler and relies on the bool items added by
        /// LoadWSStartXOverRide.
        /// </summary>
        void answerImageControl1_StartXOverRideChanged(bool value)
        {
            if ((comboBoxAnswer.SelectedItem == null) || (((bool)comboBoxAnswer.SelectedItem != value)))
            {
                comboBoxAnswer.SelectedItem = value;
            }
            else
            {
                comboBoxAnswer_SelectedIndexChanged(null, null);
            }
        }

        /// <summary>
        /// Null check before raising, because a host need not subscribe.
        /// </summary>
        void answerImageControl1_ActiveQuestionSet(string DisplayName)
        {
            if (ActiveQuestionSet != null)
            {
                ActiveQuestionSet(DisplayName);
            }
        }

        /// <summary>
        /// Every combo item is cast to DisplayAnswer, so this only works while a question or
        /// dimension loader filled the list. Items are matched by ID and the loop stops at the
        /// first match; if no item matches, nothing happens.
        /// </summary>
        void answerImageControl1_AnswerChanged(Guid answerID)
        {
            foreach (DisplayAnswer Ans in comboBoxAnswer.Items)
            {
                if (Ans.ID == answerID)
                {
                    // Reference comparison with the item found in Items, which is the same object
                    // when it is already selected, so the direct call replaces an assignment that
                    // would raise no event.
                    if (comboBoxAnswer.SelectedItem == Ans)
                    {
                        comboBoxAnswer_SelectedIndexChanged(null, null);
                    }
                    else
                    {
                        comboBoxAnswer.SelectedItem = Ans;
                    }
                    break;
                }
            }
        }

        /// <summary>
        /// Works only while LoadGrillePatternData filled the combo, since every item is cast to
        /// AGrillePattern. A GPI from the image that belongs to a hidden pattern finds no item,
        /// because hidden patterns are never listed.
        /// </summary>
        void answerImageControl1_GrillePatternChanged(int GPI)
        {
            foreach (AGrillePattern Ans in comboBoxAnswer.Items)
            {
                if (Ans.GPI == GPI)
                {
                    if (comboBoxAnswer.SelectedItem == Ans)
                    {
                        comboBoxAnswer_SelectedIndexChanged(null, null);
                    }
                    else
                    {
                        comboBoxAnswer.SelectedItem = Ans;
                    }
                    break;
                }
            }
        }

        /// <summary>
        /// A null value on either side, or a text mismatch, takes the assignment path; only an
        /// identical string calls the handler directly. The strings are the GrowAsNeeded or
        /// KeepSize resource texts added by the sizing loaders.
        /// </summary>
        void answerImageControl1_GrowSizeChanged(String value)
        {
            if ((comboBoxAnswer.SelectedItem == null) || (value == null) || !(value.Equals((string)comboBoxAnswer.SelectedItem)))
            {
                comboBoxAnswer.SelectedItem = value;
            }
            else
            {
                comboBoxAnswer_SelectedIndexChanged(null, null);
            }
        }

        /// <summary>
        /// Matched by GAI against AGrilleApp items; needs the combo to have been filled by
        /// LoadGrilleAppData.
        /// </summary>
        void answerImageControl1_GrilleAppChanged(int GAI)
        {
            foreach (AGrilleApp Ans in comboBoxAnswer.Items)
            {
                if (Ans.GAI == GAI)
                {
                    if (comboBoxAnswer.SelectedItem == Ans)
                    {
                        comboBoxAnswer_SelectedIndexChanged(null, null);
                    }
                    else
                    {
                        comboBoxAnswer.SelectedItem = Ans;
                    }
                    break;
                }
            }
        }



        /// <summary>
        /// The host is asked only when the base class could not move focus within this control, for
        /// example when tabbing past the last input. This lets focus pass on to sibling panes.
        /// </summary>
        protected override bool ProcessTabKey(bool forward)
        {
            bool bRetval = base.ProcessTabKey(forward);
            if ((bRetval == false) && (ProcessTab != null))
            {
                bRetval = ProcessTab(forward);
            }
            return bRetval;
        }


        /// <summary>
        /// Load the Answer Control from the member data object.  This assumes that all the controls are clear to start
        /// and resets the controls after it is done.
        /// </summary>
        private void LoadData()
        {
            //First set the limit on the text entry box to the largest acceptable default
            textBoxAnswer.MaxLength = 32767;

            // With no data the method returns after the MaxLength reset and the controls stay as
            // ClearSelections left them.
            if (m_oAnswerControlData != null)
            {
                // Loaders set SelectedItem and Text. Without this flag each of those changes would
                // run the apply path and write the current value straight back.
                m_bLoading = true;
                // Types missing from this switch, including GrilleApp and GrillePattern question
                // kinds already listed, each reach exactly one loader; any type not named here
                // leaves the inputs as they were.
                switch (m_oAnswerControlData.Type)
                {
                    case AnswerControlDataTypes.WindowQuestion:
                    case AnswerControlDataTypes.GrillePatternQuestion:
                    case AnswerControlDataTypes.GrilleAppQuestion:
                        LoadQuestionData();
                        break;
                    case AnswerControlDataTypes.WrappingQuestion:
                        // Wrapping types must arrive as AnswerControlWrapQuestion; any other
                        // object makes this cast throw. The stored reference gives
                        // ApplyWrapQuestion its MullWindowGroupID.
                        m_oWrapQuestionData = (AnswerControlWrapQuestion)m_oAnswerControlData;
                        LoadQuestionData();
                        break;
                    case AnswerControlDataTypes.WindowFacing:
                        LoadFacingData();
                        break;
                    case AnswerControlDataTypes.WindowStartX:
                        LoadWindowStartXData();
                        break;
                    case AnswerControlDataTypes.WSDimension:
                    case AnswerControlDataTypes.TipToTipDimension:
                    case AnswerControlDataTypes.TipToTipDimensionDisplay:
                        // All three dimension kinds share one loader. The display-only kind is
                        // disabled at the end of that loader.
                        LoadWindowSetDimensionData();
                        break;
                    case AnswerControlDataTypes.WSSizing:
                        LoadWSSizing();
                        break;
                    case AnswerControlDataTypes.WSFacing:
                        LoadWSFacing();
                        break;
                    case AnswerControlDataTypes.WSStartX:
                        LoadWSStartX();
                        break;
                    case AnswerControlDataTypes.WSStartXOverRide:
                        LoadWSStartXOverRide();
                        break;
                    case AnswerControlDataTypes.WSStartY:
                        LoadWSStartY();
                        break;
                    case AnswerControlDataTypes.WSStartYOverRide:
                        LoadWSStartYOverRide();
                        break;
                    case AnswerControlDataTypes.WindowDimension:
                        LoadDimensionData();
                        break;
                    case AnswerControlDataTypes.GrilleApp:
                        LoadGrilleAppData();
                        break;
                    case AnswerControlDataTypes.GrillePattern:
                        LoadGrillePatternData();
                        break;
                    case AnswerControlDataTypes.WrappingCommentRoom:
                        // Comment-room data uses the same wrap object, so
                        // ProcessSpecialChangeFreeEntry can find the mull window group later.
                        m_oWrapQuestionData = (AnswerControlWrapQuestion)m_oAnswerControlData;
                        LoadWrappingCommentRoomData();
                        break;
                    case AnswerControlDataTypes.WGDimension:
                        LoadWindowGroupDimensionData();
                        break;
                    case AnswerControlDataTypes.WGSizing:
                        LoadWGSizing();
                        break;
                }
                // Cleared only after the loader has returned, so every selection a loader made
                // stays suppressed.
                m_bLoading = false;
            }
        }

        private void LoadWrappingCommentRoomData()
        {
            // Text box shown and enabled, combo hidden. Note the argument order (ComboVisible,
            // ComboEnabled, TextEnabled, TextVisible).
            ResetControls(false, false, true, true);

            //Check if there is a maximum length
            if (m_oDECConfiguration.AppConfig.CommentRoomFieldLength > 0)
            {
                // Overrides the 32767 default set in LoadData only when the configured length is
                // positive; zero or a negative value keeps the default.
                textBoxAnswer.MaxLength = m_oDECConfiguration.AppConfig.CommentRoomFieldLength;
            }

            // Looked up through the indexer by the wrap question's MullWindowGroupID. A null
            // result leaves the text box empty.
            AMullWindowGroup MullWindowGroup = m_oDECConfiguration.WindowGroup.mullWindowGroups[m_oWrapQuestionData.MullWindowGroupID];
            if (MullWindowGroup != null)
            {
                textBoxAnswer.Text = MullWindowGroup.CommonDLL.CommentRoomField;
            }
        }

        private void LoadGrillePatternData()
        {
            // Combo shown and enabled, text box hidden and disabled.
            ResetControls(true, true, false, false);
            if (m_oAnswerControlData != null)
            {
                // The data object must be an AnswerControlGrillePattern for this type, otherwise
                // the cast throws.
                AnswerControlGrillePattern oAnswerControlGrillePattern = (AnswerControlGrillePattern)m_oAnswerControlData;
                if (oAnswerControlGrillePattern != null && oAnswerControlGrillePattern.GrillePatterns != null)
                {
                    foreach (AGrillePattern GrillePattern in oAnswerControlGrillePattern.GrillePatterns)
                    {
                        // Hidden patterns are left out of the list, so they can be neither picked
                        // nor matched from the image control.
                        if (GrillePattern.Visible)
                        {
                            comboBoxAnswer.Items.Add(GrillePattern);

                            // Matched by GPI rather than by reference, because the selected
                            // pattern object may differ from the instance in the list.
                            if ((oAnswerControlGrillePattern.SelectedGrillePattern != null) && (GrillePattern.GPI == oAnswerControlGrillePattern.SelectedGrillePattern.GPI))
                            {
                                comboBoxAnswer.SelectedItem = GrillePattern;
                            }
                        }
                    }
                }
            }
        }

        private void LoadGrilleAppData()
        {
            // Same layout as the grille pattern loader, with applications matched by GAI.
            ResetControls(true, true, false, false);
            if (m_oAnswerControlData != null)
            {
                AnswerControlGrilleApp oAnswerControlGrilleApp = (AnswerControlGrilleApp)m_oAnswerControlData;
                if (oAnswerControlGrilleApp != null && oAnswerControlGrilleApp.GrilleApps != null)
                {
                    foreach (AGrilleApp GrilleApp in oAnswerControlGrilleApp.GrilleApps)
                    {
                        // Hidden applications are left out, so ProcessGrilleApp only ever receives
                        // visible ones from this list.
                        if (GrilleApp.Visible)
                        {
                            comboBoxAnswer.Items.Add(GrilleApp);

                            if ((oAnswerControlGrilleApp.SelectedGrilleApp != null) && (GrilleApp.GAI == oAnswerControlGrilleApp.SelectedGrilleApp.GAI))
                            {
                                comboBoxAnswer.SelectedItem = GrilleApp;
                            }
                        }
                    }
                }
            }
        }

        private void LoadDimensionData()
        {
            string sCurrentAnswerDisplayName = string.Empty;
            // A null SelectedDimension leaves the inputs exactly as ClearSelections left them.
            if ((m_oAnswerControlData != null) && (m_oAnswerControlData.SelectedDimension != null))
            {
                switch (m_oAnswerControlData.SelectedDimension.QuestionType)
                {
                    case QuestionTypes.ManyChoice:
                        // Combo shown; it is enabled only when the dimension is not Locked.
                        ResetControls(true, !m_oAnswerControlData.SelectedDimension.Locked, false, false);
                        if (m_oAnswerControlData.SelectedDimension.CurrentAnswer != null)
                        {
                            sCurrentAnswerDisplayName = m_oAnswerControlData.SelectedDimension.CurrentAnswer.DisplayName;
                        }

                        sCurrentAnswerDisplayName = m_oHelperFunctions.ConvertForDisplay(sCurrentAnswerDisplayName, m_oAnswerControlData.SelectedDimension);

                        foreach (Answer Ans in m_oAnswerControlData.SelectedDimension.Answers)
                        {
                            if (Ans.Visible)
                            {
                                DisplayAnswer DisplayAns = Ans.CloneForDisplay();
                                // The return value is not used; the call is made for its effect on
                                // the DisplayAns clone before the clone is added.
                                m_oHelperFunctions.ConvertForDisplay(DisplayAns, m_oAnswerControlData.SelectedDimension);
                                comboBoxAnswer.Items.Add(DisplayAns);

                                // Selection is matched by BackendName. The other dimension loaders
                                // match with Equals instead.
                                if ((m_oAnswerControlData.SelectedDimension.CurrentAnswer != null) && (Ans.BackendName == m_oAnswerControlData.SelectedDimension.CurrentAnswer.BackendName))
                                {
                                    comboBoxAnswer.SelectedItem = DisplayAns;
                                }
                            }
                        }
                        break;

                    case QuestionTypes.FreeNumeric:
                        // Text box shown; it is enabled only when the dimension is not Locked.
                        ResetControls(false, false, !m_oAnswerControlData.SelectedDimension.Locked, true);
                        // Exact float comparison: a value of -666.666f or -1.0f gives an empty
                        // box, and any other value goes through ConvertForDisplay using the
                        // dimension's settings.
                        if (m_oAnswerControlData.SelectedDimension.Value == -666.666f)
                        {
                            sCurrentAnswerDisplayName = "";
                        }
                        else if (m_oAnswerControlData.SelectedDimension.Value == -1.0f)
                        {
                            sCurrentAnswerDisplayName = "";
                        }
                        else
                        {
                            sCurrentAnswerDisplayName = m_oHelperFunctions.ConvertForDisplay(m_oAnswerControlData.SelectedDimension.Value, m_oAnswerControlData.SelectedDimension);
                        }

                        textBoxAnswer.Text = sCurrentAnswerDisplayName;

                        break;

                    default:
                        // Other question types return before the enable rules below, leaving the
                        // inputs as ResetControls has not yet set them for this load.
                        return;
                }
                // When the dimension requires the whole window set and not all its units are
                // selected, both inputs are disabled even if the dimension is not Locked.
                if (m_oAnswerControlData.SelectedDimension.RequireAllUnitsInWindowSetSelected && !m_oHelperFunctions.AllUnitsSelected(m_oAnswerControlData.Windows, m_oAnswerControlData.SelectedDimension))
                {
                    comboBoxAnswer.Enabled = false;
                    textBoxAnswer.Enabled = false;
                }
                // Stacked rule: it applies when there is more than one window set, resizing of
                // stacked units is not allowed, and the first set exists and is not custom-mulled.
                // For example, two sets with AllowResizingOfStackedUnits false and set 0 not
                // custom-mulled disable a Width dimension unless its window set is center stacked.
                if (m_oDECConfiguration.WindowGroup.WindowSets.Count > 1 && !m_oDECConfiguration.AppConfig.AllowResizingOfStackedUnits && m_oDECConfiguration.WindowGroup.WindowSets[0] != null && !m_oDECConfiguration.WindowGroup.WindowSets[0].CustomMulling)
                {
                    if (m_oAnswerControlData.SelectedDimension.MeasurementKind == MeasurementTypes.Width || m_oAnswerControlData.SelectedDimension.MeasurementKind == MeasurementTypes.UnDefined)
                    {
                        // IsCenterStacked returns false when no window set ID is set, so in that
                        // case the inputs stay disabled.
                        if (!this.IsCenterStacked())
                        {
                            comboBoxAnswer.Enabled = false;
                            textBoxAnswer.Enabled = false;
                        }
                    }
                }

            }
        }

        private void LoadWSStartXOverRide()
        {
            ResetControls(true, true, false, false);
            // The window set must be found, because its override flag is read below.
            AWindowset WindowSet = this.GetWindowSet(m_oAnswerControlData.WindowSetID);
           
            // The items are boxed bools, false then true. SelectedItem matches a boxed bool by
            // value, and the override handlers cast the items back to bool.
            comboBoxAnswer.Items.Add(false);
            comboBoxAnswer.Items.Add(true);

            comboBoxAnswer.SelectedItem = WindowSet.XOffSetOverRide;
        }

        private void LoadWSStartYOverRide()
        {
            // Same layout as the X override loader.
            ResetControls(true, true, false, false);
            
            AWindowset WindowSet = this.GetWindowSet(m_oAnswerControlData.WindowSetID);

            comboBoxAnswer.Items.Add(false);
            comboBoxAnswer.Items.Add(true);

            // Selects the item equal to the set's current Y override flag.
            comboBoxAnswer.SelectedItem = WindowSet.YOffSetOverRide;
        }

        private void LoadWSStartX()
        {
            // Text box only.
            ResetControls(false, false, true, true);

            AWindowset WindowSet = this.GetWindowSet(m_oAnswerControlData.WindowSetID);
            // StartX is shown with plain ToString. ProcessSpecialChangeFreeEntry reads it back
            // through ParseFreeNumeric with UOM conversion turned off.
            textBoxAnswer.Text = WindowSet.StartX.ToString();
        }

        private void LoadWSStartY()
        {
            ResetControls(false, false, true, true);
            // Mirrors LoadWSStartX for the vertical position.
            AWindowset WindowSet = this.GetWindowSet(m_oAnswerControlData.WindowSetID);
            textBoxAnswer.Text = WindowSet.StartY.ToString();
        }

        private void LoadWindowStartXData()
        {
            ResetControls(false, false, true, true);

            // Only the first window in the selection is read, and ApplyWindowStartX writes only
            // that window as well.
            AWindow Window = m_oDECConfiguration.WindowGroup.GetWindow(m_oAnswerControlData.Windows[0]);
            textBoxAnswer.Text = Window.StartX.ToString();
        }

        private void LoadWSSizing()
        {
            ResetControls(true, true, false, false);

            // GrowSize maps to one of two resource strings. ApplyWindowSetSizing maps back by
            // comparing against GrowAsNeeded, so any other text means KeepSize.
            string SelectedValue = this.GetWindowSet(m_oAnswerControlData.WindowSetID).GrowSize ? BusinessLogic.Resources.Strings.GrowAsNeeded : BusinessLogic.Resources.Strings.KeepSize;
            comboBoxAnswer.Items.Add(BusinessLogic.Resources.Strings.GrowAsNeeded);
            comboBoxAnswer.Items.Add(BusinessLogic.Resources.Strings.KeepSize);
            comboBoxAnswer.SelectedItem = SelectedValue;
        }

        private void LoadWSFacing()
        {
            ResetControls(true, true, false, false);

            // Facing is listed as Left then Right and selected by enum value.
            AWindowset WindowSet = this.GetWindowSet(m_oAnswerControlData.WindowSetID);

            comboBoxAnswer.Items.Add(FacingTypes.Left);
            comboBoxAnswer.Items.Add(FacingTypes.Right);

            comboBoxAnswer.SelectedItem = WindowSet.Facing;
        }

        private void LoadFacingData()
        {
            ResetControls(true, true, false, false);

            // As with StartX, only the first selected window's facing is shown.
            AWindow Window = m_oDECConfiguration.WindowGroup.GetWindow(m_oAnswerControlData.Windows[0]);

            comboBoxAnswer.Items.Add(FacingTypes.Left);
            comboBoxAnswer.Items.Add(FacingTypes.Right);

            comboBoxAnswer.SelectedItem = Window.Facing;
        }
        private void LoadWGSizing()
        {
            ResetControls(true, true, false, false);

            // Uses the window group carried on the data object, not the configuration's
            // WindowGroup, and ApplyWindowGroupSizing writes to the same object.
            string SelectedValue = m_oAnswerControlData.WindowGroup.GrowSize ? BusinessLogic.Resources.Strings.GrowAsNeeded : BusinessLogic.Resources.Strings.KeepSize;
            comboBoxAnswer.Items.Add(BusinessLogic.Resources.Strings.GrowAsNeeded);
            comboBoxAnswer.Items.Add(BusinessLogic.Resources.Strings.KeepSize);
            comboBoxAnswer.SelectedItem = SelectedValue;
        }

        private void LoadWindowSetDimensionData()
        {
            // The list is cleared again inside BeginUpdate; this loader also runs while m_bLoading
            // is true.
            comboBoxAnswer.BeginUpdate();
            comboBoxAnswer.Items.Clear();
            // Both inputs are shown and enabled first; the switch below then hides one and sets
            // Enabled from the tip-to-tip and Locked rules.
            ResetControls();
            if ((m_oAnswerControlData != null) && (m_oAnswerControlData.SelectedDimension != null))
            {

                // Needed for its TipToTipType and CustomMulling flags.
                AWindowset WindowSet = this.GetWindowSet(m_oAnswerControlData.WindowSetID);

                string sCurrentAnswerDisplayName;
                switch (m_oAnswerControlData.SelectedDimension.QuestionType)
                {
                    case QuestionTypes.ManyChoice:
                        {
                            textBoxAnswer.Visible = false;
                            comboBoxAnswer.Visible = true;

                            if (m_oAnswerControlData.SelectedDimension.CurrentAnswer != null)
                            {
                                sCurrentAnswerDisplayName = m_oAnswerControlData.SelectedDimension.CurrentAnswer.DisplayName;
                            }
                            else
                            {
                                sCurrentAnswerDisplayName = string.Empty;
                            }

                            //Do not allow tip to tip changing -- they can only be changed via delta computations
                            if (WindowSet.TipToTipType == TipToTipTypes.FrameSetCheckTTOnly || WindowSet.TipToTipType == TipToTipTypes.InsertSet ||
                                WindowSet.TipToTipType == TipToTipTypes.FrameSetFamilyManufactured || WindowSet.TipToTipType == TipToTipTypes.FrameSetFamilyManufacturedTTOnly)
                            {
                                comboBoxAnswer.Enabled = false;
                            }
                            else
                            {
                                comboBoxAnswer.Enabled = !m_oAnswerControlData.SelectedDimension.Locked;
                            }

                            sCurrentAnswerDisplayName = m_oHelperFunctions.ConvertForDisplay(sCurrentAnswerDisplayName, m_oAnswerControlData.SelectedDimension);

                            foreach (Answer Ans in m_oAnswerControlData.SelectedDimension.Answers)
                            {
                                if (Ans.Visible)
                                {
                                    DisplayAnswer DisplayAns = Ans.CloneForDisplay();
                                    m_oHelperFunctions.ConvertForDisplay(DisplayAns, m_oAnswerControlData.SelectedDimension);

                                    comboBoxAnswer.Items.Add(DisplayAns);

                                    // Unlike LoadDimensionData, selection here uses Equals against
                                    // CurrentAnswer.
                                    if (Ans.Equals(m_oAnswerControlData.SelectedDimension.CurrentAnswer))
                                    {
                                        comboBoxAnswer.SelectedItem = DisplayAns;
                                    }
                                }
                            }
                            break;
                        }

                    case QuestionTypes.FreeNumeric:
                        textBoxAnswer.Visible = true;
                        comboBoxAnswer.Visible = false;


                        // Only -1.0f blanks the box here, and other values are shown with raw
                        // ToString without ConvertForDisplay.
                        if (m_oAnswerControlData.SelectedDimension.Value == -1.0f)
                        {
                            sCurrentAnswerDisplayName = string.Empty;
                        }
                        else
                        {
                            sCurrentAnswerDisplayName = m_oAnswerControlData.SelectedDimension.Value.ToString();
                        }

                        textBoxAnswer.Text = sCurrentAnswerDisplayName;

                        //Do not allow tip to tip changing -- they can only be changed via delta computations
                        if (WindowSet.TipToTipType == TipToTipTypes.FrameSetCheckTTOnly || WindowSet.TipToTipType == TipToTipTypes.InsertSet ||
                            WindowSet.TipToTipType == TipToTipTypes.FrameSetAdvancedMfg ||
                            WindowSet.TipToTipType == TipToTipTypes.FrameSetFamilyManufactured || WindowSet.TipToTipType == TipToTipTypes.FrameSetFamilyManufacturedTTOnly)
                        {
                            textBoxAnswer.Enabled = false;
                        }
                        else
                        {
                            textBoxAnswer.Enabled = !m_oAnswerControlData.SelectedDimension.Locked;
                        }

                        break;
                }

                // For more than one window set with this set not custom-mulled, a Width or
                // UnDefined dimension is decided by AllowResizingOfStackedUnits alone. This
                // overrides the tip-to-tip and Locked results above: true enables both inputs and
                // false disables both.
                if (m_oDECConfiguration.WindowGroup.WindowSets.Count > 1 && !WindowSet.CustomMulling)
                {
                    if (m_oAnswerControlData.SelectedDimension.MeasurementKind == MeasurementTypes.Width || m_oAnswerControlData.SelectedDimension.MeasurementKind == MeasurementTypes.UnDefined)
                    {
                        if (m_oDECConfiguration.AppConfig.AllowResizingOfStackedUnits)
                        {
                            textBoxAnswer.Enabled = true;//these else blocks are not in the other pieces of dimension or wsDimension code
                            comboBoxAnswer.Enabled = true;
                        }
                        else
                        {
                            textBoxAnswer.Enabled = false;
                            comboBoxAnswer.Enabled = false;
                        }
                    }
                }

                // Checked last so the display-only tip-to-tip kind stays read-only regardless of
                // every rule before it.
                if (m_oAnswerControlData.Type == AnswerControlDataTypes.TipToTipDimensionDisplay)
                {
                    textBoxAnswer.Enabled = false;
                    comboBoxAnswer.Enabled = false;
                }
            }
            // Pairs with the BeginUpdate at the top of this loader.
            comboBoxAnswer.EndUpdate();
        }

        /// <summary>
        /// Same structure as the window set loader, but the tip-to-tip type is read from the data's
        /// WindowGroup and there is no stacked-units rule.
        /// </summary>
        private void LoadWindowGroupDimensionData()
        {
            comboBoxAnswer.BeginUpdate();
            comboBoxAnswer.Items.Clear();
            ResetControls();
            if ((m_oAnswerControlData != null) && (m_oAnswerControlData.SelectedDimension != null))
            {
                string sCurrentAnswerDisplayName;
                switch (m_oAnswerControlData.SelectedDimension.QuestionType)
                {
                    case QuestionTypes.ManyChoice:
                        {
                            textBoxAnswer.Visible = false;
                            comboBoxAnswer.Visible = true;

                            if (m_oAnswerControlData.SelectedDimension.CurrentAnswer != null)
                            {
                                sCurrentAnswerDisplayName = m_oAnswerControlData.SelectedDimension.CurrentAnswer.DisplayName;
                            }
                            else
                            {
                                sCurrentAnswerDisplayName = string.Empty;
                            }

                            //Do not allow tip to tip changing -- they can only be changed via delta computations
                            if (m_oAnswerControlData.WindowGroup.TipToTipType == TipToTipTypes.FrameSetCheckTTOnly || m_oAnswerControlData.WindowGroup.TipToTipType == TipToTipTypes.InsertSet ||
                                m_oAnswerControlData.WindowGroup.TipToTipType == TipToTipTypes.FrameSetFamilyManufactured || m_oAnswerControlData.WindowGroup.TipToTipType == TipToTipTypes.FrameSetFamilyManufacturedTTOnly)
                            {
                                comboBoxAnswer.Enabled = false;
                            }
                            else
                            {
                                comboBoxAnswer.Enabled = !m_oAnswerControlData.SelectedDimension.Locked;
                            }

                            sCurrentAnswerDisplayName = m_oHelperFunctions.ConvertForDisplay(sCurrentAnswerDisplayName, m_oAnswerControlData.SelectedDimension);

                            foreach (Answer Ans in m_oAnswerControlData.SelectedDimension.Answers)
                            {
                                if (Ans.Visible)
                                {
                                    DisplayAnswer DisplayAns = Ans.CloneForDisplay();
                                    m_oHelperFunctions.ConvertForDisplay(DisplayAns, m_oAnswerControlData.SelectedDimension);

                                    comboBoxAnswer.Items.Add(DisplayAns);

                                    if (Ans.Equals(m_oAnswerControlData.SelectedDimension.CurrentAnswer))
                                    {
                                        comboBoxAnswer.SelectedItem = DisplayAns;
                                    }
                                }
                            }
                            break;
                        }

                    case QuestionTypes.FreeNumeric:
                        textBoxAnswer.Visible = true;
                        comboBoxAnswer.Visible = false;

                        // Only -1.0f gives an empty box; other values are shown with raw ToString.
                        if (m_oAnswerControlData.SelectedDimension.Value == -1.0f)
                        {
                            sCurrentAnswerDisplayName = string.Empty;
                        }
                        else
                        {
                            sCurrentAnswerDisplayName = m_oAnswerControlData.SelectedDimension.Value.ToString();
                        }

                        textBoxAnswer.Text = sCurrentAnswerDisplayName;

                        //Do not allow tip to tip changing -- they can only be changed via delta computations
                        if (m_oAnswerControlData.WindowGroup.TipToTipType == TipToTipTypes.FrameSetCheckTTOnly || m_oAnswerControlData.WindowGroup.TipToTipType == TipToTipTypes.InsertSet ||
                            m_oAnswerControlData.WindowGroup.TipToTipType == TipToTipTypes.FrameSetAdvancedMfg ||
                            m_oAnswerControlData.WindowGroup.TipToTipType == TipToTipTypes.FrameSetFamilyManufactured || m_oAnswerControlData.WindowGroup.TipToTipType == TipToTipTypes.FrameSetFamilyManufacturedTTOnly)
                        {
                            textBoxAnswer.Enabled = false;
                        }
                        else
                        {
                            textBoxAnswer.Enabled = !m_oAnswerControlData.SelectedDimension.Locked;
                        }

                        break;
                }

                // The display-only kind is disabled last, as in the window set loader.
                if (m_oAnswerControlData.Type == AnswerControlDataTypes.TipToTipDimensionDisplay)
                {
                    textBoxAnswer.Enabled = false;
                    comboBoxAnswer.Enabled = false;
                }

            }
            comboBoxAnswer.EndUpdate();
        }

        private void LoadQuestionData()
        {
            // Unlike the other loaders this one does not call ResetControls. It sets Visible
            // directly, so it does not consult m_bShowSelectionControls.
            comboBoxAnswer.BeginUpdate();
            comboBoxAnswer.Items.Clear();
            if ((m_oAnswerControlData != null) && (m_oAnswerControlData.SelectedQuestion != null))
            {
                string sCurrentAnswerDisplayName;
                switch (m_oAnswerControlData.SelectedQuestion.QuestionType)
                {
                    case QuestionTypes.ManyChoice:
                        {
                            comboBoxAnswer.Visible = true;
                            textBoxAnswer.Visible = false;
                            // DropDownList keeps the user to listed answers only.
                            comboBoxAnswer.DropDownStyle = ComboBoxStyle.DropDownList;

                            // A null current answer gets the mixed label; otherwise the display
                            // name is converted with the question's settings.
                            if (m_oAnswerControlData.SelectedQuestion.CurrentAnswer == null)
                            {
                                sCurrentAnswerDisplayName = this.sMixedAnswerLabel;
                            }
                            else
                            {
                                sCurrentAnswerDisplayName = m_oAnswerControlData.SelectedQuestion.CurrentAnswer.DisplayName;
                                sCurrentAnswerDisplayName = m_oHelperFunctions.ConvertForDisplay(sCurrentAnswerDisplayName, m_oAnswerControlData.SelectedQuestion);
                            }



                            foreach (Answer Ans in m_oAnswerControlData.SelectedQuestion.Answers)
                            {
                                if (Ans.Visible)
                                {
                                    DisplayAnswer DisplayAns = Ans.CloneForDisplay();
                                    // Conversion changes the clone in place. The Answer objects in
                                    // the question are not altered.
                                    m_oHelperFunctions.ConvertForDisplay(DisplayAns, m_oAnswerControlData.SelectedQuestion);
                                    comboBoxAnswer.Items.Add(DisplayAns);

                                    if (Ans.Equals(m_oAnswerControlData.SelectedQuestion.CurrentAnswer))
                                    {
                                        comboBoxAnswer.SelectedItem = DisplayAns;
                                    }
                                }
                            }
                            break;
                        }

                    case QuestionTypes.FreeNumeric:
                        {
                            comboBoxAnswer.Visible = false;
                            textBoxAnswer.Visible = true;
                            // -666.666f shows the mixed label and -1.0f shows an empty box. Any
                            // other value is turned into text, parsed back and converted; for
                            // example 36.5 becomes "36.5" and then whatever ConvertForDisplay
                            // returns for it.
                            if (m_oAnswerControlData.SelectedQuestion.CurrentFloatValue == -666.666f)
                            {
                                sCurrentAnswerDisplayName = sMixedAnswerLabel;
                            }
                            else if (m_oAnswerControlData.SelectedQuestion.CurrentFloatValue == -1.0f)
                            {
                                sCurrentAnswerDisplayName = string.Empty;
                            }
                            else
                            {
                                sCurrentAnswerDisplayName = m_oAnswerControlData.SelectedQuestion.CurrentFloatValue.ToString();
                                // If parsing or conversion throws, the raw ToString text from the
                                // line above stays in the box.
                                try
                                {
                                    sCurrentAnswerDisplayName = m_oHelperFunctions.ConvertForDisplay(float.Parse(sCurrentAnswerDisplayName), m_oAnswerControlData.SelectedQuestion);
                                }
                                catch { }  // if the float value can't be converted to a display, that's ok, since it might be a "Range"
                            }
                            textBoxAnswer.Text = sCurrentAnswerDisplayName;

                            break;
                        }
                    case QuestionTypes.YesNo:
                        {
                            comboBoxAnswer.Visible = true;
                            textBoxAnswer.Visible = false;
                            comboBoxAnswer.DropDownStyle = ComboBoxStyle.DropDownList;

                            if (m_oAnswerControlData.SelectedQuestion.CurrentAnswer == null)
                            {
                                sCurrentAnswerDisplayName = sMixedAnswerLabel;
                            }
                            else
                            {
                                // YesNo names are shown without ConvertForDisplay, unlike
                                // ManyChoice.
                                sCurrentAnswerDisplayName = m_oAnswerControlData.SelectedQuestion.CurrentAnswer.DisplayName;
                            }

                            foreach (Answer Ans in m_oAnswerControlData.SelectedQuestion.Answers)
                            {
                                if (Ans.Visible)
                                {
                                    DisplayAnswer DisplayAns = Ans.CloneForDisplay();
                                    comboBoxAnswer.Items.Add(DisplayAns);

                                    if (Ans.Equals(m_oAnswerControlData.SelectedQuestion.CurrentAnswer))
                                    {
                                        comboBoxAnswer.SelectedItem = DisplayAns;
                                    }
                                }
                            }
                            break;
                        }
                    case QuestionTypes.FreeEntry:
                        {
                            comboBoxAnswer.Visible = false;
                            textBoxAnswer.Visible = true;
                            // The stored string goes into the box as is; it is not converted.
                            sCurrentAnswerDisplayName = m_oAnswerControlData.SelectedQuestion.CurrentStringValue;
                            textBoxAnswer.Text = sCurrentAnswerDisplayName;
                            break;
                        }
                    default:
                        // Unhandled question types return before the enable rule, leaving the
                        // Visible settings from before.
                        return;
                }

                // The all-units rule wins over Locked. Otherwise both inputs follow Locked
                // together, including the input that is hidden.
                if (m_oAnswerControlData.SelectedQuestion.RequireAllUnitsInWindowSetSelected == true && !m_oHelperFunctions.AllUnitsSelected(m_oAnswerControlData.Windows, m_oAnswerControlData.SelectedQuestion, m_oAnswerControlData.SelectedQuestionGroup))
                {
                    comboBoxAnswer.Enabled = false;
                    textBoxAnswer.Enabled = false;
                }
                else
                {
                    comboBoxAnswer.Enabled = !m_oAnswerControlData.SelectedQuestion.Locked;
                    textBoxAnswer.Enabled = !m_oAnswerControlData.SelectedQuestion.Locked;
                }
            }
            comboBoxAnswer.EndUpdate();
        }

        private void ResetControls()
        {
            // Shows and enables both inputs; LoadWindowSetDimensionData and
            // LoadWindowGroupDimensionData then narrow this down.
            ResetControls(true, true, true, true);
        }

        private void ResetControls(bool ComboVisible, bool ComboEnabled, bool TextEnabled, bool TextVisible)
        {
            // With selection controls turned off both inputs are hidden and their Enabled state is
            // left as it was.
            if (m_bShowSelectionControls)
            {
                comboBoxAnswer.Visible = ComboVisible;
                textBoxAnswer.Visible = TextVisible;
                comboBoxAnswer.Enabled = ComboEnabled;
                textBoxAnswer.Enabled = TextEnabled;
            }
            else
            {
                comboBoxAnswer.Visible = false;
                textBoxAnswer.Visible = false;
            }
        }

        #region Backend methods

        /// <summary>
        /// Gets the window set corresponding to the passed in group of windows
        /// If implied, make sure there is only one answer in the list of windows
        /// </summary>
        /// <param name="Windows"></param>
        /// <returns></returns>
        private WindowSetList GetWindowSets(List<Guid> Windows)
        {
            // Returns each window set holding at least one of the given windows, in order of first
            // hit and without duplicates. For example, windows A and B in set 1 and C in set 2
            // give [set 1, set 2]; unknown IDs add nothing.
            WindowSetList oWindowSetList = new WindowSetList();

            foreach (Guid oWindowID in Windows)
            {
                bool bFound = false;
                foreach (AWindowset oWindowSet in m_oDECConfiguration.WindowGroup.WindowSets)
                {
                    foreach (AWindow oWindow in oWindowSet.Windows)
                    {
                        if (oWindow.ID ==oWindowID)
                        {
                            if (!oWindowSetList.Contains(oWindowSet))
                            {
                                oWindowSetList.Add(oWindowSet);
                            }
                            // Once the owning set is found, both loops stop, so each window ID is
                            // placed in at most one set.
                            bFound = true;
                            break;
                        }
                    }
                    if (bFound)
                    {
                        break;
                    }
                }
            }

            return oWindowSetList;
        }

        #region Apply Delegates

        /// <summary>
        /// Applies the Grille Pattern question to the windows in the passed in array list and if required mixes the answers
        /// </summary>
        /// <param name="AnswerID">Guid of the new Answer</param>
        /// <returns>Returns true if the answer changed</returns>
        private bool ApplyGrillePatternQuestion(Guid AnswerID)
        {
            // Each apply call builds a new Applicator over the configuration's WindowGroup and
            // resolves the window IDs to window objects at call time, marking the answer as made
            // by the user.
            return new Applicator(m_oDECConfiguration.WindowGroup).ApplyGrillePatternQuestionToWindowList(m_oAnswerControlData.SelectedQuestion, AnswerID, m_oDECConfiguration.WindowGroup.GetWindows(m_oAnswerControlData.Windows), AnsweredBy.User);
        }
        private bool ApplyGrillePatternQuestion(string Answer)
        {
            return new Applicator(m_oDECConfiguration.WindowGroup).ApplyGrillePatternQuestionToWindowList(m_oAnswerControlData.SelectedQuestion, Answer, m_oDECConfiguration.WindowGroup.GetWindows(m_oAnswerControlData.Windows), AnsweredBy.User);
        }
        private bool ApplyGrillePatternQuestion(float Answer)
        {
            return new Applicator(m_oDECConfiguration.WindowGroup).ApplyGrillePatternQuestionToWindowList(m_oAnswerControlData.SelectedQuestion, Answer, m_oDECConfiguration.WindowGroup.GetWindows(m_oAnswerControlData.Windows), AnsweredBy.User);
        }
        /// <summary>
        /// ProcessQuestionChangeDropDown passes the answer's BackendName here. The configuration
        /// flag decides which overload receives it: the one taking an extra true argument, or the
        /// plain one.
        /// </summary>
        private bool ApplyGrillePatternQuestionAnswer(string AnswerDisplayName)
        {
            //Code block to use the DisplayName instead of BackendName when applying the GrillePattern
            Applicator applicator = new Applicator(m_oDECConfiguration.WindowGroup);
            // Each link is null-checked, so a missing configuration or AppConfig falls through to
            // the plain overload.
            if (this.m_oDECConfiguration != null && this.m_oDECConfiguration.AppConfig != null && this.m_oDECConfiguration.AppConfig.UseDisplayNameForGrillePatternQuestionChanges == true)
            {
                return applicator.ApplyGrillePatternQuestionAnswerToWindowList(m_oAnswerControlData.SelectedQuestion, AnswerDisplayName, m_oDECConfiguration.WindowGroup.GetWindows(m_oAnswerControlData.Windows), true, AnsweredBy.User);
            }
            else
            {
                return applicator.ApplyGrillePatternQuestionAnswerToWindowList(m_oAnswerControlData.SelectedQuestion, AnswerDisplayName, m_oDECConfiguration.WindowGroup.GetWindows(m_oAnswerControlData.Windows), AnsweredBy.User);
            }
        }
        private bool ApplyGrilleAppQuestion(Guid AnswerID)
        {
            return new Applicator(m_oDECConfiguration.WindowGroup).ApplyGrilleAppQuestionToWindowList(m_oAnswerControlData.SelectedQuestion, AnswerID, m_oDECConfiguration.WindowGroup.GetWindows(m_oAnswerControlData.Windows), AnsweredBy.User);
        }
        private bool ApplyGrilleAppQuestion(string Answer)
        {
            return new Applicator(m_oDECConfiguration.WindowGroup).ApplyGrilleAppQuestionToWindowList(m_oAnswerControlData.SelectedQuestion, Answer, m_oDECConfiguration.WindowGroup.GetWindows(m_oAnswerControlData.Windows), AnsweredBy.User);
        }
        private bool ApplyGrilleAppQuestion(float Answer)
        {
            return new Applicator(m_oDECConfiguration.WindowGroup).ApplyGrilleAppQuestionToWindowList(m_oAnswerControlData.SelectedQuestion, Answer, m_oDECConfiguration.WindowGroup.GetWindows(m_oAnswerControlData.Windows), AnsweredBy.User);
        }

        /// <summary>
        /// Applies the question to the windows in the passed in array list and if required mixes the answers
        /// </summary>
        /// <param name="Answer">Guid of the new Answer</param>
        /// <returns>Returns true if the answer changed</returns>
        private bool ApplyQuestion(Guid AnswerID)
        {
            // Unlike the grille variants, question applies also pass SelectedQuestionGroup to the
            // Applicator.
            return new WeltaRia.CommonQAManagement.Applicator(m_oDECConfiguration.WindowGroup).ApplyQuestionToWindowList(m_oAnswerControlData.SelectedQuestionGroup, m_oAnswerControlData.SelectedQuestion, AnswerID, m_oDECConfiguration.WindowGroup.GetWindows(m_oAnswerControlData.Windows), AnsweredBy.User);
        }
        private bool ApplyQuestion(string Answer)
        {
            return new WeltaRia.CommonQAManagement.Applicator(m_oDECConfiguration.WindowGroup).ApplyQuestionToWindowList(m_oAnswerControlData.SelectedQuestionGroup, m_oAnswerControlData.SelectedQuestion, Answer, m_oDECConfiguration.WindowGroup.GetWindows(m_oAnswerControlData.Windows), AnsweredBy.User);
        }
        private bool ApplyQuestion(float Answer)
        {
            return new WeltaRia.CommonQAManagement.Applicator(m_oDECConfiguration.WindowGroup).ApplyQuestionToWindowList(m_oAnswerControlData.SelectedQuestionGroup, m_oAnswerControlData.SelectedQuestion, Answer, m_oDECConfiguration.WindowGroup.GetWindows(m_oAnswerControlData.Windows), AnsweredBy.User);
        }

        /// <summary>
        /// Applies the wrapping question answer value to the windows in the passed in array list and if required mixes the answers
        /// </summary>
        /// <param name="Answer">Guid of the new Answer</param>
        /// <returns>Returns true if the answer changed</returns>
        private bool ApplyWrapQuestion(Guid AnswerID)
        {
            // Relies on m_oWrapQuestionData, which LoadData sets only for WrappingQuestion and
            // WrappingCommentRoom data.
            return new WeltaRia.CommonQAManagement.Applicator(m_oDECConfiguration.WindowGroup).ApplyQuestionToWrapping(m_oAnswerControlData.SelectedQuestionGroup, m_oAnswerControlData.SelectedQuestion, AnswerID, m_oWrapQuestionData.MullWindowGroupID, AnsweredBy.User);
        }
        private bool ApplyWrapQuestion(string Answer)
        {
            return new WeltaRia.CommonQAManagement.Applicator(m_oDECConfiguration.WindowGroup).ApplyQuestionToWrapping(m_oAnswerControlData.SelectedQuestionGroup, m_oAnswerControlData.SelectedQuestion, Answer, m_oWrapQuestionData.MullWindowGroupID, AnsweredBy.User);
        }
        private bool ApplyWrapQuestion(float Answer)
        {
            return new WeltaRia.CommonQAManagement.Applicator(m_oDECConfiguration.WindowGroup).ApplyQuestionToWrapping(m_oAnswerControlData.SelectedQuestionGroup, m_oAnswerControlData.SelectedQuestion, Answer, m_oWrapQuestionData.MullWindowGroupID, AnsweredBy.User);
        }

        /// <summary>
        /// Applies the window starting x location to the window
        /// </summary>
        /// <param name="Answer">New value</param>
        private void ApplyWindowStartX(float StartX)
        {
            // Only the first selected window is changed. If that window is not found, nothing
            // changes.
            AWindow Window = m_oDECConfiguration.WindowGroup.GetWindow(m_oAnswerControlData.Windows[0]);
            if (Window != null)
            {
                Window.StartX = StartX;
            }
        }

        /// <summary>
        /// Applies the windowset starting x location to the windowset
        /// </summary>
        /// <param name="Answer">New value</param>
        private void ApplyWindowSetStartX(float StartX)
        {
            // If no window set matches the ID, the call does nothing.
            AWindowset WindowSet = this.GetWindowSet(m_oAnswerControlData.WindowSetID);
            if (WindowSet != null)
            {
                WindowSet.StartX = StartX;
            }
        }

        /// <summary>
        /// Applies the windowset starting y location to the windowset
        /// </summary>
        /// <param name="Answer">New value</param>
        private void ApplyWindowSetStartY(float StartY)
        {
            AWindowset WindowSet = this.GetWindowSet(m_oAnswerControlData.WindowSetID);
            if (WindowSet != null)
            {
                WindowSet.StartY = StartY;
            }
        }

        private void ApplyWindowSetStartYOverRide(bool overRide)
        {
            // Writes the flag that LoadWSStartYOverRide displays.
            AWindowset WindowSet = this.GetWindowSet(m_oAnswerControlData.WindowSetID);
            if (WindowSet != null)
            {
                WindowSet.YOffSetOverRide = overRide;
            }
        }

        private void ApplyWindowSetStartXOverRide(bool overRide)
        {
            // Writes the flag that LoadWSStartXOverRide displays.
            AWindowset WindowSet = this.GetWindowSet(m_oAnswerControlData.WindowSetID);
            if (WindowSet != null)
            {
                WindowSet.XOffSetOverRide = overRide;
            }
        }

        /// <summary>
        /// Sets the windowset sizing mode
        /// </summary>
        /// <param name="Sizing"></param>
        private void ApplyWindowSetSizing(string Sizing)
        {
            AWindowset WindowSet = this.GetWindowSet(m_oAnswerControlData.WindowSetID);
            if (WindowSet != null)
            {
                // Any text other than the GrowAsNeeded resource string sets GrowSize to false.
                WindowSet.GrowSize = Sizing == BusinessLogic.Resources.Strings.GrowAsNeeded;
            }
        }

        /// <summary>
        /// Sets the window set facing
        /// </summary>
        /// <param name="Answer"></param>
        private void ApplyWindowSetFacing(FacingTypes type)
        {
            AWindowset WindowSet = this.GetWindowSet(m_oAnswerControlData.WindowSetID);
            if (WindowSet != null)
            {
                // Only an actual change is written. The new facing is recorded as answered by the
                // user, and the window group is then told which set changed.
                if (WindowSet.Facing != type)
                {
                    WindowSet.SetFacingAndFacingAnsweredBy(type, AnsweredBy.User);
                    m_oDECConfiguration.WindowGroup.FacingChanged(WindowSet.ID);
                }
            }
        }


        /// <summary>
        /// Sets the window facing
        /// </summary>
        /// <param name="Answer"></param>
        private void ApplyWindowFacing(FacingTypes type)
        {
            AWindow Window = m_oDECConfiguration.WindowGroup.GetWindow(m_oAnswerControlData.Windows[0]);
            if (Window != null)
            {
                // Window facing is assigned directly. Unlike the window set version, no
                // answered-by value is recorded and the group is not notified.
                if (Window.Facing != type)
                {
                    Window.Facing = type;
                }
            }
        }

        /// <summary>
        /// Sets the window group sizing mode
        /// </summary>
        /// <param name="Answer"></param>
        private void ApplyWindowGroupSizing(string Sizing)
        {
            // Writes to the data object's WindowGroup; no refill or lookup is needed.
            m_oAnswerControlData.WindowGroup.GrowSize = Sizing == BusinessLogic.Resources.Strings.GrowAsNeeded;
        }


        #endregion
        #region Process Events

        /// <summary>
        /// Applies the selected grille pattern
        /// </summary>
        /// <param name="SelectedGrillePattern"></param>
        private void ProcessGrillePattern(AGrillePattern SelectedGrillePattern)
        {
            bool AnswerChanged = false;

            AnswerControlGrillePattern oAnswerControlGrillePattern = (AnswerControlGrillePattern)m_oAnswerControlData;
                // Each selected window looks up the pattern by GPI in its own AllGrillePatterns. A
                // window that has no such pattern, or has it hidden, is skipped.
                foreach (AWindow Win in m_oDECConfiguration.WindowGroup.GetWindows(m_oAnswerControlData.Windows))
                {
                        AGrillePattern GPattern = Win.AllGrillePatterns.FindByGPI(SelectedGrillePattern.GPI);
                        if (GPattern != null && GPattern.Visible)
                        {
                            // Applied only when the window has no pattern or a different GPI, so
                            // picking the current pattern again changes nothing.
                            if ((Win.Grillepattern == null) || (Win.Grillepattern.GPI != GPattern.GPI))
                            {
                                AnswerChanged = true;
                                m_oDECConfiguration.WindowGroup.GrilleEngine.ApplyGrillePatternToWindow(Win, GPattern);
                            }
                        }
                }


                if (AnswerChanged)
                {
                    // Any change refills the windows and then raises PropertyChanged(true, false).
                    // With no change, F8 is raised through UserKeyDown instead.
                    CallWidowsetFillWindows();

                    if (PropertyChanged != null)
                    {
                        PropertyChanged(true, false);
                    }
                }
                else if (UserKeyDown != null)
                {
                    UserKeyDown(Keys.F8);
                }
        }

        private void ProcessGrilleApp(AGrilleApp SelectedGrilleApp)
        {
            bool AnswerChanged = false;

            AnswerControlGrilleApp oAnswerControlGrilleApp = (AnswerControlGrilleApp)m_oAnswerControlData;
                // Same per-window lookup as grille patterns, using GAI in each window's
                // AllGrilleApps.
                foreach (AWindow Win in m_oDECConfiguration.WindowGroup.GetWindows(m_oAnswerControlData.Windows))
                {
                        AGrilleApp GApp = Win.AllGrilleApps.FindByGAI(SelectedGrilleApp.GAI);
                        if (GApp != null && GApp.Visible)
                        {
                            // A window that already uses this GAI is left alone.
                            if ((Win.Grilleapp == null) || (Win.Grilleapp.GAI != GApp.GAI))
                            {
                                AnswerChanged = true;
                                m_oDECConfiguration.WindowGroup.GrilleEngine.ApplyGrilleAppToWindow(Win, GApp);
                            }
                        }
                }


                if (AnswerChanged)
                {
                    // Refill, then PropertyChanged(true, false); F8 when nothing changed.
                    CallWidowsetFillWindows();

                    if (PropertyChanged != null)
                    {
                        PropertyChanged(true, false);
                    }
                }
                else if (UserKeyDown != null)
                {
                    UserKeyDown(Keys.F8);
                }
        }

        /// <summary>
        /// Process any change events from a question with a combobox
        /// </summary>
        private void ProcessQuestionChangeDropDown()
        {
            // A cleared selection does nothing: no apply, no event and no timing record.
            if (comboBoxAnswer.SelectedItem != null)
            {
                bool AnswerChanged = false;
                // Grille question types set this to true, and it becomes the first PropertyChanged
                // argument.
                bool RefreshOnly = false; //Used to set the recorded data for the last event to indicate the question was answered but the answer did not change
                // Safe only while a question loader filled the combo with DisplayAnswer items, as
                // this handler requires.
                DisplayAnswer DisplayAns = (DisplayAnswer)comboBoxAnswer.SelectedItem;
                DateTime start;
                DateTime end;
                TimedInfoOperation TIOperation = TimedInfoOperation.UnknownOrNA;

                // The start time is taken before the apply, so the recorded time covers the
                // business logic.
                start = System.DateTime.Now;
                if (m_oAnswerControlData.Type == AnswerControlDataTypes.WindowQuestion)
                {
                    TIOperation = TimedInfoOperation.ApplyQuestionToWindow;
                    AnswerChanged = this.ApplyQuestion(DisplayAns.ID);
                }
                else if (m_oAnswerControlData.Type == AnswerControlDataTypes.WrappingQuestion)
                {
                    TIOperation = TimedInfoOperation.ApplyQuestionToMullWindowGroup;
                    AnswerChanged = this.ApplyWrapQuestion(DisplayAns.ID);
                }
                else if (m_oAnswerControlData.Type == AnswerControlDataTypes.GrillePatternQuestion)
                {
                    TIOperation = TimedInfoOperation.ApplyQuestionToGrillepattern;
                    // Passes BackendName, which ApplyGrillePatternQuestionAnswer may match as a
                    // display name depending on configuration.
                    AnswerChanged = this.ApplyGrillePatternQuestionAnswer(DisplayAns.BackendName);
                    RefreshOnly = true;
                }
                else if (m_oAnswerControlData.Type == AnswerControlDataTypes.GrilleAppQuestion)
                {
                    TIOperation = TimedInfoOperation.ApplyQuestionToGrilleapplication;
                    AnswerChanged = this.ApplyGrilleAppQuestion(DisplayAns.ID);
                    RefreshOnly = true;
                }
                // End of the business-logic-only time span.
                end = System.DateTime.Now;

                // Each apply method's return value decides between refill plus
                // PropertyChanged(RefreshOnly, true) and an F8 key event.
                if (AnswerChanged)
                {
                    CallWidowsetFillWindows();

                    if (PropertyChanged != null)
                    {
                        PropertyChanged(RefreshOnly, true);
                    }
                }
                else if (UserKeyDown != null)
                {
                    UserKeyDown(Keys.F8);
                }


                // A record is written whether or not the answer changed. If
                // TimeBusinessLogicOnlyForPerformanceData is false, the end time is taken again so
                // refill and event time are included; for example, an apply of 40 ms and a refill
                // of 60 ms record 40 ms or 100 ms.
                if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    if (m_oConfigApp.AppConfig.TimeBusinessLogicOnlyForPerformanceData == false)
                    {
                        end = System.DateTime.Now;
                    }

                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(start, end,
                                                TIOperation, true, ConfiguratorTypes.DECGraphic,
                                                string.Empty, m_oConfigApp.ConfiguratorSessionID, false,
                                                m_oDECConfiguration.WindowGroup.DataAccess.CurrentBrandID);
                }
            }
        }

        /// <summary>
        /// Process any change events from a question with a free entry box
        /// </summary>
        private void ProcessQuestionChangeFreeEntry()
        {
            // Only the grille types set this to true; for window and wrapping questions the apply
            // results are not read, so it stays false.
            bool AnswerChanged = false;
            DateTime start;
            DateTime end;
            TimedInfoOperation TIOperationMain = TimedInfoOperation.UnknownOrNA;
            // Becomes false only when parsing or applying throws. In that case the timing record
            // is skipped, but the refill and event below still run.
            bool SuccessfulSet = true;

            start = System.DateTime.Now;
            end = System.DateTime.Now;

            if ((m_oAnswerControlData != null) && (m_oAnswerControlData.SelectedQuestion != null) && (m_oAnswerControlData.SelectedQuestion.QuestionType == QuestionTypes.FreeNumeric))
            {
                try
                {
                    // The question's UOMConversion setting is passed on together with the
                    // configuration's numeric display parameters.
                    float fNewAnswer = ParseFreeNumeric(textBoxAnswer.Text, m_oAnswerControlData.SelectedQuestion.UOMConversion);

                    if (m_oAnswerControlData.Type == AnswerControlDataTypes.WindowQuestion)
                    {
                        TIOperationMain = TimedInfoOperation.ApplyQuestionToWindow;
                        ApplyQuestion(fNewAnswer);
                    }
                    else if (m_oAnswerControlData.Type == AnswerControlDataTypes.WrappingQuestion)
                    {
                        TIOperationMain = TimedInfoOperation.ApplyQuestionToMullWindowGroup;
                        ApplyWrapQuestion(fNewAnswer);
                    }
                    else if (m_oAnswerControlData.Type == AnswerControlDataTypes.GrillePatternQuestion)
                    {
                        TIOperationMain = TimedInfoOperation.ApplyQuestionToGrillepattern;
                        ApplyGrillePatternQuestion(fNewAnswer);
                        AnswerChanged = true;
                    }
                    else if (m_oAnswerControlData.Type == AnswerControlDataTypes.GrilleAppQuestion)
                    {
                        TIOperationMain = TimedInfoOperation.ApplyQuestionToGrilleapplication;
                        ApplyGrilleAppQuestion(fNewAnswer);
                        AnswerChanged = true;
                    }
                    end = System.DateTime.Now;
                }
                catch
                {
                    SuccessfulSet = false;
                    ZALDETIA.CommonLibrary.ZALDETIABox.Show(DecGraphicResources.Strings.InvalidEntry, "Error");
                }
            }
            else if ((m_oAnswerControlData != null) && (m_oAnswerControlData.SelectedQuestion != null) && (m_oAnswerControlData.SelectedQuestion.QuestionType == QuestionTypes.FreeEntry))
            {
                if (m_oAnswerControlData.Type == AnswerControlDataTypes.WindowQuestion)
                {
                    TIOperationMain = TimedInfoOperation.ApplyQuestionToWindow;
                    ApplyQuestion(textBoxAnswer.Text);
                }
                else if (m_oAnswerControlData.Type == AnswerControlDataTypes.WrappingQuestion)
                {
                    TIOperationMain = TimedInfoOperation.ApplyQuestionToMullWindowGroup;
                    ApplyWrapQuestion(textBoxAnswer.Text);
                }
                else if (m_oAnswerControlData.Type == AnswerControlDataTypes.GrillePatternQuestion)
                {
                    TIOperationMain = TimedInfoOperation.ApplyQuestionToGrillepattern;
                    ApplyGrillePatternQuestion(textBoxAnswer.Text);
                    AnswerChanged = true;
                }
                else if (m_oAnswerControlData.Type == AnswerControlDataTypes.GrilleAppQuestion)
                {
                    TIOperationMain = TimedInfoOperation.ApplyQuestionToGrilleapplication;
                    ApplyGrilleAppQuestion(textBoxAnswer.Text);
                    AnswerChanged = true;
                }
                //In this section GrillePattern / App and free entry are the answers to questions not individaul windows answers so it is ok to set AnswerChanged=true
            }

            // Taken again so a successful set measures up to this point.
            if (SuccessfulSet == true)
            {
                end = System.DateTime.Now;
            }

            //Always perform a grille change since the grille change is used to refresh the image data based on this answer change.  This is because the image control and
            //selection box and textboxes are not directly linked or refreshed based on one another
            CallWidowsetFillWindows();

            if (PropertyChanged != null)
            {
                // The first argument is AnswerChanged, which is true only for grille question
                // types.
                PropertyChanged(AnswerChanged, true);
            }

            if (SuccessfulSet == true && m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
            {
                if (m_oConfigApp.AppConfig.TimeBusinessLogicOnlyForPerformanceData == false)
                {
                    end = System.DateTime.Now;
                }

                // An ApplyQuestionToWindow record is written on every successful set.
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(start, end,
                                            TimedInfoOperation.ApplyQuestionToWindow, true, ConfiguratorTypes.DECGraphic,
                                            string.Empty, m_oConfigApp.ConfiguratorSessionID, false,
                                            m_oDECConfiguration.WindowGroup.DataAccess.CurrentBrandID);

                // A second record is added when the operation is something else: a GrilleApp
                // question gives two records, and a window question gives one. A type that matched
                // no branch leaves UnknownOrNA and also gets the second record.
                if (TIOperationMain != TimedInfoOperation.ApplyQuestionToWindow)
                {
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(start, end,
                                        TIOperationMain, true, ConfiguratorTypes.DECGraphic,
                                        string.Empty, m_oConfigApp.ConfiguratorSessionID, false,
                                        m_oDECConfiguration.WindowGroup.DataAccess.CurrentBrandID);
                }
            }
        }

        /// <summary>
        /// Process changes to the window dimension based on the data we know from the AnswerControlData object.
        /// </summary>
        private void ProcessDimensionChange()
        {
            // Only these four kinds are processed. TipToTipDimensionDisplay and others do nothing
            // here; the display kind is already disabled by its loader.
            switch (m_oAnswerControlData.Type)
            {
                case AnswerControlDataTypes.WindowDimension:
                    this.ProcessWDimensionChange();
                    break;
                case AnswerControlDataTypes.WSDimension:
                    this.ProcessWSDimensionChange();
                    break;
                case AnswerControlDataTypes.TipToTipDimension:
                    this.ProcessTipToDipDimension();
                    break;
                case AnswerControlDataTypes.WGDimension:
                    this.ProcessWGDimensionChange();
                    break;
            }
        }

        /// <summary>
        /// Change anchored size
        /// Need to call FrameSetInformation.UpdateInformatisonInWindowSet
        /// </summary>
        private void ProcessTipToDipDimension()
        {
            bool AnswerChanged = false;
            string UserEntry = textBoxAnswer.Text;

            // Starts at -1, so a failed parse leaves -1 and the check below skips the change
            // silently, without a message.
            float NewValue = -1;
            try
            {
                NewValue = this.ParseFreeNumeric(UserEntry, m_oAnswerControlData.SelectedDimension.ConvertUOM);
            }
            catch
            {
            }

            // Only parsed values above -1 go ahead. For example, "0" proceeds, while "-1" or
            // unparsable text is ignored.
            if (NewValue > -1.0f)
            {
                //1. Get the windowset
                AWindowset WindowSet = this.GetWindowSet(m_oAnswerControlData.WindowSetID);

                //2. Get the dimension from the windowset -- the selectedDimension is from the current, so copy from the new
                foreach (Dimension Dim in WindowSet.Dimensions)
                {
                    // The window set's own dimension is matched to the selected one by
                    // BackendName.
                    if (Dim.BackendName == m_oAnswerControlData.SelectedDimension.BackendName)
                    {
                        AnswerChanged = true;

                        //3. Track the change in the windowset on the new dimension, not the current 
                        DimensionList ChangedFromDims = new DimensionList();
                        // The From list starts with the selected dimension and the To list with
                        // its window-set counterpart, so the two lists stay index-aligned.
                        ChangedFromDims.Add(m_oAnswerControlData.SelectedDimension);

                        DimensionList ChangedToDims = new DimensionList();
                        ChangedToDims.Add(Dim);

                        // Each further tip-to-tip dimension is added once, with its window-set
                        // counterpart looked up by BackendName. GetDimension returns null when no
                        // counterpart exists.
                        foreach (Dimension oDim in m_oAnswerControlData.TipToTipDimensions)
                        {
                            if (!ChangedFromDims.Contains(oDim))
                            {
                                ChangedFromDims.Add(oDim);
                                ChangedToDims.Add(GetDimension(oDim.BackendName));
                            }
                        }

                        // Records the typed value on the selected dimension, with the other
                        // changed dimensions passed in as the From list.
                        WindowSet.TrackTipToTipDimensionChange(ChangedFromDims, m_oAnswerControlData.SelectedDimension, NewValue, AnsweredBy.User);

                        //4. Set Cheat, Size, whatever based on the changes to the window set
                        m_oDECConfiguration.WindowGroup.mullWindowGroups[0].CommonDLL.GetFrameFromTipToTip(ChangedFromDims, ChangedToDims, WindowSet.TipToTipType, WindowSet);


                        //This piece of code is causing delta issues because it
                        //overrides the frame set cheats above when the tip-2-tip values change.
                        foreach (Dimension oDim in ChangedToDims)
                        {
                            // The branch tests Dim, the matched dimension, so every dimension in
                            // the To list is tracked by value or by current answer according to
                            // that one dimension's question type.
                            if (Dim.QuestionType == QuestionTypes.FreeNumeric)
                                WindowSet.TrackDimensionChange(oDim, oDim.Value, AnsweredBy.User);
                            else
                                WindowSet.TrackDimensionChange(oDim, oDim.CurrentAnswer, AnsweredBy.User);
                        }
                        
                        // Only the first dimension with the matching BackendName is processed.
                        break;
                    }
                }
            }

            if (AnswerChanged)
            {
                // Re-centers a center-stacked set before the refill, so the refilled windows see
                // the new StartX.
                this.CenterStack();
                CallWidowsetFillWindows();
                if (PropertyChanged != null)
                {
                    PropertyChanged(false, false);
                }
            }
        }

        /// <summary>
        /// Linear search of the current window set's dimensions by BackendName; returns null when
        /// there is no match.
        /// </summary>
        private Dimension GetDimension(string BackendName)
        {
            Dimension RetVal = null;
            AWindowset WindowSet = this.GetWindowSet(m_oAnswerControlData.WindowSetID);
            foreach (Dimension Dim in WindowSet.Dimensions)
            {
                if (Dim.BackendName == BackendName)
                {
                    RetVal = Dim;
                    break;
                }
            }
            return RetVal;
        }

        /// <summary>
        /// Change a generic window dimension
        /// </summary>
        private void ProcessWDimensionChange()
        {
            // ManyChoice goes to the drop-down path. Every other question type goes to the
            // free-entry path, which only acts on FreeNumeric.
            if (m_oAnswerControlData.SelectedDimension.QuestionType == QuestionTypes.ManyChoice)
            {
                ProcessWDimensionChangeDropDown();
            }
            else
            {
                ProcessWDimensionChangeFreeEntry();
            }
        }

        /// <summary>
        /// Change a generic window set dimension
        /// </summary>
        private void ProcessWSDimensionChange()
        {
            if (m_oAnswerControlData.SelectedDimension.QuestionType == QuestionTypes.ManyChoice)
            {
                ProcessWSDimensionChangeDropDown();
            }
            else
            {
                ProcessWSDimensionChangeFreeEntry();
            }
        }

        /// <summary>
        /// Change a generic WindowGroup dimension
        /// </summary>
        private void ProcessWGDimensionChange()
        {
            if (m_oAnswerControlData.SelectedDimension.QuestionType == QuestionTypes.ManyChoice)
            {
                ProcessWGDimensionChangeDropDown();
            }
            else
            {
                ProcessWGDimensionChangeFreeEntry();
            }
        }

        /// <summary>
        /// Change a generic window dimension, free entry combobox
        /// </summary>
        private void ProcessWDimensionChangeFreeEntry()
        {
            bool AnswerChanged = false;
            // A single Applicator is shared by all window-set groups of this edit.
            Applicator oApplyWindowSetForDimension = new Applicator(m_oDECConfiguration.WindowGroup);
            DateTime start = System.DateTime.Now;

            switch (m_oAnswerControlData.SelectedDimension.QuestionType)
            {
                case QuestionTypes.FreeNumeric:
                    {
                        string UserEntry = textBoxAnswer.Text;

                        float NewValue = 0;
                        bool ParsedSuccess = false;
                        // A parse failure sets AnswerChanged to true without applying anything.
                        // The windows are refilled and PropertyChanged fires, and no message is
                        // shown.
                        try
                        {
                            NewValue = this.ParseFreeNumeric(UserEntry, m_oAnswerControlData.SelectedDimension.ConvertUOM);
                            ParsedSuccess = true;
                        }
                        catch
                        {
                            AnswerChanged = true;
                        }

                        // Exact float comparison with the current value. For example, a value of
                        // 36 and an entry of "36" apply nothing and raise nothing.
                        if (ParsedSuccess && NewValue != m_oAnswerControlData.SelectedDimension.Value)
                        {
                            // The selected windows are grouped by window set, and the dimension is
                            // applied to each group in turn. Any group that reports a change marks
                            // the whole edit as changed.
                            foreach (WindowAndWindowset oWindowSetInfo in m_oDECConfiguration.WindowGroup.GetWindowSetGroup(m_oAnswerControlData.Windows))
                            {
                                //I'm still calling this on all of the windows, even if there is not a question change -- this should cover, for example, radio to drawevelopment change,
                                //because this is done on a question change to Measured.  If this is Designed, then I'm not so sure we need to do anything.
                                if (oApplyWindowSetForDimension.ApplyDimensionToWindowList(m_oAnswerControlData.SelectedDimension, NewValue, oWindowSetInfo.Windows, oWindowSetInfo.Windowset, AnsweredBy.User))
                                {
                                    AnswerChanged = true;
                                }
                            }
                        }
                    }
                    break;
            }

            if (AnswerChanged)
            {
                DateTime end = System.DateTime.Now;
                CallWidowsetFillWindows();
                if (PropertyChanged != null)
                {
                    // Raised as (true, false); the timing record uses ApplyDimensionToWindowSet.
                    PropertyChanged(true, false);
                }

                if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    if (m_oConfigApp.AppConfig.TimeBusinessLogicOnlyForPerformanceData == false)
                    {
                        end = System.DateTime.Now;
                    }

                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(start, end,
                                                TimedInfoOperation.ApplyDimensionToWindowSet, true, ConfiguratorTypes.DECGraphic,
                                                string.Empty, m_oConfigApp.ConfiguratorSessionID, false,
                                                m_oDECConfiguration.WindowGroup.DataAccess.CurrentBrandID);
                }
            }
        }

        /// <summary>
        /// Change a generic window set dimension, free entry combobox
        /// </summary>
        private void ProcessWSDimensionChangeFreeEntry()
        {
            bool AnswerChanged = false;
            string UserEntry = textBoxAnswer.Text;

            float NewValue;
            // Looked up before parsing because the catch below also needs it.
            AWindowset WindowSet = this.GetWindowSet(m_oAnswerControlData.WindowSetID);
            try
            {
                NewValue = this.ParseFreeNumeric(UserEntry, m_oAnswerControlData.SelectedDimension.ConvertUOM);

                //If the dimension is different the set it
                AnswerChanged = !(NewValue == m_oAnswerControlData.SelectedDimension.Value);
                // Tracked even when the value is unchanged; AnswerChanged only decides whether the
                // windows are refilled and the event is raised.
                WindowSet.TrackDimensionChange(m_oAnswerControlData.SelectedDimension, NewValue, AnsweredBy.User);
            }
            catch
            {
                // On a parse failure the current value is tracked again and the change is treated
                // as real, so the refill and event put the display back to the stored value.
                AnswerChanged = true;

                //If there is a change, reset the old value back
                WindowSet.TrackDimensionChange(m_oAnswerControlData.SelectedDimension, m_oAnswerControlData.SelectedDimension.Value, AnsweredBy.User);
            }
            // Runs on every path, whether or not the value changed.
            CenterStack();

            if (AnswerChanged)
            {
                CallWidowsetFillWindows();
                if (PropertyChanged != null)
                {
                    PropertyChanged(false, false);
                }
            }
        }

        /// <summary>
        /// Change a generic window group dimension, free entry combobox
        /// </summary>
        private void ProcessWGDimensionChangeFreeEntry()
        {
            bool AnswerChanged = false;
            string UserEntry = textBoxAnswer.Text;

            float NewValue;
            // Uses the data object's WindowGroup for both the Applicator and the target.
            Applicator oApplyWindowSetForDimension = new Applicator(m_oAnswerControlData.WindowGroup);
            try
            {
                NewValue = this.ParseFreeNumeric(UserEntry, m_oAnswerControlData.SelectedDimension.ConvertUOM);
                AnswerChanged = oApplyWindowSetForDimension.ApplyDimensionToWindowGroup(m_oAnswerControlData.SelectedDimension, NewValue, m_oAnswerControlData.WindowGroup, AnsweredBy.User);
            }
            catch
            {
                // As in the window set version, a failed parse re-applies the stored value and
                // raises the event. No window refill is done on this path.
                AnswerChanged = true;

                //If there is a change, reset the old value back
                oApplyWindowSetForDimension.ApplyDimensionToWindowGroup(m_oAnswerControlData.SelectedDimension, m_oAnswerControlData.SelectedDimension.Value, m_oAnswerControlData.WindowGroup, AnsweredBy.User);
            }

            if (AnswerChanged && PropertyChanged != null)
            {
                PropertyChanged(false, false);
            }
        }


        /// <summary>
        /// Change a generic window dimension, drop down combobox
        /// </summary>
        private void ProcessWDimensionChangeDropDown()
        {
            // No selection means nothing happens, not even an F8 event.
            if (comboBoxAnswer.SelectedItem != null)
            {
                DateTime start = System.DateTime.Now;
                DateTime end;
                bool AnswerChanged = false;
                DisplayAnswer DisplayAns = (DisplayAnswer)comboBoxAnswer.SelectedItem;
                bool RefreshOnly = false;
                Applicator oApplyWindowSetForDimension = new Applicator(m_oDECConfiguration.WindowGroup);

                foreach (WindowAndWindowset oWindowSetInfo in m_oDECConfiguration.WindowGroup.GetWindowSetGroup(m_oAnswerControlData.Windows))
                {
                        //I'm still calling this on all of the windows, even if there is not a question change -- this should cover, for example, radio to drawevelopment change,
                        //because this is done on a question change to Measured.  If this is Designed, then I'm not so sure we need to do anything.
                        if (oApplyWindowSetForDimension.ApplyDimensionToWindowList(m_oAnswerControlData.SelectedDimension, DisplayAns.ID, oWindowSetInfo.Windows, oWindowSetInfo.Windowset, AnsweredBy.User))
                        {
                            AnswerChanged = true;
                            // Set together with AnswerChanged, so when the event is raised it
                            // always carries (true, true).
                            RefreshOnly = true;
                        }
                }

                if (AnswerChanged)
                {
                    end = System.DateTime.Now;
                    CallWidowsetFillWindows();

                    if (PropertyChanged != null)
                    {
                        // Both arguments carry the same flag, which is true whenever this line
                        // runs.
                        PropertyChanged(RefreshOnly, RefreshOnly);
                    }

                    if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
                    {
                        if (m_oConfigApp.AppConfig.TimeBusinessLogicOnlyForPerformanceData == false)
                        {
                            end = System.DateTime.Now;
                        }

                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(start, end,
                                                    TimedInfoOperation.ApplyDimensionToWindowSet, true, ConfiguratorTypes.DECGraphic,
                                                    string.Empty, m_oConfigApp.ConfiguratorSessionID, false,
                                                    m_oDECConfiguration.WindowGroup.DataAccess.CurrentBrandID);
                    }
                }
                else if (UserKeyDown != null)
                {
                    // Raised when no window-set group reported a change.
                    UserKeyDown(Keys.F8);
                }
            }
        }

        /// <summary>
        /// Change a generic window set dimension, drop down combobox
        /// </summary>
        private void ProcessWSDimensionChangeDropDown()
        {
            if (comboBoxAnswer.SelectedItem != null)
            {
                DateTime start = System.DateTime.Now;
                DateTime end = System.DateTime.Now;
                AWindowset WindowSet = this.GetWindowSet(m_oAnswerControlData.WindowSetID);
                bool AnswerChanged = false;
                DisplayAnswer DisplayAns = (DisplayAnswer)comboBoxAnswer.SelectedItem;
                // The selected display item is matched back to a visible Answer by ID. If none
                // matches, nothing is tracked and F8 is raised.
                foreach (Answer Ans in m_oAnswerControlData.SelectedDimension.Answers)
                {
                    if (Ans.ID == DisplayAns.ID && Ans.Visible)
                    {
                        // Compared with == against the current answer before tracking, because
                        // tracking may replace the current answer.
                        AnswerChanged = !(Ans == m_oAnswerControlData.SelectedDimension.CurrentAnswer);

                        // Tracked even when it is the same answer; only the refill, event and
                        // timing record depend on AnswerChanged.
                        WindowSet.TrackDimensionChange(m_oAnswerControlData.SelectedDimension, Ans, AnsweredBy.User);
                        break;
                    }
                }

                // Runs before the refill so a center-stacked set is repositioned for the new
                // width.
                CenterStack();
                if (AnswerChanged)
                {
                    end = System.DateTime.Now;
                    CallWidowsetFillWindows();

                    if (PropertyChanged != null)
                    {
                        PropertyChanged(false, false);
                    }

                    if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
                    {
                        if (m_oConfigApp.AppConfig.TimeBusinessLogicOnlyForPerformanceData == false)
                        {
                            end = System.DateTime.Now;
                        }

                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(start, end,
                                                    TimedInfoOperation.ApplyDimensionToWindowSetGroup, true, ConfiguratorTypes.DECGraphic,
                                                    string.Empty, m_oConfigApp.ConfiguratorSessionID, false,
                                                    m_oDECConfiguration.WindowGroup.DataAccess.CurrentBrandID);
                    }
                }
                else if (UserKeyDown != null)
                {
                    UserKeyDown(Keys.F8);
                }
            }
        }

        /// <summary>
        /// Change a generic window set group dimension, drop down combobox
        /// </summary>
        private void ProcessWGDimensionChangeDropDown()
        {
            if (comboBoxAnswer.SelectedItem != null)
            {
                DateTime start = System.DateTime.Now;
                DateTime end = System.DateTime.Now;
                bool AnswerChanged = false;
                DisplayAnswer DisplayAns = (DisplayAnswer)comboBoxAnswer.SelectedItem;
                foreach (Answer Ans in m_oAnswerControlData.SelectedDimension.Answers)
                {
                    if (Ans.ID == DisplayAns.ID && Ans.Visible)
                    {
                        Applicator oApplyWindowSetForDimension = new Applicator(m_oAnswerControlData.WindowGroup);
                        // The Applicator's result decides whether PropertyChanged or F8 follows.
                        // No window refill is done on the window group path.
                        AnswerChanged = oApplyWindowSetForDimension.ApplyDimensionToWindowGroup(m_oAnswerControlData.SelectedDimension, Ans, m_oAnswerControlData.WindowGroup, AnsweredBy.User);
                        break;
                    }
                }

                if (AnswerChanged)
                {
                    end = System.DateTime.Now;

                    if (PropertyChanged != null)
                    {
                        PropertyChanged(false, false);
                    }
                }
                else if (UserKeyDown != null)
                {
                    UserKeyDown(Keys.F8);
                }

                // The timing record here is written after the event, under
                // ApplyDimensionToWindowSetGroupGroup, and only when something changed.
                if (AnswerChanged && m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    if (m_oConfigApp.AppConfig.TimeBusinessLogicOnlyForPerformanceData == false)
                    {
                        end = System.DateTime.Now;
                    }

                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(start, end,
                                                TimedInfoOperation.ApplyDimensionToWindowSetGroupGroup, true, ConfiguratorTypes.DECGraphic,
                                                string.Empty, m_oConfigApp.ConfiguratorSessionID, false,
                                                m_oDECConfiguration.WindowGroup.DataAccess.CurrentBrandID);
                }
            }
        }

        /// <summary>
        /// Check if the current windowset is center stacked
        /// </summary>
        /// <returns></returns>
        private bool IsCenterStacked()
        {
            bool RetVal = false;

            // An empty ID counts as not center stacked, without a lookup.
            if (m_oAnswerControlData.WindowSetID != Guid.Empty)
            {
                RetVal = this.GetWindowSet(m_oAnswerControlData.WindowSetID).CenterStacked;
            }

            return RetVal;
        }

        /// <summary>
        /// Sets the x axis location for the current window set based on its center stack mode
        /// </summary>
        private void CenterStack()
        {
            AWindowset WindowSet = this.GetWindowSet(m_oAnswerControlData.WindowSetID);
            // Only a center-stacked set moves; other sets keep their StartX.
            if (WindowSet.CenterStacked)
            {
                int WindowSetPosition = 0;
                // Counts the sets that come before this one in WindowSets, so WindowSetPosition
                // ends as this set's index.
                foreach (AWindowset WinSet in m_oDECConfiguration.WindowGroup.WindowSets)
                {
                    if (WindowSet.Equals(WinSet))
                    {
                        break;
                    }
                    WindowSetPosition += 1;
                }

                AWindowset PrevWindowSet = m_oDECConfiguration.WindowGroup.WindowSets[WindowSetPosition - 1];

                // Centers this set under the previous one. For example, previous StartX 10 and
                // Width 40 give a center of 30, and a set of Width 20 gets StartX 30 - 10 = 20.
                WindowSet.StartX = (PrevWindowSet.StartX + PrevWindowSet.Width / 2) - WindowSet.Width / 2;
            }
        }

        /// <summary>
        /// Process any change events from a special combobox
        /// </summary>
        private void ProcessSpecialChangeDropDown()
        {
            // The casts below depend on the item kind that the matching loader added: FacingTypes,
            // the sizing strings or boxed bools.
            if (comboBoxAnswer.SelectedItem != null)
            {
                switch (m_oAnswerControlData.Type)
                {
                    case AnswerControlDataTypes.WindowStartX:
                    case AnswerControlDataTypes.WSStartX:
                    case AnswerControlDataTypes.WSStartY:
                    case AnswerControlDataTypes.WrappingCommentRoom:
                    case AnswerControlDataTypes.WGDimension:
                        // These kinds are edited in the text box, or have no special drop-down, so
                        // there is nothing to apply from the combo.
                        break;

                    case AnswerControlDataTypes.WindowFacing:
                        this.ApplyWindowFacing((FacingTypes)comboBoxAnswer.SelectedItem);
                        break;

                    case AnswerControlDataTypes.WSFacing:
                        this.ApplyWindowSetFacing((FacingTypes)comboBoxAnswer.SelectedItem);
                        break;

                    case AnswerControlDataTypes.WSSizing:
                        this.ApplyWindowSetSizing((string)comboBoxAnswer.SelectedItem);
                        break;

                    case AnswerControlDataTypes.WSStartXOverRide:
                        this.ApplyWindowSetStartXOverRide((bool)comboBoxAnswer.SelectedItem);
                        break;

                    case AnswerControlDataTypes.WSStartYOverRide:
                        this.ApplyWindowSetStartYOverRide((bool)comboBoxAnswer.SelectedItem);
                        break;

                    case AnswerControlDataTypes.WGSizing:
                        this.ApplyWindowGroupSizing((string)comboBoxAnswer.SelectedItem);
                        break;
                }
            }

            // Runs after any type, even with no selection, so the windows are refilled and
            // listeners hear (false, false).
            CallWidowsetFillWindows();
            if (PropertyChanged != null)
            {
                PropertyChanged(false, false);
            }
        }

        /// <summary>
        /// Process any change events from a special combobox
        /// </summary>
        private void ProcessSpecialChangeFreeEntry()
        {
            // Cleared only for the comment-room case; every other type refills the windows.
            bool FillWindowSets = true;
            switch (m_oAnswerControlData.Type)
            {
                case AnswerControlDataTypes.WindowStartX:
                    try
                    {
                        // UOM conversion is turned off for positions, so the number is used as
                        // typed, apart from the general numeric display settings.
                        float NewValue = this.ParseFreeNumeric(textBoxAnswer.Text, false);
                        this.ApplyWindowStartX(NewValue);
                    }
                    catch
                    {
                        // A bad entry shows a message, but the refill and PropertyChanged below
                        // still run.
                        ZALDETIA.CommonLibrary.ZALDETIABox.Show(DecGraphicResources.Strings.InvalidEntry, DecGraphicResources.Strings.Error);
                    }
                    break;

                case AnswerControlDataTypes.WSStartX:
                    try
                    {
                        float NewValue = this.ParseFreeNumeric(textBoxAnswer.Text, false);
                        this.ApplyWindowSetStartX(NewValue);
                    }
                    catch
                    {
                        ZALDETIA.CommonLibrary.ZALDETIABox.Show(DecGraphicResources.Strings.InvalidEntry, DecGraphicResources.Strings.Error);
                    }
                    break;

                case AnswerControlDataTypes.WSStartY:
                    try
                    {
                        float NewValue = this.ParseFreeNumeric(textBoxAnswer.Text, false);
                        this.ApplyWindowSetStartY(NewValue);
                    }
                    catch
                    {
                        ZALDETIA.CommonLibrary.ZALDETIABox.Show(DecGraphicResources.Strings.InvalidEntry, "Error");
                    }
                    break;

                case AnswerControlDataTypes.WrappingCommentRoom:
                    //Save the answer but do not do any re-ordering since that would cause the user control to change implementations - this means, fill window sets and the answer control data
                    AMullWindowGroup MullWindowGroup = m_oDECConfiguration.WindowGroup.mullWindowGroups[m_oWrapQuestionData.MullWindowGroupID];
                    if (MullWindowGroup != null)
                    {
                        MullWindowGroup.CommonDLL.CommentRoomField = textBoxAnswer.Text;
                    }
                    // The comment is stored without refilling the windows; PropertyChanged is
                    // still raised below.
                    FillWindowSets = false;
                    break;

                case AnswerControlDataTypes.WSStartXOverRide:
                    // Override kinds are handled in the drop-down path, so leaving the text box
                    // does nothing for them.
                    break;

                case AnswerControlDataTypes.WSStartYOverRide:
                    break;
            }

            //AnswerChanged is always true since this is a special window/window set/grille/wrapping data type
            if (FillWindowSets)
            {
                CallWidowsetFillWindows();
            }

            // Raised as (false, false) for every special kind, including the ones above that apply
            // nothing.
            if (PropertyChanged != null)
            {
                PropertyChanged(false, false);
            }
        }

        /// <summary>
        /// Performs the one method that determines if the caller wants to fill just the currently selected windows or all windows
        /// </summary>
        private void CallWidowsetFillWindows()
        {
            // A selection bound to one window set refills just that set. Otherwise every distinct
            // set holding a selected window is refilled, once each, through GetWindowSets.
            if (m_oAnswerControlData.WindowSetID != Guid.Empty)
            {
                this.GetWindowSet(m_oAnswerControlData.WindowSetID).FillWindowsWrap();
            }
            else
            {
                foreach (AWindowset oWindowSet in GetWindowSets(m_oAnswerControlData.Windows))
                {
                    oWindowSet.FillWindowsWrap();
                }
            }
        }

        #endregion

        #region Utilities

        private float ParseFreeNumeric(string sAnswer, bool UOMConversion)
        {
            // Callers treat any exception from this call as invalid input and catch it. The
            // configuration supplies whether measurements are converted and between which display
            // and backend types.
            return CommonFunctions.ParseFreeNumeric(sAnswer, UOMConversion, m_oDECConfiguration.NumericDisplayParameters.ConvertMeasurementValues, m_oDECConfiguration.NumericDisplayParameters.DisplayMeasurementType, m_oDECConfiguration.NumericDisplayParameters.BackendMeasurementType);
        }

        private AWindowset GetWindowSet(Guid ID)
        {
            // Linear search of the configuration's window sets by ID. It returns null when none
            // matches, which includes Guid.Empty unless a set has that ID.
            foreach (AWindowset WindowSet in m_oDECConfiguration.WindowGroup.WindowSets)
            {
                if (WindowSet.ID == ID)
                {
                    return WindowSet;
                }
            }
            return null;
        }

        /// <summary>
        /// Forwards image control keys to this control's own UserKeyDown subscribers.
        /// </summary>
        private void answerImageControl1_UserKeyDown(Keys key)
        {
            if (UserKeyDown != null)
            {
                UserKeyDown(key);
            }
        }

        #endregion

        #endregion

        private void textBoxAnswer_Leave(object sender, EventArgs e)
        {
            // Unlike the combo handler, this also requires selection controls to be shown, so a
            // hidden text box never commits.
            if (!m_bLoading && m_bShowSelectionControls && !m_bSettingData)
            {
                Cursor cur = Cursor.Current;
                // The wait cursor is put back in the finally block even if processing throws.
                Cursor.Current = Cursors.WaitCursor;
                try
                {
                    m_bSettingData = true;
                    // Question data takes priority. Only FreeNumeric and FreeEntry questions are
                    // applied on leave; other question types do nothing here.
                    if ((m_oAnswerControlData != null) && (m_oAnswerControlData.SelectedQuestion != null))
                    {
                        if (m_oAnswerControlData.SelectedQuestion.QuestionType == QuestionTypes.FreeNumeric || m_oAnswerControlData.SelectedQuestion.QuestionType == QuestionTypes.FreeEntry)
                        {
                            this.ProcessQuestionChangeFreeEntry();
                        }
                    }
                    else
                    {
                        // Without a question, a dimension goes to ProcessDimensionChange, and any
                        // other data goes to the special text handler.
                        if ((m_oAnswerControlData != null) && (m_oAnswerControlData.SelectedDimension != null))
                        {
                            this.ProcessDimensionChange();
                        }
                        else if (m_oAnswerControlData != null)
                        {
                            ProcessSpecialChangeFreeEntry();
                        }
                    }
                }
                finally
                {
                    // Cleared in finally so an exception does not leave both handlers blocked.
                    m_bSettingData = false;
                    Cursor.Current = cur;
                }
            }
        }

        private void comboBoxAnswer_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The image control handlers call this method directly with null sender and args;
            // neither parameter is read, so that works the same as a real selection change.
            if (!m_bLoading && !m_bSettingData)
            {
                Cursor cur = Cursor.Current;
                Cursor.Current = Cursors.WaitCursor;
                try
                {
                    m_bSettingData = true;
                    // Routing order: ManyChoice or YesNo questions first, then dimensions, then
                    // grille application, then grille pattern, then any other special kind.
                    if ((m_oAnswerControlData != null) && (m_oAnswerControlData.SelectedQuestion != null))
                    {
                        if (m_oAnswerControlData.SelectedQuestion.QuestionType == QuestionTypes.ManyChoice || m_oAnswerControlData.SelectedQuestion.QuestionType == QuestionTypes.YesNo)
                        {
                            this.ProcessQuestionChangeDropDown();
                        }
                    }
                    else
                    {
                        if ((m_oAnswerControlData != null) && (m_oAnswerControlData.SelectedDimension != null))
                        {
                            this.ProcessDimensionChange();
                        }
                        else if (m_oAnswerControlData != null && m_oAnswerControlData.Type == AnswerControlDataTypes.GrilleApp)
                        {
                            // A cleared selection is ignored for grille kinds, and
                            // ProcessGrilleApp only receives listed, visible applications.
                            if (comboBoxAnswer.SelectedItem != null)
                            {
                                ProcessGrilleApp((AGrilleApp)comboBoxAnswer.SelectedItem);
                            }
                        }
                        else if (m_oAnswerControlData != null && m_oAnswerControlData.Type == AnswerControlDataTypes.GrillePattern)
                        {
                            if (comboBoxAnswer.SelectedItem != null)
                            {
                                ProcessGrillePattern((AGrillePattern)comboBoxAnswer.SelectedItem);
                            }
                        }
                        else if (m_oAnswerControlData != null)
                        {
                            // ProcessSpecialChangeDropDown checks for a null selection itself, and
                            // still refills and raises the event when there is none.
                            this.ProcessSpecialChangeDropDown();
                        }
                    }
                }
                finally
                {
                    // Reset in finally, as in the Leave handler.
                    m_bSettingData = false;
                    Cursor.Current = cur;
                }
            }
        }

        private void AnswerControl_KeyDown(object sender, KeyEventArgs e)
        {
            Keys key = e.KeyCode;
            // Only F6, F7 and F8 are passed on; all other keys are ignored here.
            if ((key == Keys.F6) || (key == Keys.F7) || (key == Keys.F8))
            {
                if (UserKeyDown != null)
                {
                    UserKeyDown(e.KeyCode);
                }
            }
        }
    }

}
