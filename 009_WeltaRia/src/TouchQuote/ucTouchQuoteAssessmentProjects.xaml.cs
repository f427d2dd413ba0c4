/*
 * Shows the current user's projects as touch buttons grouped into date-type sections (one for
 * appointments, one for future follow-ups, or a "previous" section), and filters them with a
 * delayed search box. Initialize loads the projects, prepares each date-type control under
 * spAppointmentDateTypes and files every project through AddProjectToDataStructures, which the
 * add, edit and delete paths reuse. When the list is empty, a placeholder project is shown and
 * stays visible under every filter. Typing records a stopwatch time and enables a timer. The
 * timer's tick runs the search once typing has paused long enough, toggling button and section
 * visibility.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;
using System.Diagnostics;


using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.GeneralUI;
using WeltaRia.CenterpointResources;

namespace WeltaRia.TouchQuote
{
    /// <summary>
    /// Interaction logic for ucTouchQuoteAssessmentProjects.xaml
    /// </summary>
    internal partial class ucTouchQuoteAssessmentProjects : UserControl, ITouchQuoteForWindowsViewControl
    {
        #region Variables

        /// <summary>
        /// Polling timer for the search box, off until the user types; its interval is taken from
        /// txtSearch.SearchPollingIntervalMS in Initialize.
        /// </summary>
        internal DispatcherTimer m_oTimer = new DispatcherTimer();

        clsApplicationObject m_oAppObject;
        internal Stopwatch m_oApplicationStopwatch;
        internal DateTime m_dtApplicationStartupDate;
        /// <summary>
        /// Created in Initialize from today's date; it picks the date-type section for a date and
        /// sets the cutoff for follow-ups, so the filing methods cannot run before Initialize.
        /// </summary>
        AppointmentComparer m_oReferenceDateComparer = null;
        ControlTemplate m_oAppointmentButtonTemplate;
        ResourceDictionary m_oStyles = null;
        /// <summary>
        /// Placeholder project shown only while the user has no projects; it is non-null exactly
        /// while displayed, and ShouldProjectDisplay matches it by reference.
        /// </summary>
        WBCProjectForTQForWindows m_oFirstProjectHelper = null;
        /// <summary>
        /// Stopwatch milliseconds of the user's last edit to the search box; zero means no edit
        /// yet, and the timer tick then never searches.
        /// </summary>
        internal long m_lLastTouchedSearchField;
        /// <summary>
        /// Whether the help text has already been cleared by a focus; LostFocus resets it when the
        /// box is left blank.
        /// </summary>
        bool m_bFirstSearchFocus=false;


        /// <summary>
        /// Registered without metadata, so until set these column sizes read as the double default
        /// of zero.
        /// </summary>
        public static DependencyProperty AppointmentTimeColumnSizeProperty = DependencyProperty.Register("AppointmentTimeColumnSize", typeof(double), typeof(ucTouchQuoteAssessmentProjects));
        public static DependencyProperty AppointmentOtherTimeColumnSizeProperty = DependencyProperty.Register("AppointmentOtherTimeColumnSize", typeof(double), typeof(ucTouchQuoteAssessmentProjects));
        public static DependencyProperty DataColumnSizeProperty = DependencyProperty.Register("DataColumnSize", typeof(double), typeof(ucTouchQuoteAssessmentProjects));

        #endregion

        public ucTouchQuoteAssessmentProjects(Stopwatch ApplicationStopwatch, DateTime ApplicationStartupDate)
        {
            InitializeComponent();

            // The panel must leave the grid before it can become the scroll viewer's content,
            // because a WPF element can have only one logical parent.
            grdMain.Children.Remove(spAppointmentDateTypes);
            svAppointmentDates.SetScrollViewerContent(spAppointmentDateTypes);

            this.m_oApplicationStopwatch = ApplicationStopwatch;
            this.m_dtApplicationStartupDate = ApplicationStartupDate;

            // An empty search text means no filter, so every project is eligible to show.
            this.CurrentSearchText = string.Empty;
            m_oTimer.IsEnabled = false;
            m_oTimer.Tick += new EventHandler(m_oTimer_Tick);

            m_oAppointmentButtonTemplate = (ControlTemplate)this.Resources["ctAppointmentButton"];
        }

        #region Events

        internal event WeltaRia.TouchQuote.OpenProjectHandler OpenProject;
        internal event WeltaRia.TouchQuote.DeleteProjectHandler DeleteProject;

        #endregion

        #region Properties

        internal string CurrentSearchText { get; set; }
        internal bool ProgrammaticallySettingUI { get; set; }

        internal ITouchQuoteForWindowHost HostForm { get; set; }

        public bool IsDisplaying { get; set; }
        public bool IsModal { get { return false; } }

        public double AppointmentTimeColumnSize
        {
            get { return (double)GetValue(AppointmentTimeColumnSizeProperty); }
            set { SetValue(AppointmentTimeColumnSizeProperty, value); }
        }
        public double AppointmentOtherTimeColumnSize
        {
            get { return (double)GetValue(AppointmentOtherTimeColumnSizeProperty); }
            set { SetValue(AppointmentOtherTimeColumnSizeProperty, value); }
        }
        public double DataColumnSize
        {
            get { return (double)GetValue(DataColumnSizeProperty); }
            set { SetValue(DataColumnSizeProperty, value); }
        }

        #endregion
              
        #region Initialization Methods

        /// <summary>
        /// HostForm must be assigned beforehand because its stopwatch is read here. OpenProject and
        /// DeleteProject are passed as delegate values, so only handlers subscribed before this
        /// call reach the date-type controls.
        /// </summary>
        internal void Initialize(clsApplicationObject AppObject, ResourceDictionary Styles, bool InTouchMode)
        {
            SetSearchTextHelp();

            m_bFirstSearchFocus = false;
            svAppointmentDates.Initialize(UIHelper.GetStyle(StyleTarget.ScrollViewer, "TouchScrollViewerInline", Styles), InTouchMode);

            m_oStyles = Styles;

            this.Style = UIHelper.GetStyle(StyleTarget.ScrollViewer, "ProjectList", Styles);
            brdBackgroundPattern.Style = UIHelper.GetStyle(StyleTarget.Border, "BackgroundPattern", Styles);
            imgBackground.Style = UIHelper.GetStyle(StyleTarget.Image, "ProjectListBackground", m_oStyles);

            txtSearch.SetSearchStyles(Styles);
            m_oTimer.Interval = new TimeSpan(0, 0, 0, 0, txtSearch.SearchPollingIntervalMS);
            m_oAppObject = AppObject;
            
            List<WBCProjectForTQForWindows> lstProjects = AppObject.LocalDataAccess.LoadProjectsForTQ4Win(AppObject.User.UserID);
            // Dates are classified relative to the calendar day Initialize ran, not the moment a
            // later project is added.
            m_oReferenceDateComparer = new AppointmentComparer(DateTime.Now.Date);

            // Every date-type section is prepared before any project is added to it.
            foreach (ucTouchQuoteProjectDateType NextDateType in spAppointmentDateTypes.Children)
            {
                NextDateType.Initialize(m_oStyles, m_oAppointmentButtonTemplate, OpenProject, DeleteProject, m_oReferenceDateComparer, HostForm.ApplicationStopwatch, new AppointmentButtonManipulationInformation());
            }

            // With no saved projects, the placeholder is filed instead, so the list is never shown
            // empty.
            if (lstProjects.Count == 0)
            {
                DisplayFirstProjectHelper();
            }
            else
            {
                foreach (WBCProjectForTQForWindows NextProject in lstProjects)
                {
                    AddProjectToDataStructures(NextProject, false);
                }
            }

            // Section visibility is settled once, after every project has been filed.
            foreach (ucTouchQuoteProjectDateType NextDateType in spAppointmentDateTypes.Children)
            {
                NextDateType.RefreshVisibility();
            }
        }

        /// <summary>
        /// The placeholder takes the application's startup date as its appointment time, so it
        /// lands in the section for that day, flagged as the helper.
        /// </summary>
        internal void DisplayFirstProjectHelper()
        {
            m_oFirstProjectHelper = new WBCProjectForTQForWindows();
            m_oFirstProjectHelper.AppointmentTime = m_dtApplicationStartupDate;

            AddProjectToDataStructures(m_oFirstProjectHelper, true);
        }
        internal void RemoveFirstProjectHelper()
        {
            if (m_oFirstProjectHelper != null)
            {
                //This should be safe, because if we're removing the help entry,
                //we should have an entry added to today's appointments, which
                //already should have had RefreshVisibility called on it.
                ucTodayAppts.RemoveProject(m_oFirstProjectHelper, true);
                m_oFirstProjectHelper = null;
            }
        }
        /// <summary>
        /// Returns the first child section whose DateType matches the comparer's classification of
        /// the date, or null if no child matches.
        /// </summary>
        internal ucTouchQuoteProjectDateType GetDateTypeControlForDate(DateTime Date)
        {
            ProjectListDateType eCurrDateType = m_oReferenceDateComparer.GetDateTypeForDate(Date);
            ucTouchQuoteProjectDateType oSelectedDateType = null;
 
            foreach (ucTouchQuoteProjectDateType NextDateType in spAppointmentDateTypes.Children)
            {
                if (NextDateType.DateType == eCurrDateType)
                {
                    oSelectedDateType = NextDateType;
                    break;
                }
            }

            return oSelectedDateType;
        }

        /// <summary>
        /// The project already carries its new dates, so in edit mode the old buttons are found
        /// from the previous dates, following the same three filing branches as
        /// AddProjectToDataStructures. After re-filing, if the saved project fails the active
        /// filter, the search is cleared so the user can see it.
        /// </summary>
        internal void AfterAddOrEditProject(bool IsNewProject, WBCProjectForTQForWindows Project, DateTime? PreviousAppointmentDate, DateTime? PreviousFollowUpDate)
        {
            if (IsNewProject)
            {
                RemoveFirstProjectHelper();
            }
            else
            {
                //In edit mode, we just need to remove all buttons for the project and then add 
                //the project to the data structures
                if (PreviousAppointmentDate.HasValue)
                {
                    GetDateTypeControlForDate(((DateTime)PreviousAppointmentDate).Date).RemoveProject(Project, true);
                }

                // Only a follow-up that was displayed (today or later) had a button to remove.
                if (DisplayEntryForFollowUpDate(PreviousFollowUpDate))
                {
                    GetDateTypeControlForDate(((DateTime)PreviousFollowUpDate).Date).RemoveProject(Project, false);
                }

                // A project with no appointment and no displayed follow-up was filed under the previous list.
                if ((PreviousAppointmentDate == null) && !DisplayEntryForFollowUpDate(PreviousFollowUpDate))
                {
                    ucPreviousAppts.RemoveProject(Project, true);
                }
            }

            AddProjectToDataStructures(Project, false);

            // For example, with "smith" in the search box and a saved project named "Jones" whose
            // city and phones lack "smith", the box is emptied and all buttons are shown again.
            if (!(ShouldProjectDisplay(Project, CurrentSearchText)))
            {
                // With this flag set, TextChanged turns the timer off instead of scheduling a
                // search for the cleared text.
                ProgrammaticallySettingUI = true;
                txtSearch.Text = string.Empty;
                txtSearch.Opacity = 1;
                ProgrammaticallySettingUI = false;
                UpdateVisibleAppointments(string.Empty);
                CurrentSearchText = string.Empty;
            }
        }

        /// <summary>
        /// A follow-up gets its own button only when it falls on the reference day or later: a
        /// follow-up dated yesterday returns false, one dated today returns true, and null returns
        /// false.
        /// </summary>
        private bool DisplayEntryForFollowUpDate(DateTime? FollowUpDate)
        {
            return (FollowUpDate != null && ((DateTime)FollowUpDate).Date >= m_oReferenceDateComparer.ReferenceDate);
        }

        /// <summary>
        /// A project can get up to two buttons, one for its appointment (second argument true) and
        /// one for a current follow-up (false). It goes to the previous section only when it gets
        /// neither.
        /// </summary>
        private void AddProjectToDataStructures(WBCProjectForTQForWindows oNextProject, bool IsFirstProjectHelper)
        {
            bool bProjectAdded = false;
            
            if (oNextProject.AppointmentTime.HasValue)
            {
                GetDateTypeControlForDate(((DateTime)oNextProject.AppointmentTime).Date).AddAppointment(oNextProject, true, IsFirstProjectHelper);
                bProjectAdded = true;
            }

            if (oNextProject.FollowUpDate.HasValue && DisplayEntryForFollowUpDate(oNextProject.FollowUpDate))
            {
                GetDateTypeControlForDate(((DateTime)oNextProject.FollowUpDate).Date).AddAppointment(oNextProject, false, IsFirstProjectHelper);
                bProjectAdded = true;
            }


            //Only add to "previous" if its AppointmentTime is not populated and its
            //FollowUpDate was null or in the past.
            if (!bProjectAdded)
            {
                ucPreviousAppts.AddAppointment(oNextProject, true, IsFirstProjectHelper);
            }
        }
        #endregion

        /// <summary>
        /// User edits stamp the time and start polling. Programmatic edits stop polling, so help
        /// text or a cleared box never triggers a search.
        /// </summary>
        private void txtSearch_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (this.ProgrammaticallySettingUI)
            {
                m_oTimer.IsEnabled = false;
            }
            else
            {
                m_lLastTouchedSearchField = m_oApplicationStopwatch.ElapsedMilliseconds;
                m_oTimer.IsEnabled = true;
            }
        }

        /// <summary>
        /// A search runs only after typing has paused longer than SearchWaitTimeMS, while the
        /// control is visible and the box does not hold the help text. For example, with a 500 ms
        /// wait and the last keystroke at 1000 ms, a tick at 1400 ms does nothing and a tick at
        /// 1600 ms searches.
        /// </summary>
        private void m_oTimer_Tick(object sender, EventArgs e)
        {
            if ((m_lLastTouchedSearchField > 0) && ((m_oApplicationStopwatch.ElapsedMilliseconds - m_lLastTouchedSearchField) > this.txtSearch.SearchWaitTimeMS) && (this.Visibility == System.Windows.Visibility.Visible) && (txtSearch.Text != CenterpointResources.Strings.searchbynameorlocationorphonenumber))
            {
                //Only perform a search if the text has changed since the last time a search was performed.
                string CurrentSearchText = this.CurrentSearchText;
                // Lowercased once here so that ShouldProjectDisplay, which lowercases each field,
                // matches case-insensitively.
                string NewSearchText = (txtSearch.Text ?? string.Empty).ToLowerInvariant();

                if (NewSearchText != CurrentSearchText)
                {
                    //We could get fancy by doing a subsearch on the current search text if the new search text extends the old
                    //search text, but that would require logic to determine that none of the project names are filtered by "CurrentSearchText".
                    UpdateVisibleAppointments(NewSearchText);
                }

                //Set the new search text as the most recent one searched upon.
                this.CurrentSearchText = NewSearchText;

                //Stop the timer.  If we're in the middle of typing text, the timer will restart when the search box
                //is populated with new text.
                m_oTimer.IsEnabled = false;
            }
        }

        /// <summary>
        /// Shows or collapses every button by the filter, then collapses any section left with no
        /// visible button; an empty SearchText shows all buttons and sections that have any.
        /// </summary>
        private void UpdateVisibleAppointments(string SearchText)
        {
            foreach (ucTouchQuoteProjectDateType NextDateType in spAppointmentDateTypes.Children)
            {
                //For each date type control, check whether any appointment is displayed and set the visibility of the date type accordingly.             
                {
                    bool ShowHeader = false;

                    foreach (AppointmentButton NextAppointmentButton in NextDateType.GetAppointmentButtons())
                    {
                        if (this.ShouldProjectDisplay(NextAppointmentButton.Project, SearchText))
                        {
                            NextAppointmentButton.Visibility = Visibility.Visible;
                            ShowHeader = true;
                        }
                        else
                        {
                            NextAppointmentButton.Visibility = Visibility.Collapsed;
                        }
                    }

                    NextDateType.Visibility = ShowHeader ? Visibility.Visible : Visibility.Collapsed;
                }
            }
        }

        /// <summary>
        /// Filter must already be lowercase. A project matches when the filter is a substring of
        /// its name, city or any of five phone fields, with nulls treated as empty. Phone text is
        /// compared raw, so "5551234" does not match "555-1234".
        /// </summary>
        internal bool ShouldProjectDisplay(WBCProjectForTQForWindows Project, string Filter)
        {
            return ((Project == m_oFirstProjectHelper) ||
            (string.IsNullOrEmpty(Filter)) ||
            ((Project.ProjectName ?? string.Empty).ToLowerInvariant().Contains(Filter)) ||
            ((Project.City ?? string.Empty).ToLowerInvariant().Contains(Filter)) ||
            ((Project.WorkPhone1 ?? string.Empty).ToLowerInvariant().Contains(Filter)) || 
            ((Project.WorkPhone2 ?? string.Empty).ToLowerInvariant().Contains(Filter)) ||
            ((Project.MobilePhone1 ?? string.Empty).ToLowerInvariant().Contains(Filter)) ||                        
            ((Project.MobilePhone2 ?? string.Empty).ToLowerInvariant().Contains(Filter)) ||
            ((Project.HomePhone ?? string.Empty).ToLowerInvariant().Contains(Filter)));
        }

        /// <summary>
        /// Only the first focus after the help text was set clears it; the touch keyboard opens on
        /// every focus.
        /// </summary>
        private void txtSearch_GotFocus(object sender, RoutedEventArgs e)
        {
            if (!m_bFirstSearchFocus)
            {
                this.txtSearch.Text = string.Empty;
                this.txtSearch.Opacity = 1;
                m_bFirstSearchFocus = true;
            }
            UIHelper.DisplayTouchKeyboard(UIHelper.TouchKeyboardLayout.Full);
        }


        #region Editing Methods

        /// <summary>
        /// Buttons are matched by ProjectID rather than by reference, since the deleted object may
        /// be a different instance from the one each button holds.
        /// </summary>
        internal void RemoveProjectFromProjectList(WBCProjectForTQForWindows DeletedProject)
        {
            bool ProjectRemoved = false;
            List<Tuple<ucTouchQuoteProjectDateType, AppointmentButton>> lstAppointmentsToRemove = new List<Tuple<ucTouchQuoteProjectDateType, AppointmentButton>>();

            //Iterate over all dateTypes and buttons within those dateTypes to find any buttons associated with
            //the given project that should be removed.  If no other project's button remains, the helper entry
            //is displayed.
            foreach (ucTouchQuoteProjectDateType NextDateType in this.spAppointmentDateTypes.Children)
            {
                foreach (AppointmentButton NextAppointment in NextDateType.GetAppointmentButtons())
                {
                    if (NextAppointment.Project.ProjectID == DeletedProject.ProjectID)
                    {
                        lstAppointmentsToRemove.Add(new Tuple<ucTouchQuoteProjectDateType,AppointmentButton>(NextDateType, NextAppointment));
                    }
                    else
                    {
                        ProjectRemoved = true;
                    }
                }
            }

            // Removal happens after the scan so that each section's button collection is not
            // changed while it is being enumerated.
            foreach (Tuple<ucTouchQuoteProjectDateType, AppointmentButton> ReferenceToRemove in lstAppointmentsToRemove)
            {
                // ForAppointment tells the section whether to remove the appointment button or the
                // follow-up button.
                ReferenceToRemove.Item1.RemoveProject(ReferenceToRemove.Item2.Project, ReferenceToRemove.Item2.ForAppointment);
            }

            if (!ProjectRemoved)
            {
                DisplayFirstProjectHelper();
            }
        }
        #endregion

        /// <summary>
        /// Leaving the box blank or whitespace-only restores the dimmed help text, re-arms the
        /// clear-on-focus, and shows all projects again. The flag keeps TextChanged from starting a
        /// search for the help text.
        /// </summary>
        private void txtSearch_LostFocus(object sender, RoutedEventArgs e)
        {
            if (string.IsNullOrWhiteSpace(txtSearch.Text))
            {
                ProgrammaticallySettingUI = true;
                SetSearchTextHelp();
                m_bFirstSearchFocus = false;
                ProgrammaticallySettingUI = false;
                UpdateVisibleAppointments(string.Empty);
            }
        }

        /// <summary>
        /// The help text sits in the box itself at 0.3 opacity; the timer tick compares against
        /// this same string so it is never used as a filter.
        /// </summary>
        private void SetSearchTextHelp()
        {
            txtSearch.Text = Strings.searchbynameorlocationorphonenumber;
            txtSearch.Opacity = 0.3;
        }
    }
}
