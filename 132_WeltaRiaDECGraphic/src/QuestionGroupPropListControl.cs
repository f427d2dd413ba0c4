/*
 * Hosts four property-list controls (wrapQuestionControlB1, windowQuestionControlB1,
 * windowQuestionCommonControlB1 and mullControlB1) and shows at most one of them, chosen by
 * m_iMode. SetSelectedWrapping, SetSelectedMulls and SetSelectedWindows each reset the stored
 * selection, choose a mode and call RefreshData, which sets visibility, re-initializes the active
 * list and raises SelectQuestion(null) when nothing is picked. Keys, navigation, tab handling and
 * auto-advance requests are routed to whichever list matches the mode. Child events are re-raised
 * outward, and a picked property is turned into an AnswerControlData object by the Create* helpers
 * before it is raised through SelectQuestion. Initialize must run once the control sits on a form
 * and before any Set... call, because it reads ParentForm.Icon and stores the configuration that
 * RefreshData depends on.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using WeltaRia.BusinessLogic;
using WeltaRia.CommonUI;
using WeltaRia.Data;
using WeltaRia.DEC;
using WeltaRia.UI;
using WeltaRia.Wrap;
using DorroTo.PropControl;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Works as a switchboard: m_iMode decides which hosted list is visible and which one receives
    /// forwarded calls, while the other lists stay hidden but keep their state.
    /// </summary>
    public class QuestionGroupPropListControl : UserControl
    {
        /// <summary>
        /// Only builds the designer controls; Initialize still has to be called before any
        /// selection or refresh method is used.
        /// </summary>
        public QuestionGroupPropListControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Stores the configuration and app object used by later refreshes, initializes the common
        /// and mull lists at once, and subscribes to child events. The wrap and single-window lists
        /// are initialized per selection inside RefreshData instead. Each call to this method adds
        /// another set of handlers, so it is meant to be called once.
        /// </summary>
        public void Initialize(DecGraphicConfiguration DECConfiguration, ConfiguratorAppObject oConfigApp)
        {
            m_oDECConfiguration = DECConfiguration;
            m_oConfigApp = oConfigApp;
            windowQuestionCommonControlB1.Initialize(m_oDECConfiguration.WindowGroup, -1,this.ParentForm.Icon,m_oDECConfiguration.AppConfig,m_oDECConfiguration.NumericDisplayParameters, m_oConfigApp);
            mullControlB1.Initialize(m_oDECConfiguration.WindowGroup,m_oDECConfiguration.NumericDisplayParameters,m_oDECConfiguration.AppConfig);
            // PropertyChanged from both window lists is re-raised through this control's
            // PropertyChanged, while wrap and mull changes go out through their own events.
            windowQuestionCommonControlB1.PropertyChanged += new WindowQuestionCommonControlB.OnPropertyChangeHandler(windowQuestionCommonControlB1_PropertyChanged);
            windowQuestionControlB1.PropertyChanged += new WindowQuestionControlB.OnPropertyChangeHandler(windowQuestionControlB1_PropertyChanged);
            wrapQuestionControlB1.PropertyChanged += new WrapQuestionControlB.OnPropertyChangeHandler(wrapQuestionControlB1_PropertyChangedWrap);
            mullControlB1.PropertyChanged += new MullControlB.OnPropertyChangeHandler(mullControlB1_PropertyChanged);

            // Picks in the three question lists end up in SelectQuestion; mullControlB1 has no
            // PropertySelected subscription here.
            wrapQuestionControlB1.PropertySelected += new WrapQuestionControlB.OnPropertySelectedHandler(wrapQuestionControlB1_PropertySelected);
            windowQuestionCommonControlB1.PropertySelected += new WindowQuestionCommonControlB.OnPropertySelectedHandler(windowQuestionCommonControlB1_PropertySelected);
            windowQuestionControlB1.PropertySelected += new WindowQuestionControlB.OnPropertySelectedHandler(windowQuestionControlB1_PropertySelected);
            // Events for the auto advance of questions.
            wrapQuestionControlB1.NoNextAutoAdvanceControl += new WrapQuestionControlB.NoNextAutoAdvanceControlHandler(OnNoNextAutoAdvanceControlWrapping);
            // A failed search in either window list is reported with the Window source, while the
            // wrap list above reports Wrapping; mullControlB1 raises nothing through this path.
            windowQuestionCommonControlB1.NoNextAutoAdvanceControl += new WindowQuestionCommonControlB.NoNextAutoAdvanceControlHandler(OnNoNextAutoAdvanceControlWindow);
            windowQuestionControlB1.NoNextAutoAdvanceControl += new WindowQuestionControlB.NoNextAutoAdvanceControlHandler(OnNoNextAutoAdvanceControlWindow);

            // Each tab handler checks the mode before forwarding, so a hidden list cannot drive
            // the outer tab processing.
            wrapQuestionControlB1.ProcessPropControlTab += new WrapQuestionControlB.ProcessPropControlTabHandler(wrapQuestionControlB1_ProcessPropControlTab);
            windowQuestionCommonControlB1.ProcessPropControlTab += new WindowQuestionCommonControlB.ProcessPropControlTabHandler(windowQuestionCommonControlB1_ProcessPropControlTab);
            windowQuestionControlB1.ProcessPropControlTab += new WindowQuestionControlB.ProcessPropControlTabHandler(windowQuestionControlB1_ProcessPropControlTab);
            mullControlB1.ProcessPropControlTab += new MullControlB.ProcessPropControlTabHandler(mullControlB1_ProcessPropControlTab);

            // All three question lists share one found handler, and the event it raises carries no
            // source.
            wrapQuestionControlB1.FoundNextAutoAdvanceControl += new WrapQuestionControlB.FoundNextAutoAdvanceControllHandler(OnFoundNextAutoAdvanceControl);
            windowQuestionCommonControlB1.FoundNextAutoAdvanceControl += new WindowQuestionCommonControlB.FoundNextAutoAdvanceControllHandler(OnFoundNextAutoAdvanceControl);
            windowQuestionControlB1.FoundNextAutoAdvanceControl += new WindowQuestionControlB.FoundNextAutoAdvanceControllHandler(OnFoundNextAutoAdvanceControl);
        }

        
        /// <summary>
        /// Returns the stored list instance itself. After SetSelectedWindows this is the caller's
        /// own list; after the other setters it is an emptied list; before any setter has run it is
        /// null.
        /// </summary>
        public List<Guid> SelectedWindows
        {
            get
            {
                return m_alWindows;
            }
        }
        
        /// <summary>
        /// Set by SetSelectedWrapping, cleared to Guid.Empty by the other two setters, and
        /// overwritten by ProcessSelectQuestion whenever a wrap tag is picked.
        /// </summary>
        public Guid SelectedWrapping
        {
            get
            {
                return m_gMullWindowGroupID;
            }
        }
        

        /// <summary>
        /// Clears the selection in all four lists whatever the mode is, then tells listeners
        /// through OnClearSelectedProperty.
        /// </summary>
        public void ClearSelectedProperty()
        {
            wrapQuestionControlB1.ClearPropControlSelection();
            windowQuestionCommonControlB1.ClearPropControlSelection();
            windowQuestionControlB1.ClearPropControlSelection();
            mullControlB1.ClearPropControlSelection();

            if (OnClearSelectedProperty != null)
                OnClearSelectedProperty();
        }
 
        /// <summary>
        /// Guid.Empty means no wrapping, which puts the control in None mode; any other ID gives
        /// SingleWrap. Clearing the window-set ID and the window list keeps later Create* calls
        /// from carrying a stale unit selection. RefreshData(false) then rebuilds
        /// wrapQuestionControlB1 for this group.
        /// </summary>
        public void SetSelectedWrapping(Guid MullWindowGroupID)
        {
            m_iMode = (MullWindowGroupID == Guid.Empty) ? SelectionModes.None : SelectionModes.SingleWrap;
            m_gMullWindowGroupID = MullWindowGroupID;
            m_gWindowSetID = Guid.Empty;
            // If the list came from SetSelectedWindows it is the caller's instance, so the Clear
            // below also empties that caller's list.
            if (m_alWindows == null)
                m_alWindows = new List<Guid>();
            m_alWindows.Clear();
            RefreshData(false);
			
        }

        /// <summary>
		/// Set the selected mulls to display
		/// </summary>
		/// <param name="MullIDs"></param>
		public void SetSelectedMulls(List<Guid> MullIDs)
        {
            // All stored selections are cleared before the input is checked, so even an empty
            // request leaves no earlier windows or wrapping behind.
            m_gMullWindowGroupID = Guid.Empty;
            m_gWindowSetID = Guid.Empty;
            if (m_alWindows == null)
                m_alWindows = new List<Guid>();
            m_alWindows.Clear();
            // A null list, an empty list, or a first ID of Guid.Empty all count as no selection.
            // Only element 0 is tested, so {X, Guid.Empty} is still accepted.
            if (MullIDs == null  || (MullIDs.Count==0)  || (MullIDs[0]==Guid.Empty))
            {
                m_iMode= SelectionModes.None;
               
                RefreshData(false);
                return;
            }
            // mullControlB1 is shown and filled here first. The second argument true then tells
            // RefreshData to skip RedisplayMullOrReplacement, so the mulls that DisplayMulls has
            // just shown are not drawn a second time.
            m_iMode = SelectionModes.Mulls;
            mullControlB1.Visible = true;
            mullControlB1.DisplayMulls(MullIDs);
            RefreshData(false,true);
        
        }
        /// <summary>
        /// Clears the active list's selection before asking it for its first auto-advance control.
        /// In None mode nothing happens. The toolbar toggles call this to move the selection after
        /// items are hidden or shown.
        /// </summary>
        public void SelectFirstAutoAdvanceQuestion()
        {
            switch (m_iMode)
            {
                case SelectionModes.SingleWrap:
                    wrapQuestionControlB1.ClearPropControlSelection();
                    wrapQuestionControlB1.SelectFirstAutoAdvanceControl(true);
                    break;
                case SelectionModes.SingleWindow:
                    windowQuestionControlB1.ClearPropControlSelection();
                    windowQuestionControlB1.SelectFirstAutoAdvanceControl(true);
                    break;
                case SelectionModes.MultipleWindows:
                    windowQuestionCommonControlB1.ClearPropControlSelection();
                    windowQuestionCommonControlB1.SelectFirstAutoAdvanceControl(true);
                    break;
                case SelectionModes.Mulls:
                    mullControlB1.ClearPropControlSelection();
                    mullControlB1.SelectFirstAutoAdvanceControl(true);
                    break;
            }

        }
        /// <summary>
        /// mullControlB1 reports its pick through GetSelectedPropertyID, while the other lists
        /// expose SelectedID; None mode yields Guid.Empty.
        /// </summary>
        public Guid SelectedID
        {
            get
            {
                switch (m_iMode)
                {
                    case SelectionModes.SingleWrap:
                        return wrapQuestionControlB1.SelectedID;
                    case SelectionModes.SingleWindow:
                        return windowQuestionControlB1.SelectedID;
                    case SelectionModes.MultipleWindows:
                        return windowQuestionCommonControlB1.SelectedID;
                    case SelectionModes.Mulls:
                        return mullControlB1.GetSelectedPropertyID();
                }
                return Guid.Empty;
            }
        }

        /// <summary>
        /// Passes a key to the property list that is currently shown.
        /// </summary>
        /// <param name="key"></param>

        public void UserKey(Keys key, bool DoNotThrowNoQuestionEvent, bool DoNotLoopSearch)
        {
            // Both flags are passed unchanged to the active list, and a key sent in None mode is
            // dropped. buttonNextUnAnsweredQuestion_Click uses this with F8.
            switch (m_iMode)
            {
                case SelectionModes.SingleWrap:
                    wrapQuestionControlB1.UserKey(key,DoNotThrowNoQuestionEvent,DoNotLoopSearch);
                    break;
                case SelectionModes.SingleWindow:
                    windowQuestionControlB1.UserKey(key,DoNotThrowNoQuestionEvent, DoNotLoopSearch);
                    break;
                case SelectionModes.MultipleWindows:
                    windowQuestionCommonControlB1.UserKey(key,DoNotThrowNoQuestionEvent, DoNotLoopSearch);
                    break;
                case SelectionModes.Mulls:
                    mullControlB1.UserKey(key, DoNotThrowNoQuestionEvent, DoNotLoopSearch);
                    break;
            }

        }

        /// <summary>
        /// Tries to select the next property in the property list that is currently shown.
        /// </summary>
        /// 
        public Boolean TrySelectNextControl()
        {
            // In None mode there is no list to move in, so the result is false.
            switch (m_iMode)
            {
                case SelectionModes.SingleWrap:
                    return wrapQuestionControlB1.TrySelectNextControl();
                case SelectionModes.SingleWindow:
                    return windowQuestionControlB1.TrySelectNextControl();
                case SelectionModes.MultipleWindows:
                    return windowQuestionCommonControlB1.TrySelectNextControl();
                case SelectionModes.Mulls:
                    return mullControlB1.TrySelectNextControl();
                   
            }
            return false;
        }

        /// <summary>
        /// Selects the next unanswered question on the current prop list.
        /// </summary>
        /// 

        public bool SelectUnansweredInCurrentPropList()
        {
            // Mulls mode returns false without asking mullControlB1, just as None mode does.
            switch (m_iMode)
            {
                case SelectionModes.SingleWrap:
                    return wrapQuestionControlB1.SelectUnansweredInCurrentPropList();
                case SelectionModes.SingleWindow:
                    return windowQuestionControlB1.SelectUnansweredInCurrentPropList();
                case SelectionModes.MultipleWindows:
                    return windowQuestionCommonControlB1.SelectUnansweredInCurrentPropList();
                case SelectionModes.Mulls:
                    return false;
            }

            return false;
        }

        /// <summary>
        /// Only the two window modes react; wrap, mull and None modes ignore the request.
        /// </summary>
        public void SelectWindowDimension(Guid WindowID, Dimension d) 
        {

            switch (m_iMode)
            {
                case SelectionModes.MultipleWindows:
                    windowQuestionCommonControlB1.SelectDimension(d);
                    break;
                case SelectionModes.SingleWindow:
                    windowQuestionControlB1.SelectDimension(d);
                    break;
            }
        }

        /// <summary>
        /// As with dimensions, only the two window modes act on the question.
        /// </summary>
        public void SelectWindowQuestion(Guid WindowID, Question q) 
        {
            switch (m_iMode)
            {
                case SelectionModes.MultipleWindows:
                    windowQuestionCommonControlB1.SelectQuestion(q);
                    break;
                case SelectionModes.SingleWindow:
                    windowQuestionControlB1.SelectQuestion(q);
                    break;
            }
        }

        /// <summary>
        /// Selects a ws dimension in the property list
        /// </summary>
        /// <param name="WindowSet"></param>
        /// <param name="d"></param>
        public void SelectWindowSetDimension(AWindowset WindowSet,Dimension d)
        {
            // The common list also receives the window set so it can find the dimension under that
            // set, while the single-window list gets only the dimension.
            switch (m_iMode)
            {
                case SelectionModes.MultipleWindows:
                    windowQuestionCommonControlB1.SelectDimension(WindowSet, d);
                    break;
                case SelectionModes.SingleWindow:
                    windowQuestionControlB1.SelectDimension(d);
                    break;
            }
        }
        /// <summary>
        /// Public callers always pass SelectingMull as false, so in Mulls mode mullControlB1
        /// redisplays. RefreshWrapControl true keeps the existing wrap list and only calls Update
        /// on it.
        /// </summary>
        public void RefreshData(bool RefreshWrapControl) { 

            RefreshData(RefreshWrapControl, false);
        }
        /// <summary>
        /// Resets the toolbar, then sets visibility and fills the list that matches m_iMode. Each
        /// branch that shows a list raises SelectQuestion(null) when that list has no selection, so
        /// listeners never keep an answer panel from the previous selection.
        /// </summary>
        private void RefreshData(Boolean RefreshWrapControl, bool SelectingMull)
        {
            toolStrip1.Enabled = true;
            // False is passed here, so the dimension and question toggles and their separator are
            // hidden after every refresh, whatever CombineAllDimensionsWithQuestions says.
            ShowToolStripDimensionQuestionButtons(false);
            // The help button is shown only once TrainingHelper is initialized; btnHelp_Click
            // depends on it.
            btnHelp.Visible = ZALDETIA.CommonLibrary.TrainingHelper.IsInitialized;

            switch (m_iMode)
            {
                case SelectionModes.SingleWrap:
                    mullControlB1.Visible = false;
                    wrapQuestionControlB1.Visible = true;
                    windowQuestionCommonControlB1.Visible = false;
                    windowQuestionControlB1.Visible = false;
                    // When RefreshWrapControl is false, the wrap list is rebuilt from the window
                    // group together with the index that GetMullGroupIndex finds for
                    // m_gMullWindowGroupID.
                    if (!RefreshWrapControl)
                    {
                        wrapQuestionControlB1.Initialize(m_oDECConfiguration.WindowGroup, GetMullGroupIndex(m_gMullWindowGroupID), m_oDECConfiguration.NumericDisplayParameters, m_oDECConfiguration.AppConfig, m_oConfigApp);
                    }
                    wrapQuestionControlB1.Update();
                    if (wrapQuestionControlB1.SelectedID == Guid.Empty && SelectQuestion != null)
                        SelectQuestion(null);
                    break;
                case SelectionModes.SingleWindow:
                    mullControlB1.Visible = false;
                    wrapQuestionControlB1.Visible = false;
                    windowQuestionCommonControlB1.Visible = false;
                    windowQuestionControlB1.Visible = true;
                    AWindow oWindow = null;
                    AWindowset oWSReturned;
                    // One ID is looked up directly. Several IDs reach this branch only when
                    // SingleUnitWithSubUnits held, and then GetWindow picks the shallowest window,
                    // the parent unit.
                    if(m_alWindows.Count == 1)
                        oWindow = m_oDECConfiguration.WindowGroup.FindWindowByID(m_alWindows[0], out oWSReturned);
                    else
                        oWindow = GetWindow(m_alWindows);
                    if (oWindow != null)
                    {
                        // This second lookup is needed because the GetWindow path never fills
                        // oWSReturned; it fetches the window set that holds the chosen window,
                        // which Initialize needs.
                        m_oDECConfiguration.WindowGroup.FindWindowByID(oWindow.ID, out oWSReturned);
                        windowQuestionControlB1.Initialize(oWindow, oWSReturned, m_oDECConfiguration.DataAccess, m_oDECConfiguration.NumericDisplayParameters, this.ParentForm.Icon, m_oDECConfiguration.AppConfig.LogoName, m_oDECConfiguration.AppConfig.BannerName, m_oDECConfiguration.WindowGroup, m_oDECConfiguration.AppConfig.AllowResizingOfStackedUnits, m_oDECConfiguration.AppConfig, m_oConfigApp);
                        windowQuestionControlB1.Refresh();
                        if (windowQuestionControlB1.SelectedID == Guid.Empty && SelectQuestion != null)
                            SelectQuestion(null);
                    }
                    else
                    {
                        // The window could not be resolved, so listeners are told nothing is
                        // selected and every list is hidden.
                        if (SelectQuestion != null)
                            SelectQuestion(null);
                        mullControlB1.Visible = false;
                        wrapQuestionControlB1.Visible = false;
                        windowQuestionCommonControlB1.Visible = false;
                        windowQuestionControlB1.Visible = false;
                    }
                    // Leaving wrap mode clears the wrap list's window group. The MultipleWindows
                    // and None branches below do the same.
                    wrapQuestionControlB1.ClearWindowGroup();
                    break;
                case SelectionModes.MultipleWindows:
                    mullControlB1.Visible = false;
                    wrapQuestionControlB1.Visible = false;
                    windowQuestionCommonControlB1.Visible = true;
                    windowQuestionControlB1.Visible = false;
                    // The common list receives the same list instances held here rather than
                    // copies.
                    windowQuestionCommonControlB1.SelectedWindows = m_alWindows;
                    windowQuestionCommonControlB1.SelectedWindowSets = m_lWindowSets;
                    windowQuestionCommonControlB1.Refresh();
                    if (windowQuestionCommonControlB1.SelectedID == Guid.Empty && SelectQuestion != null)
                        SelectQuestion(null);
                    wrapQuestionControlB1.ClearWindowGroup();
                    break;
                case SelectionModes.Mulls:
                    mullControlB1.Visible = true;
                    wrapQuestionControlB1.Visible = false;
                    windowQuestionCommonControlB1.Visible = false;
                    windowQuestionControlB1.Visible = false;
                    // SelectingMull is true only when the call comes from SetSelectedMulls, which
                    // has already displayed the mulls.
                    if (!SelectingMull)
                        mullControlB1.RedisplayMullOrReplacement();
                    // Mulls mode always clears the selected answer after a refresh, whatever
                    // mullControlB1 has selected.
                    if (SelectQuestion != null)
                        SelectQuestion(null);
                    break;
                case SelectionModes.None:
                default:
                    if (SelectQuestion != null)
                        SelectQuestion(null);
                    mullControlB1.Visible = false;
                    wrapQuestionControlB1.Visible = false;
                    windowQuestionCommonControlB1.Visible = false;
                    windowQuestionControlB1.Visible = false;
                    wrapQuestionControlB1.ClearWindowGroup();
                    // The toolbar is disabled only in None mode, and the first line of this method
                    // enables it again on the next refresh.
                    toolStrip1.Enabled = false;
                    break;

            }
        }

        /// <summary>
        /// The buttons show only when both the argument and the configuration flag are true. This
        /// reads m_oDECConfiguration, so Initialize must already have run.
        /// </summary>
        private void ShowToolStripDimensionQuestionButtons(bool showButtons)
        {
            bool show = showButtons && m_oDECConfiguration.AppConfig.CombineAllDimensionsWithQuestions;
            toolStripButtonHideDimensions.Visible = show;
            toolStripButtonShowQuestions.Visible = show;
            toolStripSeparatorQuestions.Visible = show;
        }

        /// <summary>
        /// Counts ParentWindow links for each window found and returns the one with the fewest; on
        /// a tie the first one met is kept. For example, a parent at depth 0 with children at depth
        /// 1 yields the parent. If no window is found the result is null.
        /// </summary>
        private AWindow GetWindow(List<Guid> windows)
        {
            int shallowestTreeDepth = int.MaxValue;
            AWindow possibleParentOfAll = null;
            foreach (AWindow w in m_oDECConfiguration.WindowGroup.GetWindows(windows))
            {
                int depthOfCurrentTree = 0;
                AWindow possibleParent = w.ParentWindow;
                while (possibleParent != null)
                {
                    possibleParent = possibleParent.ParentWindow;
                    depthOfCurrentTree++;
                }
                if (depthOfCurrentTree < shallowestTreeDepth)
                {
                    possibleParentOfAll = w;
                    shallowestTreeDepth = depthOfCurrentTree;
                }
            }
            return possibleParentOfAll;
        }
        /// <summary>
        /// True when the selection is exactly one shallowest window plus every separately shown
        /// descendant of it. Such a selection is then treated as a single unit by
        /// SetSelectedWindows.
        /// </summary>
        private bool SingleUnitWithSubUnits(List<Guid> windows)
        {
            int shallowestTreeDepth = int.MaxValue;
            AWindow possibleParentOfAll = null;
            bool onlyOneParent = true;
            foreach (AWindow w in m_oDECConfiguration.WindowGroup.GetWindows(windows))
            {
                int depthOfCurrentTree = 0;
                AWindow possibleParent = w.ParentWindow;
                while (possibleParent != null)
                {
                    possibleParent = possibleParent.ParentWindow;
                    depthOfCurrentTree++;
                }
                if (depthOfCurrentTree < shallowestTreeDepth)
                {
                    possibleParentOfAll = w;
                    shallowestTreeDepth = depthOfCurrentTree;
                    // onlyOneParent becomes true when another window ties the current minimum
                    // depth, and it is reset whenever a shallower window appears. True here
                    // therefore means the shallowest level is shared, and the method returns
                    // false. The same happens when no window is found at all.
                    onlyOneParent = false;
                }
                else if (depthOfCurrentTree == shallowestTreeDepth)
                    onlyOneParent = true;
            }
            if (onlyOneParent)
                return false;

            // Example: a selection of {P, C1, C2}, where P has two sub units shown separately.
            // descendents then holds 2 IDs, 3 equals 2+1, P is added, and every selected ID is
            // found, so the result is true and the mode becomes SingleWindow.
            List<Guid> descendents = new List<Guid>(windows.Count);
            GetVisibleChildIDs(possibleParentOfAll, ref descendents);
            if (windows.Count != descendents.Count + 1)
                return false;
            descendents.Add(possibleParentOfAll.ID);
            foreach (Guid g in windows)
            {
                if (!descendents.Contains(g))
                    return false;
            }
            return true;
        }
        /// <summary>
        /// Depth-first walk that adds only children with SubUnitShownSeparate but still recurses
        /// into every child, so a separately shown grandchild under a hidden child is included.
        /// </summary>
        private void GetVisibleChildIDs(AWindow parent, ref List<Guid> output)
        {
            foreach (AWindow child in parent.SubUnits)
            {
                if (child.SubUnitShownSeparate)
                    output.Add(child.ID);
                GetVisibleChildIDs(child, ref output);
            }
        }

        /// <summary>
        /// Set the selected windows to display
        /// </summary>
        /// <param name="windows"></param>
        public void SetSelectedWindows(List<Guid> windows, List<AWindowset> windowSets)
        {
            // A null or empty list gives None. One window, or one parent with exactly its
            // separately shown sub units, gives SingleWindow. Any other selection gives
            // MultipleWindows.
            if (windows == null || windows.Count == 0)
                m_iMode = SelectionModes.None;
            else if (windows.Count == 1 || SingleUnitWithSubUnits(windows))
                m_iMode = SelectionModes.SingleWindow;
            else 
                m_iMode = SelectionModes.MultipleWindows;
            // The caller's list instances are stored as they are, so SelectedWindows and every
            // AnswerControlData built later share them with the caller.
            m_alWindows = windows;
            m_lWindowSets = windowSets;
            m_gMullWindowGroupID = Guid.Empty;
            m_gWindowSetID = Guid.Empty;
            // windowSets is read without a null check, so it must be non-null even when windows is
            // empty. A window-set ID is kept only when exactly one set is selected; otherwise it
            // stays Guid.Empty.
            if (windowSets.Count == 1)
                m_gWindowSetID = windowSets[0].ID;
            RefreshData(false);

        }

        /// <summary>
        /// Shared by both toolbar toggles. The new state is the negation of the common list's flag,
        /// and it is written to both window lists so the two never diverge. After a redraw, the
        /// selection moves to the first auto-advance item whenever hiding or showing items leaves
        /// it pointing at something no longer shown.
        /// </summary>
        private void chkDimensionsQuestions_CheckedChanged(object sender, EventArgs e)
        {
            ToolStripButton btn = (ToolStripButton)sender;
            bool check = false;
            // toolStripButtonHideDimensions has this text in its name and
            // toolStripButtonShowQuestions does not, which is how the sender is told apart.
            if (btn.Name.Contains("Dimensions"))
            {
                check = !windowQuestionCommonControlB1.ShowDimensions;
                windowQuestionCommonControlB1.ShowDimensions = check;
                windowQuestionControlB1.ShowDimensions = check;
                btn.Text = (check ? "Hide" : "Show") + Environment.NewLine + "Dimensions";
                windowQuestionCommonControlB1.ReDraw();
                windowQuestionControlB1.ReDraw();
                // Auto navigate to the questions as well when the check is turned off
                if (!check && !m_bLastSelectionWasQuestion)
                    SelectFirstAutoAdvanceQuestion();
                // Showing dimensions while questions are hidden means the list goes from empty to
                // dimensions only, so a first item is selected.
                if (check && !windowQuestionControlB1.ShowQuestions)
                    SelectFirstAutoAdvanceQuestion();
            }
            else
            {
                check = !windowQuestionCommonControlB1.ShowQuestions;
                windowQuestionCommonControlB1.ShowQuestions = check;
                windowQuestionControlB1.ShowQuestions = check;
                btn.Text = (check ? "Hide" : "Show") + Environment.NewLine + "Questions";
                windowQuestionCommonControlB1.ReDraw();
                windowQuestionControlB1.ReDraw();
                // Hiding questions while a question was the last pick moves the selection off it.
                if (!check && m_bLastSelectionWasQuestion)
                    SelectFirstAutoAdvanceQuestion();
                // Showing questions while dimensions are hidden means the list was empty, so the
                // first item is selected.
                if (check && !windowQuestionControlB1.ShowDimensions)
                    SelectFirstAutoAdvanceQuestion();
            }
            // With both kinds hidden the list is empty, so listeners are told nothing is selected.
            if (!windowQuestionControlB1.ShowQuestions && !windowQuestionControlB1.ShowDimensions)
                SelectQuestion(null);
        }

        void wrapQuestionControlB1_PropertyChangedWrap()
        {
            if (PropertyChangedWrap != null)
                PropertyChangedWrap();
        }

        /// <summary>
        /// Ignores both incoming flags and always passes false, while the common list's handler
        /// below passes its reset flag through.
        /// </summary>
        void windowQuestionControlB1_PropertyChanged(bool WindowDimension, bool ResetGrilleTruncation)
        {
            if (PropertyChanged != null)
                PropertyChanged(false);
        
        }
        void windowQuestionCommonControlB1_PropertyChanged(bool ResetGrilleTruncation)
        {
            if (PropertyChanged != null)
                PropertyChanged(ResetGrilleTruncation);
            
        }
        /// <summary>
        /// Mull changes go out through their own event, so listeners can tell them apart from
        /// window and wrap changes.
        /// </summary>
        void mullControlB1_PropertyChanged()
        {
            if (PropertyChangedMull != null)
            {
                PropertyChangedMull();
            }
        }

        /// <summary>
        /// Both window lists share ProcessSelectQuestion, which tells their picks apart by the tag
        /// type.
        /// </summary>
        void windowQuestionControlB1_PropertySelected(DorroTo.PropControl.PropChangeEventArgs e)
        {
            ProcessSelectQuestion(e);
        }

        void windowQuestionCommonControlB1_PropertySelected(DorroTo.PropControl.PropChangeEventArgs e)
        {
            ProcessSelectQuestion(e);
        }

        /// <summary>
        /// Runs only when SelectQuestion has a listener. The tag is cast directly, so it must be a
        /// WrapQuestionTag or null. Unlike ProcessSelectQuestion, this path leaves
        /// m_gMullWindowGroupID and m_bLastSelectionWasQuestion unchanged.
        /// </summary>
        void wrapQuestionControlB1_PropertySelected(DorroTo.PropControl.PropChangeEventArgs e)
        {
            if (SelectQuestion != null)
            {
                WrapQuestionControlB.WrapQuestionTag oTag = null;
                oTag = (WrapQuestionControlB.WrapQuestionTag)e.Attribute.Tag;
                if (oTag != null)
                {
                    if (oTag.IsRoomComment)
                    {
                        SelectQuestion(CreateWrappingSpecialQuestionData(AnswerControlDataTypes.WrappingCommentRoom));
                        return;
                    }
                    // m_alWindows is the list that SetSelectedWrapping emptied, so wrap questions
                    // normally carry no windows.
                    SelectQuestion(CreateWrapQuestionData(oTag.oQ, oTag.oQG, m_alWindows));
                }
                else
                    SelectQuestion(null);
            }
        }

        /// <summary>
        /// Returns the outer handler's answer only while the common list is the active one;
        /// otherwise it returns false to the child.
        /// </summary>
        private bool windowQuestionCommonControlB1_ProcessPropControlTab(bool Forward, bool HasNextControl)
        {
            if (m_iMode == SelectionModes.MultipleWindows && ProcessPropControlTab != null)
                return ProcessPropControlTab(Forward, HasNextControl);
            return false;
        }
         
        /// <summary>
        /// Same rule for the wrap list: it forwards only in SingleWrap mode.
        /// </summary>
        private bool wrapQuestionControlB1_ProcessPropControlTab(bool Forward, bool HasNextControl)
        {
            if (m_iMode == SelectionModes.SingleWrap && ProcessPropControlTab != null)
                return ProcessPropControlTab(Forward, HasNextControl);
            return false;
        }
        /// <summary>
        /// Same rule for the single-window list: it forwards only in SingleWindow mode.
        /// </summary>
        private bool windowQuestionControlB1_ProcessPropControlTab(bool Forward, bool HasNextControl)
        {
            if (m_iMode == SelectionModes.SingleWindow && ProcessPropControlTab != null)
                return ProcessPropControlTab(Forward, HasNextControl);
            return false;
        }
         
        /// <summary>
        /// Same rule for mullControlB1: it forwards only in Mulls mode.
        /// </summary>
        private bool mullControlB1_ProcessPropControlTab(bool Forward, bool HasNextControl)
        {
            if (m_iMode == SelectionModes.Mulls && ProcessPropControlTab != null)
                return ProcessPropControlTab(Forward, HasNextControl);
            return false;
        }
         
        /// <summary>
        /// Wired to both the plain button and the toolbar button; in None mode nothing happens.
        /// </summary>
        private void buttonMoveUp_Click(object sender, EventArgs e)
        {
            switch (m_iMode)
            {
                case SelectionModes.SingleWrap:
                    wrapQuestionControlB1.GotoPrevControl();
                    break;
                case SelectionModes.SingleWindow:
                    windowQuestionControlB1.GotoPrevControl();
                    break;
                case SelectionModes.MultipleWindows:
                    windowQuestionCommonControlB1.GotoPrevControl();
                    break;
                case SelectionModes.Mulls:
                    mullControlB1.GotoPrevControl();
                    break;
            }
        }
        
        /// <summary>
        /// Mirrors buttonMoveUp_Click, stepping forward in the active list.
        /// </summary>
        private void buttonMoveDown_Click(object sender, EventArgs e)
        {
            switch (m_iMode)
            {
                case SelectionModes.SingleWrap:
                    wrapQuestionControlB1.GotoNextControl();
                    break;
                case SelectionModes.SingleWindow:
                    windowQuestionControlB1.GotoNextControl();
                    break;
                case SelectionModes.MultipleWindows:
                    windowQuestionCommonControlB1.GotoNextControl();
                    break;
                case SelectionModes.Mulls:
                    mullControlB1.GotoNextControl();
                    break;
            }
        }

        private void buttonNextUnAnsweredQuestion_Click(object sender, EventArgs e)
        {
            // F8 is sent with the no-question event allowed and looping disabled, so the search
            // does not wrap around.
            UserKey(Keys.F8, false, true);
        }


        /// <summary>
        /// This is a helper function to raise an event in the parent Dec manager that we found a question after trying to 
        /// find one.
        /// The reason for this is the way that the DecManager's code flows.
        /// </summary>
        private void OnFoundNextAutoAdvanceControl()
        {
            if (FoundNextAutoAdvanceControl != null)
                FoundNextAutoAdvanceControl();
           
        }
        
        /// <summary>
        /// This is a helper function to raise an event in the parent Dec manager that we don't find a window question after trying to 
        /// find one.
        /// The reason for this is the way that the DecManager's code flows.
        /// </summary>
        private void OnNoNextAutoAdvanceControlWindow()
        {
            // Covers both window lists, since Initialize subscribes each of them here.
            if (NoNextAutoAdvanceControl != null)
                NoNextAutoAdvanceControl(AutoAdvanceSources.Window);
        }
  
        /// <summary>
        /// This is a helper function to raise an event in the parent Dec manager that we don't find a wrapping question after trying to 
        /// find one.
        /// The reason for this is the way that the DecManager's code flows.
        /// </summary>
        private void OnNoNextAutoAdvanceControlWrapping()
        {
            // Raised only for wrapQuestionControlB1, the one list subscribed to this handler.
            if (NoNextAutoAdvanceControl != null)
                NoNextAutoAdvanceControl(AutoAdvanceSources.Wrapping);
        }

        /// <summary>
        /// Reads m_gMullWindowGroupID at call time. ProcessSelectQuestion updates that field from
        /// the tag first, so the data carries the picked tag's group.
        /// </summary>
        private AnswerControlData CreateWrapQuestionData(Question question, QuestionGroup group, List<Guid> Windows)
        {
            AnswerControlWrapQuestion answerControlWrapQuestion = new AnswerControlWrapQuestion();
            answerControlWrapQuestion.SelectedQuestion = question;
            answerControlWrapQuestion.SelectedQuestionGroup = group;
            answerControlWrapQuestion.MullWindowGroupID = m_gMullWindowGroupID;
            answerControlWrapQuestion.Type = AnswerControlDataTypes.WrappingQuestion;
            answerControlWrapQuestion.Windows = Windows;
            return answerControlWrapQuestion;
        }

        /// <summary>
        /// Tests the tag types in order and the first match wins. A null or unknown tag matches
        /// none of them, so nothing is raised, yet m_bLastSelectionWasQuestion is still set to
        /// true.
        /// </summary>
        private void ProcessSelectQuestion(PropChangeEventArgs e)
        {
            if (SelectQuestion != null)
            {
                WindowQuestionControlB.WindowQuestionTag oWindowTag = null;
                WindowQuestionCommonControlB.WindowCommonQuestionTag oWindowCommonTag = null;
                WindowSetQuestionTag oWSTag = null;
                WindowGroupQuestionTag oWGTag=null;
                WrapQuestionControlB.WrapQuestionTag oWrapTag = null;
                if (e.Attribute.Tag is WindowQuestionControlB.WindowQuestionTag)
                    oWindowTag = (WindowQuestionControlB.WindowQuestionTag)e.Attribute.Tag;
                else if (e.Attribute.Tag is WindowQuestionCommonControlB.WindowCommonQuestionTag)
                    oWindowCommonTag = (WindowQuestionCommonControlB.WindowCommonQuestionTag)e.Attribute.Tag;
                else if (e.Attribute.Tag is WindowSetQuestionTag)
                    oWSTag = (WindowSetQuestionTag)e.Attribute.Tag;
                else if (e.Attribute.Tag is WindowGroupQuestionTag)
                    oWGTag = (WindowGroupQuestionTag)e.Attribute.Tag;
                else if (e.Attribute.Tag is WrapQuestionControlB.WrapQuestionTag)
                    oWrapTag = (WrapQuestionControlB.WrapQuestionTag)e.Attribute.Tag;

                // Starts as true, and only dimension, facing, StartX, window-set and window-group
                // picks reset it. Grille picks and the default case keep it true, and the toolbar
                // toggles read it to decide whether the selection must move.
                m_bLastSelectionWasQuestion = true;
                if (oWindowTag != null)
                {
                    switch (oWindowTag.eType)
                    {
                        case WindowQuestionType.Dimension:
                        case WindowQuestionType.TreatmentDimension:
                            // Plain and treatment dimensions both become WindowDimension.
                            // Guid.Empty makes CreateDimensionData fall back to m_gWindowSetID.
                            SelectQuestion(CreateDimensionData(oWindowTag.oD, m_alWindows, AnswerControlDataTypes.WindowDimension, Guid.Empty));
                            m_bLastSelectionWasQuestion = false;
                            break;
                        case WindowQuestionType.Question:
                        case WindowQuestionType.TreatmentQuestion:
                            SelectQuestion(CreateQuestionData(oWindowTag.oQ, oWindowTag.oQG, m_alWindows));
                            break;
                        case WindowQuestionType.GrilleAppQuestion:
                            // Grille questions use the overload without a group, and the tag's
                            // kind selects the data type.
                            SelectQuestion(CreateQuestionData(oWindowTag.oQ, m_alWindows, AnswerControlDataTypes.GrilleAppQuestion));
                            break;
                        case WindowQuestionType.GrillePatternQuestion:
                            SelectQuestion(CreateQuestionData(oWindowTag.oQ, m_alWindows, AnswerControlDataTypes.GrillePatternQuestion));
                            break;
                        case WindowQuestionType.GrilleApp:
                            // Pairs every grille app available on the tag's window with the one it
                            // currently uses; the grille pattern case below does the same for
                            // patterns.
                            SelectQuestion(CreateGrilleAppData(m_alWindows, oWindowTag.oW.AllGrilleApps, oWindowTag.oW.Grilleapp));
                            break;
                        case WindowQuestionType.GrillePattern:
                            SelectQuestion(CreateGrillePatternData(m_alWindows, oWindowTag.oW.AllGrillePatterns, oWindowTag.oW.Grillepattern));
                            break;
                        case WindowQuestionType.Facing:
                            // This builds the data for Facing and StartX and raises
                            // SelectQuestion with it. These picks still count as non-questions for
                            // the toggles.
                            SelectQuestion(CreateSpecialQuestionData(m_alWindows, AnswerControlDataTypes.WindowFacing));
                            m_bLastSelectionWasQuestion = false;
                            break;
                        case WindowQuestionType.StartX:
                            SelectQuestion(CreateSpecialQuestionData(m_alWindows, AnswerControlDataTypes.WindowStartX));
                            m_bLastSelectionWasQuestion = false;
                            break;
                        default:
                            SelectQuestion(null);
                            break;
                    }
                }
                else if (oWindowCommonTag != null)
                {
                    switch (oWindowCommonTag.oType)
                    {
                        // This switch handles no facing or StartX values, so any value not listed
                        // falls to default and clears the selected answer.
                        case WindowCommonEnum.Dimension: SelectQuestion(CreateDimensionData(oWindowCommonTag.oD, m_alWindows, AnswerControlDataTypes.WindowDimension, Guid.Empty));
                            m_bLastSelectionWasQuestion = false; break;
                        case WindowCommonEnum.GrilleApp: SelectQuestion(CreateGrilleAppData(m_alWindows, oWindowCommonTag.CommonGrilleApps, oWindowCommonTag.SelectedGrilleApp)); break;
                        case WindowCommonEnum.GrilleAppQuestion: SelectQuestion(CreateQuestionData(oWindowCommonTag.oQ, m_alWindows, AnswerControlDataTypes.GrilleAppQuestion)); break;
                        case WindowCommonEnum.GrillePatternQuestion: SelectQuestion(CreateQuestionData(oWindowCommonTag.oQ, m_alWindows, AnswerControlDataTypes.GrillePatternQuestion)); break;
                        case WindowCommonEnum.Question: SelectQuestion(CreateQuestionData(oWindowCommonTag.oQ, oWindowCommonTag.oQG, m_alWindows)); break;
                        case WindowCommonEnum.GrillePattern: SelectQuestion(CreateGrillePatternData(m_alWindows, oWindowCommonTag.CommonGrillePatterns, oWindowCommonTag.SelectedGrillePattern)); break;
                        default: SelectQuestion(null); break;
                    }

                }
                else if (oWSTag != null)
                {
                    // A window-set tag supplies its own set ID, which overrides m_gWindowSetID,
                    // and its kind is mapped by WSQuestionEnumToACDataType.
                    SelectQuestion(CreateDimensionData(oWSTag.oD, m_alWindows, WSQuestionEnumToACDataType(oWSTag.eType), oWSTag.oWS.ID));
                    m_bLastSelectionWasQuestion = false;
                }
                else if (oWGTag != null)
                {
                    // Window-group tags pass Guid.Empty, so the stored window-set ID is used, and
                    // only Sizing gets its own type.
                    SelectQuestion(CreateDimensionData(oWGTag.oD, m_alWindows, WGQuestionEnumToACDataType(oWGTag.eType), Guid.Empty));
                    m_bLastSelectionWasQuestion = false;
                }
                else if (oWrapTag != null)
                {
                    // The stored group ID is updated before any data is built, so SelectedWrapping
                    // and the Create* helpers reflect the picked wrap.
                    m_gMullWindowGroupID = oWrapTag.gMullWindowGroupID;
                    if (oWrapTag.IsRoomComment)
                    {
                        SelectQuestion(CreateWrappingSpecialQuestionData(AnswerControlDataTypes.WrappingCommentRoom));
                        return;
                    }
                    SelectQuestion(CreateWrapQuestionData(oWrapTag.oQ, oWrapTag.oQG, m_alWindows));
                }

            }
        }

        /// <summary>
        /// Both tip-to-tip dimension kinds map to TipToTipDimension. The two component-dimension
        /// cases, and any value not listed, keep the default WSDimension.
        /// </summary>
        private AnswerControlDataTypes WSQuestionEnumToACDataType(WindowSetQuestionEnum windowSetQuestionEnum)
        {
            AnswerControlDataTypes result=AnswerControlDataTypes.WSDimension;
            switch (windowSetQuestionEnum)
            {
                case WindowSetQuestionEnum.Dimension: result = AnswerControlDataTypes.WSDimension; break;
                case WindowSetQuestionEnum.Facing: result = AnswerControlDataTypes.WSFacing; break;
                case WindowSetQuestionEnum.Sizing : result = AnswerControlDataTypes.WSSizing; break;
                case WindowSetQuestionEnum.TTCleanDimension: result = AnswerControlDataTypes.TipToTipDimension; break;
                case WindowSetQuestionEnum.TTDirtyDimension: result = AnswerControlDataTypes.TipToTipDimension; break;
                case WindowSetQuestionEnum.TTDirtyDimDisplay: result = AnswerControlDataTypes.TipToTipDimensionDisplay; break;
                case WindowSetQuestionEnum.StartX: result = AnswerControlDataTypes.WSStartX; break;
                case WindowSetQuestionEnum.StartXOverRide: result = AnswerControlDataTypes.WSStartXOverRide; break;
                case WindowSetQuestionEnum.StartY: result = AnswerControlDataTypes.WSStartY; break;
                case WindowSetQuestionEnum.StartYOverRide: result = AnswerControlDataTypes.WSStartYOverRide; break;
                case WindowSetQuestionEnum.ComponentDimensionDisplay: break;
                case WindowSetQuestionEnum.ComponentDimensionEntry: break;
            }
            return result;
        }

        /// <summary>
        /// Sizing maps to WGSizing, and every other value maps to WGDimension.
        /// </summary>
        private AnswerControlDataTypes WGQuestionEnumToACDataType(WindowGroupQuestionEnum windowGroupQuestionEnum)
        {
            AnswerControlDataTypes result = AnswerControlDataTypes.WGDimension;
            if (windowGroupQuestionEnum == WindowGroupQuestionEnum.Sizing)
                result = AnswerControlDataTypes.WGSizing;
            return result;
        }

        /// <summary>
        /// Carries windows and the stored window-set ID with no question attached; it is used for
        /// the facing and StartX picks.
        /// </summary>
        private AnswerControlData CreateSpecialQuestionData(List<Guid> Windows, AnswerControlDataTypes type)
        {
            AnswerControlData oData = new AnswerControlData();
            oData.Type = type;
            oData.Windows = Windows;
            oData.WindowSetID = m_gWindowSetID;
            return oData;
        }

        /// <summary>
        /// Carries only the type and the wrap group ID, with no windows or window set.
        /// </summary>
        private AnswerControlData CreateWrappingSpecialQuestionData(AnswerControlDataTypes type)
        {
            AnswerControlWrapQuestion oData = new AnswerControlWrapQuestion();
            oData.Type = type;
            oData.MullWindowGroupID = m_gMullWindowGroupID;
            return oData;
        }

        /// <summary>
        /// Builds the pattern data from the current windows and the stored window-set ID, with the
        /// type fixed to GrillePattern.
        /// </summary>
        private AnswerControlGrillePattern CreateGrillePatternData(List<Guid> Windows, GrillePatternList patterns, AGrillePattern selectedGrillePattern)
        {
            AnswerControlGrillePattern oData = new AnswerControlGrillePattern();
            oData.Type = AnswerControlDataTypes.GrillePattern;
            oData.Windows = Windows;
            oData.GrillePatterns = patterns;
            oData.SelectedGrillePattern = selectedGrillePattern;
            oData.WindowSetID = m_gWindowSetID;
            return oData;
        }

        /// <summary>
        /// Overload for grille questions: the type is passed in and no question group is set.
        /// </summary>
        private AnswerControlData CreateQuestionData(Question question, List<Guid> Windows, AnswerControlDataTypes type)
        {
            AnswerControlData oData = new AnswerControlData();
            oData.SelectedQuestion = question;
            oData.Type = type;
            oData.Windows = Windows;
            oData.WindowSetID = m_gWindowSetID;
            return oData;
        }

        /// <summary>
        /// Overload for ordinary window questions: the type is fixed to WindowQuestion and the
        /// group is included.
        /// </summary>
        private AnswerControlData CreateQuestionData(Question question, QuestionGroup group, List<Guid> Windows)
        {
            AnswerControlData oData = new AnswerControlData();
            oData.SelectedQuestion = question;
            oData.SelectedQuestionGroup = group;
            oData.Type = AnswerControlDataTypes.WindowQuestion;
            oData.Windows = Windows;
            oData.WindowSetID = m_gWindowSetID;
            return oData;
        }

        /// <summary>
        /// Builds the grille app data from the current windows and the stored window-set ID, with
        /// the type fixed to GrilleApp.
        /// </summary>
        private AnswerControlGrilleApp CreateGrilleAppData(List<Guid> Windows, GrilleAppList apps, AGrilleApp selectedGrilleApp)
        {
            AnswerControlGrilleApp oData = new AnswerControlGrilleApp();
            oData.Type = AnswerControlDataTypes.GrilleApp;
            oData.Windows = Windows;
            oData.GrilleApps = apps;
            oData.SelectedGrilleApp = selectedGrilleApp;
            oData.WindowSetID = m_gWindowSetID;
            return oData;
        }

        /// <summary>
        /// A non-empty selectedWSID wins; for example, a window-set tag with ID S yields S, while
        /// window and group picks yield m_gWindowSetID. This is the only helper that also attaches
        /// the window group.
        /// </summary>
        private AnswerControlData CreateDimensionData(Dimension dimension, List<Guid> windows, AnswerControlDataTypes answerControlDataType, Guid selectedWSID)
        {
            AnswerControlData oData = new AnswerControlData();
            oData.Type = answerControlDataType;
            oData.SelectedDimension = dimension;
            oData.Windows = windows;
            oData.WindowSetID = selectedWSID == Guid.Empty ? m_gWindowSetID : selectedWSID;
            oData.WindowGroup = m_oDECConfiguration.WindowGroup;
            return oData;
        }

        /// <summary>
        /// Converts the wrap group ID into the index that wrapQuestionControlB1.Initialize expects.
        /// </summary>
        private int GetMullGroupIndex(Guid ID)
        {
            return m_oDECConfiguration.WindowGroup.mullWindowGroups.GetMullGroupIndex(ID);
        }

        private DecGraphicConfiguration m_oDECConfiguration;
        /// <summary>
        /// May be the caller's own list (from SetSelectedWindows), so changes on either side show
        /// up on both.
        /// </summary>
        private List<Guid> m_alWindows;
        private List<AWindowset> m_lWindowSets;
        private Guid m_gMullWindowGroupID;

        //---Data in this section was added to reflect the control selection changes
        private SelectionModes m_iMode = SelectionModes.None;
        /// <summary>
        /// Non-empty only when SetSelectedWindows received exactly one window set; every Create*
        /// helper stamps it onto its data.
        /// </summary>
        private Guid m_gWindowSetID;
        private ConfiguratorAppObject m_oConfigApp;
        /// <summary>
        /// True when the last pick from ProcessSelectQuestion was a question and not a dimension or
        /// similar item; the toolbar toggles read it.
        /// </summary>
        private bool m_bLastSelectionWasQuestion;
        //---

        private void btnHelp_Click(object sender, EventArgs e)
        {
            // Reachable only while the button is visible, which RefreshData ties to
            // TrainingHelper.IsInitialized.
            ZALDETIA.CommonLibrary.TrainingHelper.DisplayTrainingModule("CFG");
        }
        /// <summary>
        /// Removes the PropertyChanged and PropertySelected handlers before disposing the
        /// components. Removing with a new delegate instance works because delegates compare equal
        /// when target and method match.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                windowQuestionCommonControlB1.PropertyChanged -= new WindowQuestionCommonControlB.OnPropertyChangeHandler(windowQuestionCommonControlB1_PropertyChanged);
                windowQuestionControlB1.PropertyChanged -= new WindowQuestionControlB.OnPropertyChangeHandler(windowQuestionControlB1_PropertyChanged);
                wrapQuestionControlB1.PropertyChanged -= new WrapQuestionControlB.OnPropertyChangeHandler(wrapQuestionControlB1_PropertyChangedWrap);

                wrapQuestionControlB1.PropertySelected -= new WrapQuestionControlB.OnPropertySelectedHandler(wrapQuestionControlB1_PropertySelected);
                windowQuestionCommonControlB1.PropertySelected -= new WindowQuestionCommonControlB.OnPropertySelectedHandler(windowQuestionCommonControlB1_PropertySelected);
                windowQuestionControlB1.PropertySelected -= new WindowQuestionControlB.OnPropertySelectedHandler(windowQuestionControlB1_PropertySelected);
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Designer code. Both window lists start with dimensions and questions shown and both
        /// toggles start checked, so their states agree at start. The plain buttons and the toolbar
        /// buttons share click handlers, and text and layout come from resources.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuestionGroupPropListControl));
            this.panelMovementButtons = new System.Windows.Forms.Panel();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.btnHelp = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonNextUnAnsweredQuestion = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonHideDimensions = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparatorQuestions = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButtonShowQuestions = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparatorF8 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButtonMoveDown = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparatorF7 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButtonMoveUp = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparatorF6 = new System.Windows.Forms.ToolStripSeparator();
            this.buttonMoveUp = new System.Windows.Forms.Button();
            this.buttonNextUnAnsweredQuestion = new System.Windows.Forms.Button();
            this.buttonMoveDown = new System.Windows.Forms.Button();
            this.panelPropList = new System.Windows.Forms.Panel();
            this.mullControlB1 = new WeltaRia.UI.MullControlB();
            this.wrapQuestionControlB1 = new WeltaRia.Wrap.WrapQuestionControlB();
            this.windowQuestionControlB1 = new WeltaRia.DEC.WindowQuestionControlB();
            this.windowQuestionCommonControlB1 = new WeltaRia.DEC.WindowQuestionCommonControlB();
            this.lblSelectAUnit = new System.Windows.Forms.Label();
            this.panelMovementButtons.SuspendLayout();
            this.toolStrip1.SuspendLayout();
            this.panelPropList.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelMovementButtons
            // 
            this.panelMovementButtons.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelMovementButtons.Controls.Add(this.toolStrip1);
            this.panelMovementButtons.Controls.Add(this.buttonMoveUp);
            this.panelMovementButtons.Controls.Add(this.buttonNextUnAnsweredQuestion);
            this.panelMovementButtons.Controls.Add(this.buttonMoveDown);
            resources.ApplyResources(this.panelMovementButtons, "panelMovementButtons");
            this.panelMovementButtons.Name = "panelMovementButtons";
            // 
            // toolStrip1
            // 
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnHelp,
            this.toolStripButtonNextUnAnsweredQuestion,
            this.toolStripButtonHideDimensions,
            this.toolStripSeparatorQuestions,
            this.toolStripButtonShowQuestions,
            this.toolStripSeparatorF8,
            this.toolStripButtonMoveDown,
            this.toolStripSeparatorF7,
            this.toolStripButtonMoveUp,
            this.toolStripSeparatorF6});
            resources.ApplyResources(this.toolStrip1, "toolStrip1");
            this.toolStrip1.Name = "toolStrip1";
            // 
            // btnHelp
            // 
            resources.ApplyResources(this.btnHelp, "btnHelp");
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
            // 
            // toolStripButtonNextUnAnsweredQuestion
            // 
            this.toolStripButtonNextUnAnsweredQuestion.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            resources.ApplyResources(this.toolStripButtonNextUnAnsweredQuestion, "toolStripButtonNextUnAnsweredQuestion");
            this.toolStripButtonNextUnAnsweredQuestion.Name = "toolStripButtonNextUnAnsweredQuestion";
            this.toolStripButtonNextUnAnsweredQuestion.Click += new System.EventHandler(this.buttonNextUnAnsweredQuestion_Click);
            // 
            // toolStripButtonHideDimensions
            // 
            this.toolStripButtonHideDimensions.Checked = true;
            this.toolStripButtonHideDimensions.CheckOnClick = true;
            this.toolStripButtonHideDimensions.CheckState = System.Windows.Forms.CheckState.Checked;
            this.toolStripButtonHideDimensions.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            resources.ApplyResources(this.toolStripButtonHideDimensions, "toolStripButtonHideDimensions");
            this.toolStripButtonHideDimensions.Name = "toolStripButtonHideDimensions";
            this.toolStripButtonHideDimensions.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never;
            this.toolStripButtonHideDimensions.CheckedChanged += new System.EventHandler(this.chkDimensionsQuestions_CheckedChanged);
            // 
            // toolStripSeparatorQuestions
            // 
            this.toolStripSeparatorQuestions.Name = "toolStripSeparatorQuestions";
            this.toolStripSeparatorQuestions.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never;
            resources.ApplyResources(this.toolStripSeparatorQuestions, "toolStripSeparatorQuestions");
            // 
            // toolStripButtonShowQuestions
            // 
            this.toolStripButtonShowQuestions.Checked = true;
            this.toolStripButtonShowQuestions.CheckOnClick = true;
            this.toolStripButtonShowQuestions.CheckState = System.Windows.Forms.CheckState.Checked;
            this.toolStripButtonShowQuestions.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            resources.ApplyResources(this.toolStripButtonShowQuestions, "toolStripButtonShowQuestions");
            this.toolStripButtonShowQuestions.Name = "toolStripButtonShowQuestions";
            this.toolStripButtonShowQuestions.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never;
            this.toolStripButtonShowQuestions.CheckedChanged += new System.EventHandler(this.chkDimensionsQuestions_CheckedChanged);
            // 
            // toolStripSeparatorF8
            // 
            this.toolStripSeparatorF8.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.toolStripSeparatorF8.Name = "toolStripSeparatorF8";
            resources.ApplyResources(this.toolStripSeparatorF8, "toolStripSeparatorF8");
            // 
            // toolStripButtonMoveDown
            // 
            this.toolStripButtonMoveDown.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            resources.ApplyResources(this.toolStripButtonMoveDown, "toolStripButtonMoveDown");
            this.toolStripButtonMoveDown.Name = "toolStripButtonMoveDown";
            this.toolStripButtonMoveDown.Click += new System.EventHandler(this.buttonMoveDown_Click);
            // 
            // toolStripSeparatorF7
            // 
            this.toolStripSeparatorF7.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.toolStripSeparatorF7.Name = "toolStripSeparatorF7";
            resources.ApplyResources(this.toolStripSeparatorF7, "toolStripSeparatorF7");
            // 
            // toolStripButtonMoveUp
            // 
            this.toolStripButtonMoveUp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            resources.ApplyResources(this.toolStripButtonMoveUp, "toolStripButtonMoveUp");
            this.toolStripButtonMoveUp.Name = "toolStripButtonMoveUp";
            this.toolStripButtonMoveUp.Click += new System.EventHandler(this.buttonMoveUp_Click);
            // 
            // toolStripSeparatorF6
            // 
            this.toolStripSeparatorF6.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.toolStripSeparatorF6.Name = "toolStripSeparatorF6";
            resources.ApplyResources(this.toolStripSeparatorF6, "toolStripSeparatorF6");
            // 
            // buttonMoveUp
            // 
            resources.ApplyResources(this.buttonMoveUp, "buttonMoveUp");
            this.buttonMoveUp.Name = "buttonMoveUp";
            this.buttonMoveUp.TabStop = false;
            this.buttonMoveUp.UseVisualStyleBackColor = true;
            this.buttonMoveUp.Click += new System.EventHandler(this.buttonMoveUp_Click);
            // 
            // buttonNextUnAnsweredQuestion
            // 
            resources.ApplyResources(this.buttonNextUnAnsweredQuestion, "buttonNextUnAnsweredQuestion");
            this.buttonNextUnAnsweredQuestion.Name = "buttonNextUnAnsweredQuestion";
            this.buttonNextUnAnsweredQuestion.TabStop = false;
            this.buttonNextUnAnsweredQuestion.UseVisualStyleBackColor = true;
            this.buttonNextUnAnsweredQuestion.Click += new System.EventHandler(this.buttonNextUnAnsweredQuestion_Click);
            // 
            // buttonMoveDown
            // 
            resources.ApplyResources(this.buttonMoveDown, "buttonMoveDown");
            this.buttonMoveDown.Name = "buttonMoveDown";
            this.buttonMoveDown.TabStop = false;
            this.buttonMoveDown.UseVisualStyleBackColor = true;
            this.buttonMoveDown.Click += new System.EventHandler(this.buttonMoveDown_Click);
            // 
            // panelPropList
            // 
            this.panelPropList.Controls.Add(this.mullControlB1);
            this.panelPropList.Controls.Add(this.wrapQuestionControlB1);
            this.panelPropList.Controls.Add(this.windowQuestionControlB1);
            this.panelPropList.Controls.Add(this.windowQuestionCommonControlB1);
            this.panelPropList.Controls.Add(this.lblSelectAUnit);
            resources.ApplyResources(this.panelPropList, "panelPropList");
            this.panelPropList.Name = "panelPropList";
            // 
            // mullControlB1
            // 
            resources.ApplyResources(this.mullControlB1, "mullControlB1");
            this.mullControlB1.IgnoreStackingLock = false;
            this.mullControlB1.Name = "mullControlB1";
            this.mullControlB1.NewlyStackedWS = null;
            // 
            // wrapQuestionControlB1
            // 
            resources.ApplyResources(this.wrapQuestionControlB1, "wrapQuestionControlB1");
            this.wrapQuestionControlB1.HideSelection = false;
            this.wrapQuestionControlB1.Name = "wrapQuestionControlB1";
            // 
            // windowQuestionControlB1
            // 
            resources.ApplyResources(this.windowQuestionControlB1, "windowQuestionControlB1");
            this.windowQuestionControlB1.HideSelection = false;
            this.windowQuestionControlB1.Name = "windowQuestionControlB1";
            this.windowQuestionControlB1.NeedsRefreshing = false;
            this.windowQuestionControlB1.ShowDimensions = true;
            this.windowQuestionControlB1.ShowQuestions = true;
            // 
            // windowQuestionCommonControlB1
            // 
            resources.ApplyResources(this.windowQuestionCommonControlB1, "windowQuestionCommonControlB1");
            this.windowQuestionCommonControlB1.HideSelection = false;
            this.windowQuestionCommonControlB1.Name = "windowQuestionCommonControlB1";
            this.windowQuestionCommonControlB1.NeedsRefreshing = false;
            this.windowQuestionCommonControlB1.ShowDimensions = true;
            this.windowQuestionCommonControlB1.ShowQuestions = true;
            // 
            // lblSelectAUnit
            // 
            resources.ApplyResources(this.lblSelectAUnit, "lblSelectAUnit");
            this.lblSelectAUnit.ForeColor = System.Drawing.SystemColors.InactiveCaptionText;
            this.lblSelectAUnit.Name = "lblSelectAUnit";
            // 
            // QuestionGroupPropListControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelPropList);
            this.Controls.Add(this.panelMovementButtons);
            this.Name = "QuestionGroupPropListControl";
            this.panelMovementButtons.ResumeLayout(false);
            this.panelMovementButtons.PerformLayout();
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.panelPropList.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Panel panelMovementButtons;
        private System.Windows.Forms.Button buttonNextUnAnsweredQuestion;
        private System.Windows.Forms.Button buttonMoveDown;
        private System.Windows.Forms.Button buttonMoveUp;
        private System.Windows.Forms.Panel panelPropList;
        private WeltaRia.DEC.WindowQuestionCommonControlB windowQuestionCommonControlB1;
        private WeltaRia.Wrap.WrapQuestionControlB wrapQuestionControlB1;
        private WeltaRia.DEC.WindowQuestionControlB windowQuestionControlB1;
        private WeltaRia.UI.MullControlB mullControlB1;
        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton toolStripButtonMoveUp;
        private System.Windows.Forms.ToolStripButton toolStripButtonMoveDown;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparatorF8;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparatorF7;
        private System.Windows.Forms.ToolStripButton toolStripButtonNextUnAnsweredQuestion;
        private System.Windows.Forms.ToolStripButton toolStripButtonHideDimensions;
        private System.Windows.Forms.ToolStripButton toolStripButtonShowQuestions;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparatorF6;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparatorQuestions;
        private System.Windows.Forms.Label lblSelectAUnit;
        private System.Windows.Forms.ToolStripButton btnHelp;

        #region Events

        /// <summary>
        /// Raised with the data for the picked item, or with null to tell listeners that nothing is
        /// selected.
        /// </summary>
        public event SelectDataHandler SelectQuestion;
        public delegate void SelectDataHandler(AnswerControlData data);
        /// <summary>
        /// The flag comes from the common list; the single-window list always passes false.
        /// </summary>
        public event OnPropertyChangeHandler PropertyChanged;
        public delegate void OnPropertyChangeHandler(bool bResetGrilleTruncation);
        public event OnPropertyChangeWrapHandler PropertyChangedWrap;
        public delegate void OnPropertyChangeWrapHandler();
        public event OnPropertyChangeMullHandler PropertyChangedMull;
        public delegate void OnPropertyChangeMullHandler();
        /// <summary>
        /// The outer handler's return value is passed back to the child list that asked.
        /// </summary>
        public event ProcessPropControlTabHandler ProcessPropControlTab;
        public delegate bool ProcessPropControlTabHandler(bool Forward, bool HasNextControl);

        /// <summary>
        /// The source tells a failed window search apart from a failed wrapping search.
        /// </summary>
        public event NoNextAutoAdvanceControlHandler NoNextAutoAdvanceControl;
        public delegate void NoNextAutoAdvanceControlHandler(AutoAdvanceSources source);

        public event FoundNextAutoAdvanceControllHandler FoundNextAutoAdvanceControl;
        public delegate void FoundNextAutoAdvanceControllHandler();


        /// <summary>
        /// Raised by ClearSelectedProperty after all four lists have been cleared.
        /// </summary>
        public event ClearSelectedPropertyHandler OnClearSelectedProperty;
        public delegate void ClearSelectedPropertyHandler();

        #endregion
        /// <summary>
        /// SingleWindow also covers a parent unit selected together with its separately shown sub
        /// units; the field starts as None.
        /// </summary>
        private enum SelectionModes { None, SingleWrap, MultipleWindows, SingleWindow, Mulls };
    }
}
