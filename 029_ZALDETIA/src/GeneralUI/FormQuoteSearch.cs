/*
 * Hosts up to three search tabs (quote, line-item and TQ quote search) in a dialog that the
 * embedded controls close through their events. The constructors only store flags and size the
 * form. Load initializes the controls, removes the tabs that configuration or flags disable, and
 * restores the saved size, position and window state. When a control reports opened quotes, their
 * identifiers go into m_alQuoteGuids and DialogResult becomes OK; a cancel event sets Cancel.
 * Callers read the outcome through properties that mostly pass through to the controls.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;
using ZALDETIA.AdvancedSearch;

namespace ZALDETIA.GeneralUI
{
    public partial class FormQuoteSearch : Form
    {
        private HelpProvider hpHelpProvider;
        private const String HELP_FILE_NAME = "CenterPoint.chm";
        private const String HELP_FILE_TOPIC = @"CenterPoint/The_CenterPoint_Toolbar/Advanced_Find_Form.htm";
        private IDataAccess.IDataAccess m_oDataAccess;
        private ApplicationObject.clsApplicationObject m_oAppObject;
        /// <summary>
        /// Holds the result. The quote and TQ handlers replace this list with the control's list,
        /// while the line-item handler appends to it.
        /// </summary>
        private QuoteArchiveBaseList m_alQuoteGuids;
        private bool m_bManufacturer;
        private bool m_bAllowWebService;
        private bool m_bAllowLineItemSearch;
        private List<SearchData> m_alSearchData;
        private bool m_bShowNewQuoteButton;
        private bool m_bShowCancelButtonOnLowerPanel;
        /// <summary>
        /// Set when the TQ tab opened quotes. ImportQuote reads it and then resets it.
        /// </summary>
        private bool m_bTouchQuote;

        //Overloaded Constructor user provided to show FormQuoteSearch without line item search
        public FormQuoteSearch(ZALDETIA.IDataAccess.IDataAccess DataAccess, ZALDETIA.ApplicationObject.clsApplicationObject AppObject,
                                bool IsManufacturer, bool AllowWebService, bool hideSearchParameters, bool showNewQuoteButton, bool showCancelButtonOnLowerPanel)
            : this(DataAccess, AppObject, IsManufacturer, AllowWebService, false, false, hideSearchParameters, showNewQuoteButton, showCancelButtonOnLowerPanel)
        {
        }

        /// <summary>
        /// The constructors chain into the nine-argument one. The shortest passes false for both
        /// line-item and archive search, and this one passes false for archive search.
        /// </summary>
        public FormQuoteSearch(ZALDETIA.IDataAccess.IDataAccess DataAccess, ZALDETIA.ApplicationObject.clsApplicationObject AppObject,
                                bool IsManufacturer, bool AllowWebService, bool AllowLineItemSearch, bool hideSearchParameters, bool showNewQuoteButton, bool showCancelButtonOnLowerPanel)
            : this(DataAccess, AppObject, IsManufacturer, AllowWebService, AllowLineItemSearch, false, hideSearchParameters, showNewQuoteButton, showCancelButtonOnLowerPanel)
        {
        }

        //To show FormQuoteSearch with AllowArchiveSearch flag from outside like spec. ordering screen
        public FormQuoteSearch(ZALDETIA.IDataAccess.IDataAccess DataAccess, ZALDETIA.ApplicationObject.clsApplicationObject AppObject,
                              bool IsManufacturer, bool AllowWebService, bool AllowLineItemSearch, bool AllowArchiveSearch, bool hideSearchParameters, bool showNewQuoteButton, bool showCancelButtonOnLowerPanel)
        {
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            m_alSearchData = new List<SearchData>();
            // Tab 0 starts selected, so Enter first triggers the quote search Find button.
            // ctlSearchTabs_SelectedIndexChanged moves AcceptButton when the tab changes.
            AcceptButton = ctlQuoteSearch.FindButton;
            m_bShowNewQuoteButton = showNewQuoteButton;
            m_bShowCancelButtonOnLowerPanel = showCancelButtonOnLowerPanel;
            ctlSearchTabs.SelectedIndexChanged += new EventHandler(ctlSearchTabs_SelectedIndexChanged);
            ctlQuoteSearch.HideSearchParameters = hideSearchParameters;

            m_alQuoteGuids = new QuoteArchiveBaseList();
            this.m_oDataAccess = DataAccess;
            this.m_oAppObject = AppObject;
            m_bManufacturer = IsManufacturer;
            m_bAllowWebService = AllowWebService;
            m_bAllowLineItemSearch = AllowLineItemSearch;

            ctlQuoteSearch.AllowArchiveSearch = AllowArchiveSearch;

            // Minimum size is 630 by 600 at 96 DPI and scales with DPI. At 120 DPI, 630 * 120 / 96
            // = 787.5, which Convert.ToInt32 rounds to 788, and the height becomes 750.
            using (Graphics g = this.CreateGraphics())
            {
                this.MinimumSize = new Size(Convert.ToInt32(630 * g.DpiX / 96), Convert.ToInt32(600 * g.DpiY / 96));
                // When sold-to search is enabled, 200 logical pixels (250 at 120 DPI) are added to
                // the control height, the form height and the minimum height. SearchControlHeight
                // gets a fixed 240 that is not scaled.
                if (m_oAppObject.AppConfig.EnableSoldToSearch.Count > 0)
                {
                    const int HEIGHT = 200;
                    int searchHeight = Convert.ToInt32(HEIGHT * g.DpiY / 96);
                    ctlQuoteSearch.Height += searchHeight;
                    this.Height += searchHeight;
                    this.MinimumSize = new Size(this.MinimumSize.Width, this.MinimumSize.Height + searchHeight);
                    ctlQuoteSearch.SearchControlHeight = 240;
                }
            }
        }

        #region Private methods

        #region EventHandlers for controls
        /// <summary>
        /// Setting DialogResult on a modally shown form closes it.
        /// </summary>
        private void Search_Canceled()
        {
            DialogResult = DialogResult.Cancel;
        }

        private void ctlQuoteSearch_QuotesOpened()
        {
            // Replaces the result list with the control's list.
            m_alQuoteGuids = ctlQuoteSearch.QuoteGuids;
            DialogResult = DialogResult.OK;
        }

        private void ctlTQQuoteSearch_QuotesOpened()
        {
            m_alQuoteGuids = ctlTQQuoteSearch.QuoteGuids;
            // Records that the result came from the TQ tab, so ImportQuote asks the TQ control.
            m_bTouchQuote = true;
            DialogResult = DialogResult.OK;
        }

        private void TQSearch_Canceled()
        {
            DialogResult = DialogResult.Cancel;
        }

        private void ctlLineItemSearch_QuotesOpened()
        {
            // Each line-item result is wrapped as a QuoteArchiveBase with false and appended to
            // the current list.
            foreach (Guid id in ctlLineItemSearch.QuoteGuids)
            {
                m_alQuoteGuids.Add(new QuoteArchiveBase(id, false));
            }
            DialogResult = DialogResult.OK;
        }
        #endregion

        #endregion

        #region Misc events

        private void FormQuoteSearch_Load(object sender, EventArgs e)
        {
            int screenTop, screenLeft;

            // Added this line to get the hourglass to display
            this.Cursor = Cursors.WaitCursor;

            // The quote search is always initialized. It receives the search data added through
            // AddSearchData before the form loaded.
            ctlQuoteSearch.Initialize(m_oDataAccess, m_oAppObject, m_bManufacturer, m_bAllowWebService, m_alSearchData, m_bShowNewQuoteButton, m_bShowCancelButtonOnLowerPanel);
            // The line-item tab stays only when configuration, the manufacturer flag and the
            // constructor flag are all true. Otherwise its control is never initialized and the
            // tab is removed.
            if (m_oAppObject.AppConfig.AllowLineItemSearch && m_bManufacturer && m_bAllowLineItemSearch)
            {
                ctlLineItemSearch.Initialize(m_oDataAccess, m_oAppObject);
            }
            else
            {
                ctlSearchTabs.TabPages.Remove(pageLineSearch);
            }
            // The TQ tab is kept and initialized only when configuration enables it.
            if (m_oAppObject.AppConfig.TQQuoteViewInCenterPoint)
            {
                ctlTQQuoteSearch.Initialize(m_oDataAccess, m_oAppObject, m_bManufacturer, m_bAllowWebService);
            }
            else
            {
                ctlSearchTabs.TabPages.Remove(pageTQSearch);
            }

            // Index 0 is always the quote search page, because that page is never removed.
            ctlSearchTabs.TabPages[0].Text = GeneralUIResources.Strings.ProjectsSearchTabText;

            // Saved bounds are used only when both the saved width and height are positive;
            // otherwise the designer size and position stay.
            if (m_oAppObject.User.ApplicationPreferences.FormQuoteSearchCoordinates.Width > 0)
            {
                if (m_oAppObject.User.ApplicationPreferences.FormQuoteSearchCoordinates.Height > 0)
                {
                    // A saved maximized state, or a saved size smaller than MinimumSize in either
                    // dimension, falls back to the minimum size, centred and in Normal state. For
                    // example, with a minimum of 630x600, a saved 500x700 falls back.
                    if (m_oAppObject.User.ApplicationPreferences.FormQuoteSearchWindowState == FormWindowState.Maximized
                        || (MinimumSize.Width > m_oAppObject.User.ApplicationPreferences.FormQuoteSearchCoordinates.Width
                        || MinimumSize.Height > m_oAppObject.User.ApplicationPreferences.FormQuoteSearchCoordinates.Height))
                    {
                        Size = MinimumSize;
                        StartPosition = FormStartPosition.CenterParent;
                        WindowState = FormWindowState.Normal;
                    }
                    else
                    {
                        // screenLeft ends up as the largest right edge across all screens, and
                        // screenTop as the smallest bottom edge. For example, screens of 1920x1080
                        // and 1280x1024 placed side by side give 3200 and 1024.
                        screenTop = ZALDETIA.CommonLibrary.Validation.NumericValue(Screen.AllScreens[0].Bounds.Bottom);
                        screenLeft = ZALDETIA.CommonLibrary.Validation.NumericValue(Screen.AllScreens[0].Bounds.Right);
                        foreach (Screen scr in Screen.AllScreens)
                        {
                            if (scr.Bounds.Right > screenLeft)
                            { screenLeft = ZALDETIA.CommonLibrary.Validation.NumericValue(scr.Bounds.Right); }
                            if (scr.Bounds.Bottom < screenTop)
                            { screenTop = ZALDETIA.CommonLibrary.Validation.NumericValue(scr.Bounds.Bottom); }
                        }
                        using (System.Drawing.Graphics g = this.CreateGraphics())
                        {
                            // If the saved left or top lies within 100 pixels of those limits or
                            // beyond them, only the saved size is applied and the current position
                            // is kept. Otherwise the full saved bounds are restored.
                            if (m_oAppObject.User.ApplicationPreferences.FormQuoteSearchCoordinates.Left > screenLeft - 100
                                || m_oAppObject.User.ApplicationPreferences.FormQuoteSearchCoordinates.Top > screenTop - 100)
                            {
                                WindowState = m_oAppObject.User.ApplicationPreferences.FormQuoteSearchWindowState;
                                DesktopBounds = new Rectangle(DesktopBounds.Left, DesktopBounds.Top, m_oAppObject.User.ApplicationPreferences.FormQuoteSearchCoordinates.Width, m_oAppObject.User.ApplicationPreferences.FormQuoteSearchCoordinates.Height);
                            }
                            else
                            {
                                WindowState = m_oAppObject.User.ApplicationPreferences.FormQuoteSearchWindowState;
                                DesktopBounds = new Rectangle(m_oAppObject.User.ApplicationPreferences.FormQuoteSearchCoordinates.Left,
                                    m_oAppObject.User.ApplicationPreferences.FormQuoteSearchCoordinates.Top,
                                    m_oAppObject.User.ApplicationPreferences.FormQuoteSearchCoordinates.Width,
                                    m_oAppObject.User.ApplicationPreferences.FormQuoteSearchCoordinates.Height);
                            }
                        }
                    }
                }
            }

            //remove Hourglass cursor
            this.Cursor = Cursors.Default;

        }

        private void FormQuoteSearch_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Forces a garbage collection once the form has closed.
            GC.Collect();
        }

        /// <summary>
        /// Keeps the Enter key bound to the Find button of the visible tab. Removed tabs can never
        /// be selected.
        /// </summary>
        private void ctlSearchTabs_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (ctlSearchTabs.SelectedTab == pageQuoteSearch)
            {
                AcceptButton = ctlQuoteSearch.FindButton;
            }
            else if (ctlSearchTabs.SelectedTab == pageLineSearch)
            {
                AcceptButton = ctlLineItemSearch.FindButton;
            }
            else if (ctlSearchTabs.SelectedTab == pageTQSearch)
            {
                AcceptButton = ctlTQQuoteSearch.FindButton;
            }
        }

        // The column sorting is saved in the form closing event rather than after each sort action.
        private void FormQuoteSearch_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Size, position, window state and column sorting are saved only for CloseReason.None;
            // other close reasons skip saving. Location and Size are recorded as they are at
            // closing time.
            if (e.CloseReason == CloseReason.None)
            {
                m_oAppObject.User.ApplicationPreferences.FormQuoteSearchCoordinates = new Rectangle(Location.X, Location.Y, this.Width, this.Height);
                m_oAppObject.User.ApplicationPreferences.FormQuoteSearchWindowState = WindowState;
                ctlQuoteSearch.SaveColumnSorting();
            }
        }

        #endregion
        #region ExternalVisiblities
        /// <summary>
        /// Used by CenterPoint to determine if user clicked on the import quote button
        /// </summary>
        public bool ImportQuote
        {
            get {
                // After a TQ open, the TQ control is read once and the flag is cleared, so later
                // reads go back to the quote search control.
                if (!m_bTouchQuote)
                {
                    return ctlQuoteSearch.ImportQuote;
                }
                m_bTouchQuote = false;
                return ctlTQQuoteSearch.ImportQuote;
            }
        }

        public bool NewQuoteSelected
        {
            get
            {
                return ctlQuoteSearch.NewQuoteSelected;
            }
        }

        public bool UseQuoteCache
        {
            get
            {
                return ctlQuoteSearch.UseQuoteCache;
            }
        }

        /// <summary>
        /// Returns the list itself, not a copy, as built by the quote-opened handlers.
        /// </summary>
        public QuoteArchiveBaseList QuoteGuids
        {
            get
            {
                return m_alQuoteGuids;
            }
        }

        public bool AllowMultipleQuoteSelect
        {
            get
            {
                return ctlQuoteSearch.AllowMultipleQuoteSelect;
            }
            set
            {
                ctlQuoteSearch.AllowMultipleQuoteSelect = value;
            }
        }

        public bool AllowMultipleLineSelect
        {
            get
            {
                return ctlLineItemSearch.AllowMultipleLineSelect;
            }
            set
            {
                ctlLineItemSearch.AllowMultipleLineSelect = value;
            }
        }

        public string ProjectName
        {
            get
            {
                return ctlQuoteSearch.ProjectName;
            }
        }

        /// <summary>
        /// Sets the text on the quote and line-item controls only; the TQ control is left
        /// unchanged.
        /// </summary>
        public string AcceptButtonText
        {
            set
            {
                ctlQuoteSearch.AcceptButtonText = value;
                ctlLineItemSearch.AcceptButtonText = value;
            }
        }

        /// <summary>
        /// Applies to all three search controls.
        /// </summary>
        public bool AllowSelectingNoQuote
        {
            set
            {
                ctlQuoteSearch.AllowSelectingNoQuote = value;
                ctlLineItemSearch.AllowSelectingNoQuote = value;
                ctlTQQuoteSearch.AllowSelectingNoQuote = value;
            }
        }

        /// <summary>
        /// The context is forwarded to the quote and line-item controls. The title changes for four
        /// contexts and other values leave it as it is. ProjectScheduler also uses the setters
        /// above to turn off no-quote and multiple selection and to relabel the accept button.
        /// </summary>
        public QuoteSearchContext SearchContext
        {
            set
            {
                ctlQuoteSearch.SearchContext = value;
                ctlLineItemSearch.SearchContext = value;
                if (value == QuoteSearchContext.ServiceOrdering)
                {
                    this.Text = string.Format(GeneralUIResources.Strings.QuoteSearchTitleForServiceOrders, m_oAppObject.AppConfig.ServiceOrderButtonCaption);
                }
                else if (value == QuoteSearchContext.SpecifyReturns)
                {
                    this.Text = GeneralUIResources.Strings.QuoteSearchTitleForReturns;
                }
                else if (value == QuoteSearchContext.SpecifyTemplates)
                {
                    this.Text = string.Format(GeneralUIResources.Strings.QuoteSearchTitleForTemplates, m_oAppObject.AppConfig.SystemNameTemplateSingular);
                }
                else if (value == QuoteSearchContext.ProjectScheduler)
                {
                    this.Text = GeneralUIResources.Strings.QuoteSearchTitleForProjects;
                    AllowSelectingNoQuote = false;
                    AllowMultipleQuoteSelect = false;
                    AcceptButtonText = GeneralUIResources.Strings.AcceptButtonLabel;
                }
            }
        }

        /// <summary>
        /// Entries are only collected here. Load passes the whole list to
        /// ctlQuoteSearch.Initialize, so entries added after the form has loaded are not part of
        /// that call.
        /// </summary>
        public void AddSearchData(BaseAdvancedSearch.FieldNameType type, string data)
        {
            m_alSearchData.Add(new SearchData(type, data));
        }

        /// <summary>
        /// Passed straight to the quote search control; whether a search runs at load is decided
        /// there.
        /// </summary>
        public bool PerformSearchAtLoad
        {
            set
            {
                ctlQuoteSearch.PerformSearchAtLoad = value;
            }
        }

        public string OpportunityID
        {
            get
            {
                return ctlQuoteSearch.OpportunityID;
            }
        }
        #endregion

    }
}
