/*
 * Hosts a tab strip where each open quote gets a tab holding a MasterControl, next to a start
 * page, an optional workflow queue or custom items tab, and placeholder tabs that show download
 * progress until the quote arrives. The caller sets WorkflowHelper, then calls
 * InitializeAndDisplayStartPage, then opens quotes with AddDownloadingQuoteTab and AddQuoteTab.
 * The per-quote public methods look up the MasterControl in m_oMasterControl by quotation ID and
 * forward to it. Tab selection, the context menu and drag and drop are handled here, and most user
 * actions leave through static events with the current quote as sender. A background thread can
 * prepare one MasterControl ahead of time; it shares m_oPreloadedMasterControl,
 * m_bMasterControlPreloadRunning and m_bDisposed with the UI side.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Collections.Generic;
using System.ComponentModel;
using System.Reflection;
using System.IO;
using System.Threading;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Purchasing;
using WeltaRia.Properties;
using ZALDETIA.CommonLibrary;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.Errorhandler;
using ZALDETIA.HelperClasses;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CustomUIFramework;
using ZALDETIA.CustomUIFramework.Regions;
using WeltaRia.CustomUI;
using ZALDETIA.WorkflowProject;

using Binding = System.Windows.Forms.Binding;
using Point = System.Drawing.Point;
using Message = System.Windows.Forms.Message;

namespace WeltaRia
{
    /// <summary>
    /// Keeps m_oCurrentQuote in step with the selected tab. It is set from a tab's MasterControl in
    /// the selection handler, and directly when a downloaded quote takes over its placeholder tab.
    /// It is cleared when that quote's tab is removed, when the workflow queue tab is selected, or
    /// when the first control on the selected tab is none of the handled kinds.
    /// </summary>
    public class QuoteControl : UserControl
    {
        /// <summary>
        /// Static, so one set of handlers serves every QuoteControl instance. It is raised after
        /// selection changes, successful line copies and Close All, with the affected quote as
        /// sender, or null when the selected tab holds no quote. It is raised without a null check,
        /// so a handler must be attached before any of these paths run.
        /// </summary>
        public static event EventHandler Form_UpdateAfterQuoteChange;

        //Events
        public event OnCheckDirtyQuote CheckDirtyQuote;
        /// <summary>
        /// Asked to open a quote whose download has finished, given its ID. A false result makes
        /// the caller cancel the placeholder control, both in DownloadingControlCompleted and in
        /// the selection handler.
        /// </summary>
        public event OnLoadQuote LoadQuote;

        /// <summary>
        /// Raised by the Save menu item, with the current quote as sender and
        /// SaveQuoteEventArgs(false) as arguments; the form performs the actual save.
        /// </summary>
        public static event EventHandler<SaveQuoteEventArgs> Current_SaveQuote;
        /// <summary>
        /// Raised by the Close menu item with the current quote as sender; removing the tab is left
        /// to the handler.
        /// </summary>
        public static event EventHandler Current_CloseQuote;
        /// <summary>
        /// Raised by Close All with the current quote as sender, meaning the quote to keep.
        /// Form_UpdateAfterQuoteChange follows right after it.
        /// </summary>
        public static event EventHandler CloseAllButThis;
        /// <summary>
        /// This event and those below it, up to Current_LeadTimeQuote, are raised by the like-named
        /// context menu items with m_oCurrentQuote as sender. Current_PrintQuote alone passes this
        /// control as sender instead of the quote.
        /// </summary>
        public static event EventHandler Current_CertifyQuote;
        public static event EventHandler Current_ContractQuote;
        public static event EventHandler Current_BookQuote;
        public static event EventHandler Current_OrderQuote;
        public static event EventHandler Current_EngineerQuote;
        public static event EventHandler Current_PrintQuote;
        public static event EventHandler Current_LeadTimeQuote;
        /// <summary>
        /// Re-raised by CustomProcessDoOrder whenever the workflow queue or the custom items
        /// control asks for an engineered order.
        /// </summary>
        public static event SpecialOrder.OnQuoteReadyForOrder EngineerOrderDelegate;

        public static event OnOpenQuote Current_OpenQuote;

        /// <summary>
        /// Forwarded from each MasterControl whose purchase orders tab is enabled: the user is a
        /// manufacturer, EnablePurchaseOrdersTab is on and the user lacks HidePurchaseOrdersTab. It
        /// is raised only when a handler is attached.
        /// </summary>
        public event Action<POLimitedInfo, bool> DisplayPurchaseOrder;
        /// <summary>
        /// Forwarded in the same way and under the same conditions as DisplayPurchaseOrder,
        /// carrying the quote number and the list to fill.
        /// </summary>
        public event Action<string, POLimitedInfoList> LoadPurchaseOrdersForQuote;

        /// <summary>
        /// Answers whether the quote with this ID has unsaved changes. DrawItem calls it for each
        /// quote tab to choose its colour, so a handler must be attached before tabs are painted.
        /// </summary>
        public delegate bool OnCheckDirtyQuote(System.Guid gQuoteID);
        /// <summary>
        /// Returns whether the quote with this ID could be loaded.
        /// </summary>
        public delegate bool OnLoadQuote(System.Guid gQuoteID);
        public delegate void OnOpenQuote(Guid gQuoteID);

        #region Private Quote Control Members

        /// <summary>
        /// Effect chosen in DragEnter: Copy when line item master data is dragged in, Move for
        /// anything else.
        /// </summary>
        private DragDropEffects m_effectCurrentEffect;
        /// <summary>
        /// Point where the left button went down on the tab strip. MouseMove measures drag distance
        /// from it and resets it to Point.Empty after each left-button move.
        /// </summary>
        private System.Drawing.Point m_pointDragStartPosition = System.Drawing.Point.Empty;
        /// <summary>
        /// Supplies the configuration (AppConfig) and the user's security checks. It is set in
        /// InitializeAndDisplayStartPage and read by nearly every handler, so that call must come
        /// before tabs are added or the menu is opened.
        /// </summary>
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Quote of the selected tab, or null; the context menu refuses to open while it is null.
        /// </summary>
        private clsQuotation m_oCurrentQuote;
        /// <summary>
        /// Contacts, quote verification helper and programming points are passed unchanged to every
        /// MasterControl.Initialize call.
        /// </summary>
        private ZALDETIA.Contacts.clsContacts m_oContacts;
        /// <summary>
        /// Also used on its own: it can veto drag-ins, supply a tab caption, adjust the start page
        /// browser, and request a quote redisplay after a copy.
        /// </summary>
        private AProgrammingPoints m_oProgrammingPoints;
        private HelperClasses.QuoteVerificationHelper m_oQVH;
        /// <summary>
        /// These indexes point into imageListQuoteTabIcons, whose images are keyed in the same 0 to
        /// 5 order. DownloadingControlPercentCompleteChange maps progress onto them in steps of 25.
        /// </summary>
        private const int QUOTE_ICON_0_PERCENT = 0;
        private const int QUOTE_ICON_25_PERCENT = 1;
        private const int QUOTE_ICON_50_PERCENT = 2;
        private const int QUOTE_ICON_75_PERCENT = 3;
        private const int QUOTE_ICON_COMPLETE = 4;
        private const int QUOTE_ICON_ERROR = 5;

        #endregion

        #region Components

        /// <summary>
        /// Designer container; disposing it in Dispose also releases the context menu and image
        /// list created with it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Tab strip holding every page. Its DrawItem, selection, deselection, drag and mouse
        /// handlers are wired in InitializeComponent.
        /// </summary>
        private TabControl m_tcQuoteLevel;
        /// <summary>
        /// Start page tab. Its caption is replaced with the localized name in the constructor, and
        /// other code recognises the start tab by comparing page text with that name.
        /// </summary>
        private TabPage tpStart;
        private ContextMenuStrip m_ContextMenuStrip;
        private ToolStripMenuItem tsMenuClose;
        private ToolStripMenuItem tsMenuCloseAll;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripMenuItem tsMenuCopyName;
        private ToolStripMenuItem tsMenuSave;
        private ToolStripMenuItem tsMenuCertify;
        private ToolStripMenuItem tsMenuContract;
        private ToolStripMenuItem tsMenuBooking;
        private ToolStripMenuItem tsMenuOrder;
        private ToolStripMenuItem tsMenuEngineer;
        private ToolStripSeparator toolStripSeparator2;
        private ToolStripMenuItem tsMenuPrint;
        private ToolStripSeparator toolStripSeparator3;
        private ToolStripMenuItem tsLeadTime;
        private ImageList imageListQuoteTabIcons;
        /// <summary>
        /// Shown alone when the menu opens over a tab that is still downloading, already
        /// downloaded, or in old-version adjustment mode.
        /// </summary>
        private ToolStripMenuItem tsMenuCancelDownload;

        #endregion

        #region Public Quote Controls

        /// <summary>
        /// Start page browser, created only when InitializeAndDisplayStartPage gets a non-empty
        /// URL. RemoveQuoteTab reuses it when it rebuilds the start tab.
        /// </summary>
        private ctlParadigmWebView webView;
        /// <summary>
        /// Placed on a rebuilt start tab by RemoveQuoteTab when webView is null.
        /// </summary>
        private AxSHDocVw.AxWebBrowser axWebBrowser1;
        private SHDocVw.WebBrowser_V1 axWebBrowserV1;
        /// <summary>
        /// Created only when the workflow queue is enabled and the user has group permissions;
        /// otherwise null, which RefreshWFQ and the WorkflowHelper setter check for.
        /// </summary>
        private WorkflowQueueControl m_oWorkflowQ;
        /// <summary>
        /// Created only when custom process workflow is on and the user qualifies. The selection
        /// handler refreshes it whenever its tab is chosen.
        /// </summary>
        private CustomItemsControl m_oCustomItemsControl;

        #endregion



        #region Private Members maintained separate from UI


        /// <summary>
        /// Must be set through WorkflowHelper before InitializeAndDisplayStartPage, because the
        /// queue and custom items decision queries it for groups and tasks.
        /// </summary>
        private WorkflowHelper m_oWFHelper;
        /// <summary>
        /// One entry per open quote keyed by QuotationID, including quotes added by AddQuote
        /// without a tab. Many public methods index it directly and therefore need the quote to be
        /// open. Its count, plus the downloads, is compared with QuoteOpenLimit.
        /// </summary>
        private Dictionary<Guid, MasterControl> m_oMasterControl;
        /// <summary>
        /// Placeholder controls for quotes still downloading, keyed by quote ID. An entry is
        /// disposed and removed when the real quote takes over the tab or when the placeholder's
        /// tab closes.
        /// </summary>
        private Dictionary<Guid, DowloadingQuoteInTabControl> m_oQuoteDownloadTabs;
        /// <summary>
        /// Downloads that finished while their tab was not selected. The selection handler loads
        /// such a quote when its tab is chosen and then drops the entry.
        /// </summary>
        private List<DowloadingQuoteInTabControl> m_oCompletedQuoteDownloadControls;
        /// <summary>
        /// Loaded once from the Images folder beside the executing assembly and handed to every
        /// MasterControl.
        /// </summary>
        private LineItemAndLineItemMasterImagesList m_oLineItemAndLineItemMasterImagesList;
        #endregion

        #region Private Tab Strip Statuses

        /// <summary>
        /// These saved menu states reach the context menu only when it opens, in
        /// m_ContextMenuStrip_Popup. Changing one while the menu is showing has no effect until it
        /// opens again.
        /// </summary>
        private bool m_bSaveEnabled;
        private bool m_bEngineeringVisible;
        private bool m_bEngineeringEnabled;
        private bool m_bCertifyVisible;
        private bool m_bCertifyEnabled;
        private bool m_bContractVisible;
        private bool m_bContractEnabled;
        private bool m_bBookingVisible;
        private bool m_bBookingEnabled;
        private bool m_bOrderVisible;
        private bool m_bOrderEnabled;
        private bool m_bPrintEnabled;
        private bool m_bLeadTimeVisible;
        private bool m_bLeadTimeEnabled;

        #endregion

        /// <summary>
        /// Localized start tab caption. Drag and drop, the context menu, AddQuoteTab and
        /// AddDownloadingQuoteTab all find the start tab by comparing page text with it.
        /// </summary>
        private string m_sStartPageTabName;
        /// <summary>
        /// MasterControl prepared by the background thread. AddQuoteTab hands it out at most once,
        /// under m_oMasterControlPreloadLock, and then sets the field back to null.
        /// </summary>
        private MasterControl m_oPreloadedMasterControl;
        /// <summary>
        /// Guards the hand-over of m_oPreloadedMasterControl between the worker thread and the
        /// thread calling AddQuoteTab.
        /// </summary>
        private object m_oMasterControlPreloadLock;
        /// <summary>
        /// Set by the worker while it builds a control and cleared in its finally block;
        /// AddQuoteTab polls it.
        /// </summary>
        private bool m_bMasterControlPreloadRunning = false;
        /// <summary>
        /// Set first thing in Dispose. The worker checks it before building and again under the
        /// lock, so a control built for a disposed host is disposed instead of being published.
        /// </summary>
        private bool m_bDisposed = false;
        /// <summary>
        /// Latest preload thread; Dispose aborts it if it is still alive.
        /// </summary>
        private Thread m_oMasterControlPreloadThread;
        /// <summary>
        /// When its event aggregator has subscribers, it receives a CustomTabChangeEvent with the
        /// selected tab's Name on every selection change.
        /// </summary>
        private IRegionWrapper m_oCustomRegion;
        private TabControl m_oCustomTabControl;

        #region Public Members

        /// <summary>
        /// True while m_tcQuoteLevel_DragDrop is copying lines into another quote, and reset to
        /// false once the copy call returns.
        /// </summary>
        public bool DragAndDrop { get; set; }
        /// <summary>
        /// While true, AddQuoteTab skips the manual selection-handler call it otherwise makes for
        /// the first tab.
        /// </summary>
        public bool QuotePreloadRunning { get; set; }
        /// <summary>
        /// True once configuration has removed the start tab; RemoveQuoteTab sets it back to false
        /// when it rebuilds the start tab.
        /// </summary>
        public bool StartRemoved { get; set; }
        /// <summary>
        /// Set by RemoveQuoteTab: true if it saw another quote tab, false if none remained.
        /// </summary>
        public bool QuoteTabsStillExist { get; set; }

        /// <summary>
        /// Handed to every MasterControl.Initialize call in AddQuoteTab and AddQuote, so it must be
        /// set before any quote is opened.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public MasterControlQoute.DisplayReturnFormCallbackDelegate DisplayReturnFormCallback { get; set; }

        #endregion

        /// <summary>
        /// ctor
        /// </summary>
        public QuoteControl()
        {
            // Required initialization for the Windows Forms user controls
            InitializeComponent();

            // The caption is kept in a field because several handlers later identify the start tab
            // by its text.
            m_sStartPageTabName = WeltaRia.CenterpointResources.Strings.StartPageTabName;
            tpStart.Text = m_sStartPageTabName;

            //Finds the directory where the images are kept
            string imageDir = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "Images\\");
            // One image list is shared by every quote; its folder is the assembly's own directory
            // with Images\ appended.
            m_oLineItemAndLineItemMasterImagesList = new LineItemAndLineItemMasterImagesList(imageDir);

            m_oCurrentQuote = null;
            // The collections start empty, but AddQuoteTab and the menu handlers still need
            // m_oAppObject, which only InitializeAndDisplayStartPage sets.
            m_oMasterControl = new Dictionary<Guid, MasterControl>();
            m_oQuoteDownloadTabs = new Dictionary<Guid, DowloadingQuoteInTabControl>();
            m_oCompletedQuoteDownloadControls = new List<DowloadingQuoteInTabControl>();

            // Default Quote tab strip item statuses
            // (appropriate overrides occur when worksheet is populated with quote)
            m_bSaveEnabled = false;
            m_bEngineeringVisible = false;
            m_bEngineeringEnabled = false;
            m_bCertifyVisible = false;
            m_bCertifyEnabled = false;
            m_bContractVisible = false;
            m_bContractEnabled = false;
            m_bBookingVisible = false;
            m_bBookingEnabled = false;
            m_bOrderVisible = false;
            m_bOrderEnabled = false;
            m_bPrintEnabled = false;
            m_bLeadTimeVisible = false;
            m_bLeadTimeEnabled = false;
            // Print is the one item visible by default; the other items stay hidden until their
            // flags are set.
            PrintVisible = true;

            m_oPreloadedMasterControl = null;
            m_oMasterControlPreloadLock = new object();
            m_bMasterControlPreloadRunning = false;

            this.m_bDisposed = false;

            this.m_oCustomTabControl = new TabControl();
        }

        #region Event Handlers

        /// <summary>
        /// Determines whether to show the workflow queue tab or the custom items tab.
        /// </summary>
        private void DetermineWhetherToDisplayWorkflowQueueAndCustomItemsTabs()
        {
            //DEV NOTE: It must be determined whether to display either the "Custom Items" or the "Workflow Queue" tab since they are mutually exclusive.
            if (this.m_oAppObject.AppConfig.EnableWFQ)
            {
                bool userHasGroupPermissions = false;

                // A WorkflowAdmin user gets the queue outright. Otherwise one workflow group whose
                // SecuritySetting the user passes is enough, and the search stops at the first
                // such group.
                if (this.m_oAppObject.User.ValidateSecurity("WorkflowAdmin"))
                {
                    userHasGroupPermissions = true;
                }
                else
                {
                    List<WorkflowGroup> workflowGroups = this.m_oWFHelper.GetAllWorkflowGroups();
                    foreach (WorkflowGroup workflowGroup in workflowGroups)
                    {
                        if (this.m_oWFHelper.User.ValidateSecurity(workflowGroup.SecuritySetting))
                        {
                            userHasGroupPermissions = true;
                            break;
                        }
                    }
                }

                //Show the queue
                if (userHasGroupPermissions)
                {
                    this.m_oWorkflowQ = new WorkflowQueueControl();

                    this.m_oWorkflowQ.WorkflowHelper = this.m_oWFHelper;
                    m_oWorkflowQ.Initialize(this.m_oAppObject, m_oProgrammingPoints);
                    // Engineer-order requests from the queue are re-raised as the static
                    // EngineerOrderDelegate through CustomProcessDoOrder.
                    this.m_oWorkflowQ.EngineerOrderDelegate += this.CustomProcessDoOrder;
                    (((Control)m_oWorkflowQ)).Dock = DockStyle.Fill;

                    // The caption comes from WFQTabLabel. Drag and drop and the context menu
                    // compare page text with that same label to skip this tab.
                    TabPage tabPage = new TabPage(this.m_oAppObject.AppConfig.WFQTabLabel);

                    Control workflowQueueControl = ((Control)m_oWorkflowQ);
                    tabPage.Controls.Add(workflowQueueControl);

                    this.m_tcQuoteLevel.Controls.Add(tabPage);
                }
            }
            else if (this.m_oAppObject.AppConfig.EnableCustomProcessWF)
            {
                // Custom items need a special-order configuration and a manufacturer user with
                // Engineer security. On top of that, the user must be a WorkflowAdmin or hold at
                // least one custom process task.
                bool userHasTaskPermissions = false;

                // BT-6560: Do we have a special order, and the user security is engineer?
                if (m_oAppObject.AppConfig.SpecialOrder && m_oAppObject.User.Manufacturer && m_oAppObject.User.ValidateSecurity("Engineer"))
                {
                    if (this.m_oAppObject.User.ValidateSecurity("WorkflowAdmin"))
                    {
                        userHasTaskPermissions = true;
                    }
                    else
                    {
                        userHasTaskPermissions = this.m_oWFHelper.GetCustomProcessTasksForUser().Count > 0;
                    }
                }

                //Show the queue
                if (userHasTaskPermissions)
                {
                    this.m_oCustomItemsControl = new CustomItemsControl();
                    m_oCustomItemsControl.Initialize(
                        null,
                        this.m_oWFHelper,
                        null,
                        false,
                        m_oAppObject,
                        m_oProgrammingPoints);
                    this.m_oCustomItemsControl.EngineerOrderDelegate += this.CustomProcessDoOrder;
                    (((Control)m_oCustomItemsControl)).Dock = DockStyle.Fill;

                    // The literal "Custom Items" caption is matched again in
                    // m_ContextMenuStrip_Opening to keep the menu off this tab.
                    TabPage tabPage = new TabPage("Custom Items");

                    Control workflowQueueControl = ((Control)m_oCustomItemsControl);
                    tabPage.Controls.Add(workflowQueueControl);

                    this.m_tcQuoteLevel.Controls.Add(tabPage);
                }
            }
        }

        /// <summary>
        /// Callback handed to CopyLIToQuoteShared.CopyLineItemMasterList. On success it notifies
        /// the form with the quote as sender and repaints the tab strip, so a tab's dirty colour
        /// can change. On failure it does nothing.
        /// </summary>
        private void AfterCopyLIToQuoteLogic(clsQuotation Quote, bool Success)
        {
            if (Success)
            {
                QuoteControl.Form_UpdateAfterQuoteChange(Quote, EventArgs.Empty);
                m_tcQuoteLevel.Invalidate();
            }
        }

        /// <summary>
        /// Builds the full tab caption. With DisplayProjectNameOnQuoteTab, number "Q-12", project
        /// "Tower" and name "Lobby" give "Q-12 - Tower - Lobby", or "Tower - Lobby" when there is
        /// no number. With only DisplayQuoteNumberOnQuoteTab the result is "Q-12 - Lobby";
        /// otherwise it is just "Lobby".
        /// </summary>
        private string CreateTabName(clsQuotation quote)
        {
            string tabName = string.Empty;
            if (m_oAppObject.AppConfig.DisplayProjectNameOnQuoteTab)
            {
                if (quote.QuoteNumber != null && quote.QuoteNumber != "")
                {
                    tabName = quote.QuoteNumber + " - " + quote.ProjectName + " - " + quote.QuotationName;
                }
                else
                {
                    tabName = quote.ProjectName + " - " + quote.QuotationName;
                }
            }
            else if (quote.QuoteNumber != null && m_oAppObject.AppConfig.DisplayQuoteNumberOnQuoteTab && quote.QuoteNumber != "")
            {
                tabName = quote.QuoteNumber + " - " + quote.QuotationName;
            }
            else
            {
                tabName = quote.QuotationName;
            }

            // Consulted only when QuoteTabPrefix is configured. A non-empty programming point
            // result replaces the whole caption rather than being put in front of it; an empty
            // result keeps the caption built above.
            if (!String.IsNullOrEmpty(m_oAppObject.AppConfig.QuoteTabPrefix))
            {
                string tabPrefix = m_oProgrammingPoints.SetQuotationNameByPrefix(quote, m_oAppObject.AppConfig);
                if (!String.IsNullOrEmpty(tabPrefix))
                {
                    tabName = tabPrefix;
                }
            }

            return tabName;
        }

        /// <summary>
        /// Returns the full caption and fills trimmedString with a copy cut to the room each tab
        /// gets. The budget is Right / ((TabCount + 1) * 6), capped at MaxQuoteTabNameLength.
        /// Example: Right 1200 with 3 tabs gives 1200 / 24 = 50; with a cap of 30, a 40-character
        /// name becomes its first 30 characters plus "...". A budget of 0 leaves just "...".
        /// </summary>
        private string CreateTabName(clsQuotation quote, out string trimmedString)
        {
            string tabName = this.CreateTabName(quote);
            int tabNameLength = this.Right / ((this.m_tcQuoteLevel.TabCount + 1) * 6);
            int maxTabLength = -1;
            if (tabNameLength > this.m_oAppObject.AppConfig.MaxQuoteTabNameLength)
            {
                maxTabLength = this.m_oAppObject.AppConfig.MaxQuoteTabNameLength;
            }
            else
            {
                maxTabLength = tabNameLength;
            }
            if (tabName.Length > maxTabLength)
            {
                // Remove keeps the first maxTabLength characters and Insert appends "..." at that
                // position, so the trimmed text is maxTabLength + 3 characters long.
                trimmedString = tabName.Remove(maxTabLength).Insert(maxTabLength, "...");
            }
            else
            {
                trimmedString = tabName;
            }

            return tabName;
        }

        private void axDocumentV1_BeforeNavigate(string URL, int Flags, string TargetFrameName, ref object PostData, string Headers, ref bool Processed)
        {
            // cancel navigation to new pages (prevents user from clicking links in the IE window)
            Processed = false;
        }

        /// <summary>
        /// Finds the tab header under the mouse by converting Cursor.Position to tab strip
        /// coordinates and testing each header rectangle; returns null over empty space. Because it
        /// reads the live cursor, drag and menu handlers can use it whatever coordinates their
        /// arguments carry.
        /// </summary>
        private TabPage HoverTab()
        {
            System.Drawing.Point screen = Cursor.Position;
            System.Drawing.Point client = m_tcQuoteLevel.PointToClient(screen);
            for (int i = 0; i <= m_tcQuoteLevel.TabCount - 1; i++)
            {
                if (m_tcQuoteLevel.GetTabRect(i).Contains(client))
                {
                    return m_tcQuoteLevel.TabPages[i];
                }
            }
            return null;
        }

        /// <summary>
        /// Exchanges two pages by writing each into the other's index. Both must already be in
        /// m_tcQuoteLevel, since IndexOf returns -1 for a missing page.
        /// </summary>
        private void SwapTabPages(TabPage tp1, TabPage tp2)
        {
            int index1 = m_tcQuoteLevel.TabPages.IndexOf(tp1);
            int index2 = m_tcQuoteLevel.TabPages.IndexOf(tp2);
            m_tcQuoteLevel.TabPages[index1] = tp2;
            m_tcQuoteLevel.TabPages[index2] = tp1;
        }

        /// <summary>
        /// Updates m_oCurrentQuote and notifies the form when the selection changes. Only the first
        /// control on the selected page is examined, because every branch of the loop returns or
        /// breaks. A page with no controls changes nothing.
        /// </summary>
        private void m_tcQuoteLevel_SelectedIndexChanged(object sender, EventArgs e)
        {
            // bail early if method is being fired before tab strip has loaded
            if (m_tcQuoteLevel.SelectedTab == null) { return; }

            //If the custom region has been initialized
            if (m_oCustomRegion != null && m_oCustomRegion.RegionEventAggregator != null &&
                m_oCustomRegion.RegionEventAggregator.GetEvent<CustomTabChangeEvent>().HasSubscribers)
            {
                // The tab's Name, not its caption, is what gets published to the custom region.
                CustomTabChangeEventParameters CustomTabChangeEventParameters = new CustomTabChangeEventParameters
                {
                    TabName = this.m_tcQuoteLevel.SelectedTab.Name
                };

                this.m_oCustomRegion.RegionEventAggregator.GetEvent<CustomTabChangeEvent>().Publish(CustomTabChangeEventParameters);
            }

            foreach (Control oControl in m_tcQuoteLevel.SelectedTab.Controls)
            {
                if (oControl is MasterControl)
                {
                    MasterControl oMasterControl = (MasterControl)oControl;
                    // m_oCurrentQuote is set before Form_UpdateAfterQuoteChange, so handlers that
                    // ask this control for its current quote already see the new one.
                    m_oCurrentQuote = oMasterControl.Quote;
                    oMasterControl.ReSetQuote(false);
                    QuoteControl.Form_UpdateAfterQuoteChange(oMasterControl.Quote, EventArgs.Empty);
                    return;
                }
                else if (oControl is WorkflowQueueControl)
                {
                    m_oCurrentQuote = null;
                    m_oWorkflowQ.RefreshQueue();
                    QuoteControl.Form_UpdateAfterQuoteChange(null, EventArgs.Empty);
                    return;
                }
                else if (oControl is DowloadingQuoteInTabControl)
                {
                    // Only downloads that finished while another tab was selected are loaded here.
                    // A download still in progress just notifies the form with null.
                    if (this.m_oCompletedQuoteDownloadControls.Contains(oControl as DowloadingQuoteInTabControl))
                    {
                        bool loaded = this.LoadQuote((oControl as DowloadingQuoteInTabControl).QuoteID);

                        //Delete if it was loaded or removed. There is a potential that the quote has been removed before selecting the tab and loadQuite returns false.
                        this.m_oCompletedQuoteDownloadControls.Remove(oControl as DowloadingQuoteInTabControl);

                        // A false result from LoadQuote cancels the placeholder download control.
                        if (!loaded)
                        {
                            (oControl as DowloadingQuoteInTabControl).IssueCancel();
                        }
                    }
                    QuoteControl.Form_UpdateAfterQuoteChange(null, EventArgs.Empty);
                    return;
                }
                else if (oControl is CustomItemsControl)
                {
                    // Unlike the workflow queue branch, this branch leaves m_oCurrentQuote as it
                    // was.
                    this.m_oCustomItemsControl.RefreshQueue();
                    QuoteControl.Form_UpdateAfterQuoteChange(null, EventArgs.Empty);
                    return;
                }

                this.m_oCurrentQuote = null;
                QuoteControl.Form_UpdateAfterQuoteChange(null, EventArgs.Empty);
                break;
            }
        }

        /// <summary>
        /// Paints one tab header. The look is chosen in this order: selected first, then a quote
        /// with unsaved changes (asked through CheckDirtyQuote), then the default gradient. In each
        /// case the rectangle is enlarged by 2 pixels per side before it is filled.
        /// </summary>
        private void m_tcQuoteLevel_DrawItem(object sender, DrawItemEventArgs e)
        {
            // Indexes past the last tab draw nothing.
            if (m_tcQuoteLevel.TabCount <= e.Index)
            {
                return;
            }

            TabPage currentTabPage = m_tcQuoteLevel.TabPages[e.Index];
            System.Drawing.Rectangle currentTabRectangle = m_tcQuoteLevel.GetTabRect(e.Index);
            SolidBrush textbrush = new SolidBrush(Color.Black);
            LinearGradientBrush linearGradientBrush;
            StringFormat stringFormat = new StringFormat();
            stringFormat.Alignment = StringAlignment.Center;
            stringFormat.LineAlignment = StringAlignment.Center;

            bool isThereDirtyData = false;
            // The loop stops at the first control that is not a MasterControl, so only a page
            // whose first control is a MasterControl can show as dirty.
            foreach (Control control in currentTabPage.Controls)
            {
                if (control is MasterControl)
                {
                    MasterControl currentMasterControl = (MasterControl)control;
                    if (this.CheckDirtyQuote(currentMasterControl.Quote.QuotationID))
                    {
                        isThereDirtyData = true;
                        break;
                    }
                }
                else
                {
                    break;
                }
            }

            if (Convert.ToBoolean(e.State & DrawItemState.Selected))
            {
                //gradient fill
                linearGradientBrush = new LinearGradientBrush(
                    currentTabRectangle,
                    Color.White,
                    Color.FromArgb(190, 233, 247),
                    LinearGradientMode.Vertical);
                textbrush.Color = Color.Black;
                currentTabRectangle.Inflate(2, 2);
            }
            else if(isThereDirtyData)
            {
                linearGradientBrush = new LinearGradientBrush(
                    currentTabRectangle,
                    Color.White,
                    Color.FromArgb(255, 214, 150),
                    LinearGradientMode.Vertical);
                textbrush.Color = Color.Black;
                currentTabRectangle.Inflate(2, 2);
            }
            else
            {
                linearGradientBrush = new LinearGradientBrush(
                    currentTabRectangle,
                    Color.FromArgb(242, 242, 242),
                    Color.FromArgb(209, 209, 209),
                    LinearGradientMode.Vertical);
                currentTabRectangle.Inflate(2, 2);
            }

            // For tabs on the left or right edge, the graphics are moved to the header's centre
            // and rotated 90 or 270 degrees. The rectangle is then rebuilt around the origin with
            // width and height swapped. Example: an enlarged header 24 wide and 104 tall becomes
            // the rectangle (-52, -12, 104, 24).
            if (m_tcQuoteLevel.Alignment == TabAlignment.Left || m_tcQuoteLevel.Alignment == TabAlignment.Right)
            {
                float angle = 90;
                if (m_tcQuoteLevel.Alignment == TabAlignment.Left)
                    angle = 270;

                PointF p = new PointF(currentTabRectangle.Left + (currentTabRectangle.Width / 2), currentTabRectangle.Top + (currentTabRectangle.Height / 2));
                e.Graphics.TranslateTransform(p.X, p.Y);
                e.Graphics.RotateTransform(angle);
                currentTabRectangle = new System.Drawing.Rectangle(-(currentTabRectangle.Height / 2), -(currentTabRectangle.Width / 2), currentTabRectangle.Height, currentTabRectangle.Width);
            }

            e.Graphics.FillRectangle(linearGradientBrush, currentTabRectangle);

            //Determines the position of the text giving accommodation for the image at the end
            System.Drawing.Rectangle textRectangle = currentTabRectangle;

            // When the page has an icon, as download tabs do, it is drawn 5 pixels in from the
            // left and centred vertically, and the text starts after the icon's width. ImageIndex
            // -1, which AddQuoteTab sets once a download is done, means no icon.
            if (currentTabPage.ImageIndex > -1)
            {
                Image oTabImage = m_tcQuoteLevel.ImageList.Images[currentTabPage.ImageIndex];
                float iYLocationForImage = (currentTabRectangle.Bottom - (currentTabRectangle.Height / 2)) - (oTabImage.Height / 2);
                e.Graphics.DrawImage(
                    m_tcQuoteLevel.ImageList.Images[currentTabPage.ImageIndex],
                    currentTabRectangle.X + 5,
                    iYLocationForImage);
                textRectangle = new System.Drawing.Rectangle(
                currentTabRectangle.X + oTabImage.Width,
                    currentTabRectangle.Y,
                    currentTabRectangle.Width - oTabImage.Width,
                    currentTabRectangle.Height);
            }

            //Draws the text
            e.Graphics.DrawString(
                currentTabPage.Text,
                e.Font,
                textbrush,
                textRectangle,
                stringFormat);

            // Undoes the rotation so the next header is drawn without it.
            e.Graphics.ResetTransform();

            linearGradientBrush.Dispose();
            textbrush.Dispose();
        }

        /// <summary>
        /// Records the press point for the left button only; MouseMove measures from it.
        /// </summary>
        private void m_tcQuoteLevel_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                m_pointDragStartPosition = new System.Drawing.Point(e.X, e.Y);
            }
        }

        /// <summary>
        /// Starts dragging the hovered tab once the pointer leaves a box of
        /// SystemInformation.DragSize around the press point. The start point is reset to
        /// Point.Empty after every left-button move, so from the second move on the box surrounds
        /// the tab strip's origin.
        /// </summary>
        private void m_tcQuoteLevel_MouseMove(object sender, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Left)
            {
                return;
            }
            //If the mouse moves outside the rectangle, start the drag.
            System.Drawing.Rectangle dragBoxFromMouseDown = new System.Drawing.Rectangle(
                m_pointDragStartPosition,
                Size.Empty);
            dragBoxFromMouseDown.Inflate(SystemInformation.DragSize);

            TabPage tab1 = HoverTab();
            if (tab1 != null)
            {
                if (!dragBoxFromMouseDown.Contains(e.X, e.Y))
                {
                    // The TabPage itself is the drag data; DragOver recognises it by that type.
                    m_tcQuoteLevel.DoDragDrop(tab1, DragDropEffects.All);
                }
            }
            //Reset the start point to empty
            m_pointDragStartPosition = System.Drawing.Point.Empty;
        }

        /// <summary>
        /// Picks the effect on entry: Copy when the data holds a clsLineItemMaster, Move for
        /// anything else, including a dragged tab.
        /// </summary>
        private void m_tcQuoteLevel_DragEnter(object sender, DragEventArgs e)
        {
            // Instance built only to read its runtime type for the GetDataPresent check.
            clsLineItemMaster linemaster = new clsLineItemMaster(0);
            Type linemastertype = linemaster.GetType();

            // linemaster mast be queried for type like this
            // we cannot pass linemaster only.  passing linemaster  will
            // pass the queried type only and not the underlying type
            

            if (e.Data.GetDataPresent(linemastertype))
            {
                m_effectCurrentEffect = DragDropEffects.Copy;
            }
            else
            {
                m_effectCurrentEffect = DragDropEffects.Move;
            }

            e.Effect = m_effectCurrentEffect;
        }

        /// <summary>
        /// While a tab is dragged over another header, swaps the two and keeps the dragged tab
        /// selected. The target header is shrunk by 3 pixels per side first, so the swap happens
        /// only once the pointer is inside that smaller area. Over empty space the effect is None.
        /// </summary>
        private void m_tcQuoteLevel_DragOver(object sender, DragEventArgs e)
        {
            TabPage tab1 = HoverTab();
            if (tab1 == null)
            {
                e.Effect = DragDropEffects.None;
                return;
            }
            if (e.Data.GetDataPresent(typeof(TabPage)))
            {
                e.Effect = DragDropEffects.Move;
                TabPage tab2 = (TabPage)e.Data.GetData(typeof(TabPage));
                // Hovering the dragged tab over its own header changes nothing.
                if (tab1 == tab2)
                {
                    return;
                }

                System.Drawing.Rectangle r = m_tcQuoteLevel.GetTabRect(m_tcQuoteLevel.TabPages.IndexOf(tab1));
                r.Inflate(-3, -3);

                System.Drawing.Point point = m_tcQuoteLevel.PointToClient(new System.Drawing.Point(e.X, e.Y));
                if (r.Contains(point))
                {
                    SwapTabPages(tab2, tab1);
                    m_tcQuoteLevel.SelectedTab = tab2;
                }
            }
        }

        /// <summary>
        /// Copies dragged line item masters from the current quote into the quote on the tab under
        /// the pointer. It ignores other data, the start and workflow tabs, an empty selection, a
        /// BeforeDragIn veto and any contract adjusted line, and it refuses to copy onto the same
        /// quote. The enhanced path clones each line and copies only after FormEnhancedCopy returns
        /// OK; the plain path copies the lines as found.
        /// </summary>
        private void m_tcQuoteLevel_DragDrop(object sender, DragEventArgs e)
        {
            LineItemMasterDragAndDrop lineitemmasterdraganddrop = new LineItemMasterDragAndDrop();
            Type lineitemmasterdraganddroptype = lineitemmasterdraganddrop.GetType();
            TabPage tab1 = HoverTab();
            MarkupTypes oMarkupType = MarkupTypes.DEFAULT;

            if (!e.Data.GetDataPresent(lineitemmasterdraganddroptype))
            {
                return;
            }

            if ((tab1 == null) || (tab1.Text == m_oAppObject.AppConfig.WFQTabLabel) || (tab1.Text == m_sStartPageTabName))
                return;

            lineitemmasterdraganddrop = (LineItemMasterDragAndDrop)e.Data.GetData(lineitemmasterdraganddroptype);
            oMarkupType = lineitemmasterdraganddrop.MarkupType;

            // Gets the list of line item masters
            clsQuotation destinationQuote;
            // The lines are looked up in m_oCurrentQuote only. destinationQuote is filled by this
            // lookup and compared with the target tab's quote below.
            List<clsLineItemMaster> oLIMList = ProjectControlTreeShared.GetLineItemMasters(new List<clsQuotation>() { this.m_oCurrentQuote }, lineitemmasterdraganddrop.LineItemMasterIDs, out destinationQuote);
            if (oLIMList.Count == 0)
                return;

            WeltaRia.ProgrammingPoints.BeforeDragInInfo oBeforeDragedInInfo = new WeltaRia.ProgrammingPoints.BeforeDragInInfo(oLIMList, m_oAppObject);
            if (!this.m_oProgrammingPoints.BeforeDragIn(oBeforeDragedInInfo))
                return;

            if (ProjectControlTreeShared.ContractAdjustedLineInList(oLIMList))
            {
                // BT-3370 :  We should not allow dragging contract adjusted line items to the new quote
                ZALDETIABox.Show(CenterpointResources.Strings.YouCanNotDragAndDropAContractAdjustedLineItem, CenterpointResources.Strings.Error);
                return;
            }

            foreach (Control oControl in tab1.Controls)
            {
                if (oControl is MasterControl)
                {
                    MasterControl oMasterControl = (MasterControl)oControl;
                    if (oMasterControl.Quote != null)
                    {
                        // AcquireDirtyData runs on the target before the same-quote check and
                        // before any copy.
                        oMasterControl.AcquireDirtyData();
                        if (oMasterControl.Quote.QuotationID == destinationQuote.QuotationID)
                        {
                            ZALDETIABox.Show(
                                CenterpointResources.Strings.YouCannotDragAndDropALineItemOntoTheSameQuote,
                                CenterpointResources.Strings.LineItemCopy);
                        }
                        else
                        {
                            this.DragAndDrop = true;
                            // The enhanced copy needs both the configuration switch and the
                            // absence of the DisableEnhancedDragAndDrop right.
                            if (this.m_oAppObject.AppConfig.UseEnhancedDragAndDropCopy && !this.m_oAppObject.User.ValidateSecurity("DisableEnhancedDragAndDrop"))
                            {
                                List<clsLineItemMaster> realClonesLIM = new List<clsLineItemMaster>();

                                // BT-3624: The original drag and drop code does not clone the line items, while Enhanced Copy does. Given this, we must explicitly clone the assemblies (for the original drag and drop code).
                                // They do not need to be cloned for SmartClone as this is still done in LineItemMasterList.CopyListToQuote()
                                foreach (clsLineItemMaster oOriginalLIM in oLIMList)
                                {
                                    // Each line's unit configuration is loaded before it is
                                    // cloned, and the clone keeps the original's Number.
                                    oOriginalLIM.EnsureUnitConfigurationLoaded(true, true);
                                    realClonesLIM.Add(oOriginalLIM.SmartClone(oOriginalLIM.Number, false, false, false));
                                }

                                FormEnhancedCopy formEnhancedCopy = new FormEnhancedCopy(
                                    this.m_oAppObject.AppConfig.ApplicationIconActual,
                                    this.m_oAppObject,
                                    realClonesLIM,
                                    destinationQuote,
                                    oMasterControl.Quote,
                                    m_oProgrammingPoints);

                                if (formEnhancedCopy.ShowDialog(this) == DialogResult.OK)
                                {
                                    CopyLIToQuoteShared.CopyLineItemMasterList(realClonesLIM, oMasterControl.Quote.QuotationID, oMasterControl.Quote.QuoteNumber, oMasterControl.Quote, oMarkupType, destinationQuote, m_oAppObject, null, null, m_oProgrammingPoints, this, AfterCopyLIToQuoteLogic, true);
                                }
                            }
                            else
                            {
                                CopyLIToQuoteShared.CopyLineItemMasterList(oLIMList, oMasterControl.Quote.QuotationID, oMasterControl.Quote.QuoteNumber, oMasterControl.Quote, oMarkupType, destinationQuote, m_oAppObject, null, null, m_oProgrammingPoints, this, AfterCopyLIToQuoteLogic, false);
                            }

                            this.DragAndDrop = false;
                        }

                        // A programming point can request a redisplay by setting RefreshQuote. The
                        // flag is cleared before DisplayQuote runs, so the redisplay happens once
                        // per request.
                        if( this.m_oProgrammingPoints != null && this.m_oProgrammingPoints.RefreshQuote )
                        {
                            this.m_oProgrammingPoints.RefreshQuote = false;
                            oMasterControl.DisplayQuote(null);
                        }
                        // Only the first MasterControl with a quote on the tab is used.
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Returns the neighbouring tab, wrapping around: forward from the last tab gives the
        /// first, and backward from the first gives the last. With three tabs and index 2 selected,
        /// forward gives index 0.
        /// </summary>
        private TabPage GetNextTab(bool bForward)
        {
            if (bForward)
            {
                if (m_tcQuoteLevel.SelectedIndex == m_tcQuoteLevel.TabCount - 1)
                    return m_tcQuoteLevel.TabPages[0];

                return m_tcQuoteLevel.TabPages[m_tcQuoteLevel.SelectedIndex + 1];
            }
            else
            {
                if (m_tcQuoteLevel.SelectedIndex == 0)
                    return m_tcQuoteLevel.TabPages[m_tcQuoteLevel.TabCount - 1];

                return m_tcQuoteLevel.TabPages[m_tcQuoteLevel.SelectedIndex - 1];
            }
        }

        /// <summary>
        /// Searches every quote tab in order for a line item master with this ID and returns the
        /// first match, or null.
        /// </summary>
        private clsLineItemMaster FindLineItemMaster(Guid lineItemMasterID)
        {
            foreach (TabPage tp in m_tcQuoteLevel.TabPages)
            {
                foreach (Control cont in tp.Controls)
                {
                    if (cont is MasterControl)
                    {
                        MasterControl oMaster = (MasterControl)cont;
                        if (oMaster.Quote != null)
                        {
                            clsLineItemMaster oLIM = oMaster.Quote.GetLineItemMaster(lineItemMasterID);
                            if (oLIM != null)
                            {
                                return oLIM;
                            }
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Runs once the menu has opened. It first selects the tab under the pointer, which fires
        /// the selection handler and updates m_oCurrentQuote. For a tab that is downloading,
        /// downloaded or in old-version adjustment mode, only Cancel Download is shown. Otherwise
        /// captions come from configuration, with "Engineering" and "Certify" as fallbacks, and
        /// visibility and enabled states come from the saved flags.
        /// </summary>
        private void m_ContextMenuStrip_Popup(object sender, EventArgs e)
        {
            TabPage oTab = this.HoverTab();
            this.m_tcQuoteLevel.SelectedTab = oTab;

            if (oTab is QuoteTabPage)
            {
                QuoteTabPage oQuoteTab = (QuoteTabPage)oTab;
                if (oQuoteTab.Mode == QuoteTabPageModes.InDownload || oQuoteTab.Mode == QuoteTabPageModes.Downloaded || oQuoteTab.Mode == QuoteTabPageModes.OldVersionAdjustment)
                {
                    foreach (ToolStripItem control in m_ContextMenuStrip.Items)
                    {
                        control.Visible = false;
                        control.Enabled = false;
                    }
                    tsMenuCancelDownload.Visible = true;
                    tsMenuCancelDownload.Enabled = true;
                    return;
                }
            }

            tsMenuSave.Enabled = m_bSaveEnabled;
            if (m_oAppObject.AppConfig.EngineeringButtonCaption != null && m_oAppObject.AppConfig.EngineeringButtonCaption.Length > 0)
            {
                tsMenuEngineer.Text = m_oAppObject.AppConfig.EngineeringButtonCaption;
            }
            else
            {
                tsMenuEngineer.Text = "Engineering";
            }

            if (m_oAppObject.AppConfig.CertifyName != null && m_oAppObject.AppConfig.CertifyName.Length > 0)
            {
                tsMenuCertify.Text = m_oAppObject.AppConfig.CertifyName;
            }
            else
            {
                tsMenuCertify.Text = "Certify";
            }

            tsMenuContract.Text = m_oAppObject.AppConfig.ContractingButtonName;
            tsMenuBooking.Text = m_oAppObject.AppConfig.BookingButtonName;
            tsMenuOrder.Text = m_oAppObject.AppConfig.OrderButtonCaption;
            tsMenuEngineer.Visible = m_bEngineeringVisible;
            tsMenuEngineer.Enabled = m_bEngineeringEnabled;
            tsMenuCertify.Visible = m_bCertifyVisible;
            tsMenuCertify.Enabled = m_bCertifyEnabled;
            tsMenuContract.Visible = m_bContractVisible;
            tsMenuContract.Enabled = m_bContractEnabled;
            tsMenuBooking.Visible = m_bBookingVisible;
            tsMenuBooking.Enabled = m_bBookingEnabled;
            tsMenuOrder.Visible = m_bOrderVisible;
            tsMenuOrder.Enabled = m_bOrderEnabled;
            tsMenuPrint.Enabled = m_bPrintEnabled;
            tsMenuPrint.Visible = PrintVisible;
            toolStripSeparator2.Visible = PrintVisible;
            tsLeadTime.Visible = m_bLeadTimeVisible;
            tsLeadTime.Enabled = m_bLeadTimeEnabled;

            this.tsMenuCancelDownload.Visible = false;
            this.tsMenuCancelDownload.Enabled = false;
        }

        /// <summary>
        /// Decides whether the menu may open. It is refused without a current quote, over empty
        /// space, over the start, workflow queue or custom items tab (matched by caption text), and
        /// when DuplicateMasterNumberValidation fails. Each check runs only if the earlier ones let
        /// the menu through.
        /// </summary>
        private void m_ContextMenuStrip_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            TabPage oTab = this.HoverTab();

            if (m_oCurrentQuote == null)
            {
                e.Cancel = true;
            }
            if (!e.Cancel)
            {
                if ((oTab == null) || (oTab.Text == m_sStartPageTabName) || (oTab.Text == m_oAppObject.AppConfig.WFQTabLabel) || (oTab.Text == "Custom Items"))
                {
                    e.Cancel = true;
                }
            }

            if (!e.Cancel)
            {
                //BT-2142
                if (!this.DuplicateMasterNumberValidation(m_oCurrentQuote.QuotationID))
                {
                    e.Cancel = true;
                }
            }
        }

        private void tsMenuSave_Click(object sender, System.EventArgs e)
        {
            QuoteControl.Current_SaveQuote(m_oCurrentQuote, new SaveQuoteEventArgs(false));
        }

        private void tsMenuClose_Click(object sender, System.EventArgs e)
        {
            QuoteControl.Current_CloseQuote(m_oCurrentQuote, EventArgs.Empty);
        }

        /// <summary>
        /// The close-all request goes out first, and the form update follows with the same quote.
        /// </summary>
        private void tsMenuCloseAll_Click(object sender, System.EventArgs e)
        {
            QuoteControl.CloseAllButThis(m_oCurrentQuote, EventArgs.Empty);
            QuoteControl.Form_UpdateAfterQuoteChange(m_oCurrentQuote, EventArgs.Empty);
        }

        /// <summary>
        /// Copies the full, untrimmed caption to the clipboard; with no current quote, nothing
        /// happens.
        /// </summary>
        private void tsMenuCopyName_Click(object sender, System.EventArgs e)
        {
            if (m_oCurrentQuote == null)
                return;

            Clipboard.SetText(CreateTabName(m_oCurrentQuote));
        }

        /// <summary>
        /// Cancels the download shown on the selected tab. If its first control is not a download
        /// control, the as cast yields null and the resulting exception is swallowed, so the click
        /// does nothing.
        /// </summary>
        private void tsMenuCancelDownload_Click(object sender, EventArgs e)
        {
            try
            {
                (this.m_tcQuoteLevel.SelectedTab.Controls[0] as DowloadingQuoteInTabControl).IssueCancel();
            }
            catch
            {
            }
        }

        private void tsMenuCertify_Click(object sender, System.EventArgs e)
        {
            QuoteControl.Current_CertifyQuote(m_oCurrentQuote, EventArgs.Empty);
        }

        private void tsMenuContract_Click(object sender, System.EventArgs e)
        {
            QuoteControl.Current_ContractQuote(m_oCurrentQuote, EventArgs.Empty);
        }

        private void tsMenuBooking_Click(object sender, System.EventArgs e)
        {
            QuoteControl.Current_BookQuote(m_oCurrentQuote, EventArgs.Empty);
        }

        private void tsMenuOrder_Click(object sender, System.EventArgs e)
        {
            QuoteControl.Current_OrderQuote(m_oCurrentQuote, EventArgs.Empty);
        }

        private void tsMenuEngineer_Click(object sender, System.EventArgs e)
        {
            QuoteControl.Current_EngineerQuote(m_oCurrentQuote, EventArgs.Empty);
        }

        /// <summary>
        /// Print passes this control as sender, unlike the other menu items, which pass the quote.
        /// </summary>
        private void tsMenuPrint_Click(object sender, System.EventArgs e)
        {
            QuoteControl.Current_PrintQuote(this, EventArgs.Empty);
        }

        private void tsLeadTime_Click(object sender, System.EventArgs e)
        {
            QuoteControl.Current_LeadTimeQuote(m_oCurrentQuote, EventArgs.Empty);
        }

        /// <summary>
        /// Recomputes the trimmed caption of every quote tab and puts the full name in its tooltip.
        /// The width budget depends on TabCount, so this runs after tabs are added or removed.
        /// Download placeholders keep their own text because they hold no MasterControl.
        /// </summary>
        private void UpdateTabLength()
        {
            foreach (TabPage tab in m_tcQuoteLevel.TabPages)
            {
                foreach (Control control in tab.Controls)
                {
                    if (control is MasterControl)
                    {
                        MasterControl master = (MasterControl)control;
                        string quoteName;
                        tab.ToolTipText = this.CreateTabName(master.Quote, out quoteName);
                        tab.Text = quoteName;
                    }
                }
            }
        }

        /// <summary>
        /// Forwards an engineer-order request from the workflow queue or custom items control to
        /// the static EngineerOrderDelegate, which must have a handler.
        /// </summary>
        private void CustomProcessDoOrder(Guid gQuoteID)
        {
            QuoteControl.EngineerOrderDelegate(gQuoteID);
        }

        #endregion

        /// <summary>
        /// This sets up the "Ctrl + Tab" and the "Ctrl + Shift + Tab" hot keys to move through the tabs in the Quote control.
        /// </summary>
        /// <param name="msg"></param>
        /// <param name="keyData"></param>
        /// <returns></returns>
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            if (keyData == (Keys.Tab | Keys.Control) || keyData == (Keys.Tab | Keys.Shift | Keys.Control))
            {
                // No Shift means forward. Returning true marks the key as handled, so base
                // processing does not also act on Ctrl+Tab.
                TabPage oTabPage = GetNextTab((keyData & Keys.Shift) == 0);
                if (oTabPage != null)
                {
                    this.m_tcQuoteLevel.SelectedTab = oTabPage;
                }
                return true;
            }

            return base.ProcessCmdKey(ref msg, keyData);
        }

        /// <summary>
        /// Callback given to every MasterControl constructor. It picks the dialog title and request
        /// text for certify or cash deposit validation; other types leave both empty. It then shows
        /// the quote's header errors and sets bIgnoreError to true only when the user answers Yes.
        /// The quote must be in m_oMasterControl for QuoteHeaderErrors to work.
        /// </summary>
        private void DisplayValidationErrors(clsQuotation oQuote, baseMainControl.ValidationType eValidationType, ref bool bIgnoreError)
        {
            string sTitle = "";
            string sRequestType = "";

            switch (eValidationType)
            {
                case baseMainControl.ValidationType.Certify:
                    sTitle = CenterpointResources.Strings.CertificationValidation;
                    sRequestType = CenterpointResources.Strings.SubmitQuote;
                    break;
                case baseMainControl.ValidationType.CashDeposits:
                    sTitle = CenterpointResources.Strings.CashDepositValidation;
                    sRequestType = CenterpointResources.Strings.CashDeposit;
                    break;
                default:
                    break;
            }

            WeltaRia.ClientApplication.HeaderErrors frmHeaderError = new WeltaRia.ClientApplication.HeaderErrors(this.QuoteHeaderErrors(oQuote.QuotationID), this.ParentForm.Icon, sTitle, sRequestType, this.m_oAppObject);
            if (frmHeaderError.ShowDialog(this) != DialogResult.Yes)
            {
                bIgnoreError = false;
            }
            else
            {
                bIgnoreError = true;
            }
        }

        #region Public Accessors

        /// <summary>
        /// The setter only selects the quote's tab; m_oCurrentQuote itself changes through the
        /// selection handler that the selection triggers.
        /// </summary>
        [Browsable(false)] 
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public clsQuotation CurrentQuote
        {
            get
            {
                return m_oCurrentQuote;
            }
            set
            {
                int quotePosition = -1;
                if (value != null)
                {
                    quotePosition = this.GetQuoteTabPosition(value.QuotationID);
                }

                // Any open position, including index 0, is selected. -1 means the quote is not
                // open or no quote was given.
                if (quotePosition >= 0)
                {
                    m_tcQuoteLevel.SelectedIndex = quotePosition;
                }
            }
        }

        /// <summary>
        /// Passes new project data to the current quote's MasterControl when it is open.
        /// m_oCurrentQuote must not be null.
        /// </summary>
        public void ChangeProject(ProjectData projectData)
        {
            if(this.m_oMasterControl.ContainsKey(m_oCurrentQuote.QuotationID))
            {
                this.m_oMasterControl[CurrentQuote.QuotationID].ChangeProject(projectData);
            }
        }

        /// <summary>
        /// Returns true for a quote that is not open, so only an open quote can fail this check.
        /// </summary>
        public bool ValidateAllRequiredProjectDataAnswered(Guid quoteID)
        {
            bool allRequiredProjectDataAnswered = true;
            if (this.m_oMasterControl.ContainsKey(quoteID))
            {
                allRequiredProjectDataAnswered = this.m_oMasterControl[quoteID].ValidateAllRequiredProjectDataAnswered();
            }
            return allRequiredProjectDataAnswered;
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public WorkflowHelper WorkflowHelper
        {
            get
            {
                return m_oWFHelper;
            }
            // Passes the new helper to an existing workflow queue control, so the queue and this
            // control keep using the same helper.
            set
            {
                m_oWFHelper = value;
                if (m_oWorkflowQ != null)
                {
                    m_oWorkflowQ.WorkflowHelper = value;
                }
            }
        }

        /// <summary>
        /// Stored only; it reaches tsMenuSave the next time the context menu opens.
        /// </summary>
        public bool SaveEnabled
        {
            get { return m_bSaveEnabled; }
            set { m_bSaveEnabled = value; }
        }
        public bool SaveAsEnabled { get; set; }
        public bool SendQuoteEnabled { get; set; }
        public bool EngineeringVisible
        {
            get { return m_bEngineeringVisible; }
            set { m_bEngineeringVisible = value; }
        }
        public bool EngineeringEnabled
        {
            get { return m_bEngineeringEnabled; }
            set { m_bEngineeringEnabled = value; }
        }
        public bool CertifyVisible
        {
            get { return m_bCertifyVisible; }
            set { m_bCertifyVisible = value; }
        }
        public bool CertifyEnabled
        {
            get { return m_bCertifyEnabled; }
            set { m_bCertifyEnabled = value; }
        }
        public bool ContractVisible
        {
            get { return m_bContractVisible; }
            set { m_bContractVisible = value; }
        }
        public bool ContractEnabled
        {
            get { return m_bContractEnabled; }
            set { m_bContractEnabled = value; }
        }
        public bool BookingVisible
        {
            get { return m_bBookingVisible; }
            set { m_bBookingVisible = value; }
        }
        public bool BookingEnabled
        {
            get { return m_bBookingEnabled; }
            set { m_bBookingEnabled = value; }
        }
        public bool OrderVisible
        {
            get { return m_bOrderVisible; }
            set { m_bOrderVisible = value; }
        }
        public bool OrderEnabled
        {
            get { return m_bOrderEnabled; }
            set { m_bOrderEnabled = value; }
        }

        /// <summary>
        /// PrintVisible also shows or hides the separator above Print.
        /// </summary>
        public bool PrintVisible { get; set; }

        public bool PrintEnabled
        {
            get { return m_bPrintEnabled; }
            set { m_bPrintEnabled = value; }
        }
        public bool LeadTimeVisible
        {
            get { return m_bLeadTimeVisible; }
            set { m_bLeadTimeVisible = value; }
        }
        public bool LeadTimeEnabled
        {
            get { return m_bLeadTimeEnabled; }
            set { m_bLeadTimeEnabled = value; }
        }



        #endregion

        #region Public Worksheet Methods

        /// <summary>
        /// Keeps what the quote tabs need (application object, contacts, quote verification, programming points) and
        /// shows the start page: a web view on the start tab navigating to StartUrl, with the first-page programming
        /// points and new-window handling hooked. An empty URL shows no page (the start tab goes where the
        /// configuration hides it). Then the workflow queue or custom items tab is set up.
        /// </summary>
        public void InitializeAndDisplayStartPage(clsApplicationObject AppObject, ZALDETIA.Contacts.clsContacts Contacts,
            QuoteVerificationHelper QVH, AProgrammingPoints ProgrammingPoints, string StartUrl)
        {
            m_oAppObject = AppObject;
            m_oContacts = Contacts;
            m_oQVH = QVH;
            m_oProgrammingPoints = ProgrammingPoints;

            // With an empty URL and HideStartPageTab off, the start tab stays in the strip but
            // holds no browser.
            if (string.IsNullOrEmpty(StartUrl))
            {
                if (m_oAppObject.AppConfig.HideStartPageTab)
                {
                    m_tcQuoteLevel.TabPages.Remove(tpStart);
                    this.StartRemoved = true;
                }
            }
            else
            {
                webView = new ctlParadigmWebView();
                webView.Dock = DockStyle.Fill;
                // The first-load handlers unsubscribe themselves on their first call, so the
                // programming points see only the first page.
                webView.BeforeFirstPageLoad += webView_BeforeFirstPageLoad;
                webView.AfterFirstPageLoad += webView_AfterFirstPageLoad;
                webView.SpawnNewBrowser += webView_SpawnNewBrowser;
                tpStart.Controls.Add(webView);
                webView.Navigate(StartUrl);
            }

            // The workflow queue or custom items tab follows the start page (Form1 sets WorkflowHelper first).
            DetermineWhetherToDisplayWorkflowQueueAndCustomItemsTabs();
        }

        /// <summary>
        /// Lets the programming points adjust the browser before the first page loads. They receive
        /// the web view's current file-extension list and may change script error suppression and
        /// that list. The return value is their NavigateCanceled choice.
        /// </summary>
        private bool webView_BeforeFirstPageLoad()
        {
            //only on the first navigate
            this.webView.BeforeFirstPageLoad -= webView_BeforeFirstPageLoad;

            WebBrowserProgrammingPointInfo info = new WebBrowserProgrammingPointInfo(this.m_oAppObject, webView.WebBrowserControl, webView.FileExtensionsThatSpawnNewBrowser);
            m_oProgrammingPoints.BeforeFirstStartPageNavigate(info);
            this.webView.ScriptErrorsSuppressed = info.ScriptErrorsSuppressed;
            this.webView.FileExtensionsThatSpawnNewBrowser = info.FileExtensionsThatSpawnNewBrowser;
            return info.NavigateCanceled;
        }

        /// <summary>
        /// Runs once after the first page: the programming points may change script error
        /// suppression and the extension list, and the scripts they supply are run in the page.
        /// </summary>
        private void webView_AfterFirstPageLoad()
        {
            //only on the first navigate
            this.webView.AfterFirstPageLoad -= webView_AfterFirstPageLoad;

            WebBrowserProgrammingPointInfo info = new WebBrowserProgrammingPointInfo(this.m_oAppObject, webView.WebBrowserControl, webView.FileExtensionsThatSpawnNewBrowser);
            m_oProgrammingPoints.AfterFirstStartPageNavigate(info);
            this.webView.ScriptErrorsSuppressed = info.ScriptErrorsSuppressed;
            this.webView.RunScripts(info.ScriptsToExecute);
            this.webView.FileExtensionsThatSpawnNewBrowser = info.FileExtensionsThatSpawnNewBrowser;
        }

        /// <summary>
        /// Opens a requested new window in a separate browser form with the application icon and
        /// the same extension list, then returns true.
        /// </summary>
        private bool webView_SpawnNewBrowser(string uri)
        {
            ZALDETIA.CommonLibrary.FormFENMEROWebBrowser oFENMEROWebBrowser = new ZALDETIA.CommonLibrary.FormFENMEROWebBrowser(this.m_oAppObject.AppConfig.ApplicationIconActual, new Uri(uri), this.webView.FileExtensionsThatSpawnNewBrowser, false);
            oFENMEROWebBrowser.Show();
            return true;
        }

        /// <summary>
        /// Conducts validation to ensure form will allow a user to enter only one quote with the same quote number
        /// </summary>
        /// <param name="quoteID"></param>
        /// <returns>Returns true if duplicate master number validation passes, false otherwise.</returns>
        public bool DuplicateMasterNumberValidation(Guid quoteID)
        {
            // Like many per-quote methods below, this indexes m_oMasterControl directly, so the
            // quote must be open or a KeyNotFoundException is thrown. Methods that check with
            // ContainsKey or TryGetValue do nothing or return a default for a quote that is not
            // open.
            return this.m_oMasterControl[quoteID].DuplicateMasterNumberValidation(false);
        }

        public void ForceEditsToApply(Guid quoteID)
        {
            this.m_oMasterControl[quoteID].ForceEditsToApply();
        }

        public void SetCreateContactCheckVisible(Guid quoteID, bool visible)
        {
            this.m_oMasterControl[quoteID].QuoteHeaderControl2.ContactsControl.CreateContactCheckVisible = visible;
        }

        /// <summary>
        /// Quotes that are not open are ignored.
        /// </summary>
        public void SetCustomerPaymentTerms(Guid quoteID, int payTermID, string payTermCode)
        {
            if (m_oMasterControl.ContainsKey(quoteID))
            {
                this.m_oMasterControl[quoteID].SetCustomerPaymentTerms(payTermID, payTermCode);
            }
        }

        /// <summary>
        /// When the general contact section is hidden, the checkbox lives on the shipping control.
        /// Otherwise the general control gets the value and the shipping control's checkbox panel
        /// is hidden, so only one checkbox shows.
        /// </summary>
        public void SetCreateContactChecked(Guid quoteID, bool bChecked)
        {
            if (!this.m_oMasterControl[quoteID].QuoteHeaderControl2.ContactsControl.GeneralVisible)
            {
                this.m_oMasterControl[quoteID].QuoteHeaderControl2.ContactsControl.ShippingControl.CreateContactChecked = bChecked;
            }
            else
            {
                this.m_oMasterControl[quoteID].QuoteHeaderControl2.ContactsControl.GeneralControl.CreateContactChecked = bChecked;
                this.m_oMasterControl[quoteID].QuoteHeaderControl2.ContactsControl.ShippingControl.HideCheckBoxPanel = true;
            }
        }

        /// <summary>
        /// Reads from the same control that SetCreateContactChecked writes to, chosen by the same
        /// GeneralVisible test.
        /// </summary>
        public bool GetCreateContactChecked(Guid quoteID)
        {
            if (!this.m_oMasterControl[quoteID].QuoteHeaderControl2.ContactsControl.GeneralVisible)
            {
                return this.m_oMasterControl[quoteID].QuoteHeaderControl2.ContactsControl.ShippingControl.CreateContactChecked;
            }
            else
            {
                return this.m_oMasterControl[quoteID].QuoteHeaderControl2.ContactsControl.GeneralControl.CreateContactChecked;
            }
        }

        public QuoteHeaderErrorList QuoteHeaderErrors(Guid quoteID)
        {
            return this.m_oMasterControl[quoteID].QuoteHeaderErrors;
        }

        public WeltaRia.ExtraPricing.AExtraPricing GetExtraPricing(Guid quoteID)
        {
            return m_oMasterControl[quoteID].ExtraPricing;
        }

        /// <summary>
        /// Sets the opportunity, then re-applies the quote's client when it has one with a
        /// non-empty ClientID. The payment-terms flag returned by Customer_Set is discarded.
        /// </summary>
        public void OpportunitySet(clsQuotation quote, Opportunity opportunity)
        {
            this.m_oMasterControl[quote.QuotationID].Opportunity_Set(opportunity);
            if (quote.clientinfo != null && quote.clientinfo.ClientID != Guid.Empty)
            {
                bool bContactCanHavePaymentTerms = false;
                this.m_oMasterControl[quote.QuotationID].Customer_Set(quote.clientinfo, false, out bContactCanHavePaymentTerms);
            }
        }

        public void CalculateSetupCharges(Guid quoteID)
        {
            m_oMasterControl[quoteID].ExtraPricingQuote.CalculateSetupCharges();
        }

        /// <summary>
        /// Adds a tab and workflow helper class
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="oAppObject"></param>
        /// <param name="ImmediatelyGenerateQuoteHeaderXML"></param>
        /// <param name="UserClientSecurity"></param>
        /// <param name="initLineItemControlInvisible"></param>
        public void AddQuoteTab(clsQuotation oQuote, clsApplicationObject oAppObject, bool ImmediatelyGenerateQuoteHeaderXML, string UserClientSecurity, bool initLineItemControlInvisible, IASIProgressCallback4 quoteOpenProgressDialog)
        {
            // A null quote, or one that already has a MasterControl, is ignored.
            if (oQuote == null || m_oMasterControl.ContainsKey(oQuote.QuotationID))
            {
                return;
            }

            // An empty security string is fetched for the quote's client. It is stored on the user
            // before the MasterControl is built, so the configurator security settings apply to
            // it.
            if (string.IsNullOrEmpty(UserClientSecurity))
            {
                UserClientSecurity = oAppObject.DataAccess.GetUserClientSecurity(oQuote.ClientID);
            }

            // Set the quote header owning client to trigger the configurator security settings.
            oAppObject.User.ConfiguratorSecurityXML = UserClientSecurity;

            //Get the name of the quote tab
            string quoteName;
            // A quote that was downloading takes over its placeholder tab instead of getting a new
            // one.
            bool isDownloading = m_oQuoteDownloadTabs.ContainsKey(oQuote.QuotationID);

            QuoteTabPage newQuoteTab = null;
            if (isDownloading)
            {
                newQuoteTab = this.m_oQuoteDownloadTabs[oQuote.QuotationID].ParentTab;
            }
            else
            {
                newQuoteTab = new QuoteTabPage();
            }
            newQuoteTab.ToolTipText = this.CreateTabName(oQuote, out quoteName);
            newQuoteTab.Text = quoteName;

            MasterControl oMasterControl = null;
            // A preloaded MasterControl can be used only when initLineItemControlInvisible is
            // true. If a preload is ready or running, the loop waits up to 20 × 100 ms = 2 s for
            // the running flag to clear. During the worker's start delay neither condition holds,
            // so a fresh control is built and no new preload is started.
            if (initLineItemControlInvisible)
            {
                if (m_oPreloadedMasterControl != null || m_bMasterControlPreloadRunning)
                {
                    //The MasterControl preload has either already completed or is already running.  If
                    //it is already running wait for up to 2 seconds for it to complete before
                    //just creating a new MasterControl.
                    for (int tries = 0; tries < 20; tries++)
                    {
                        if (!m_bMasterControlPreloadRunning)
                        {
                            break;
                        }
                        System.Threading.Thread.Sleep(100);
                    }

                    //If the preload thread has completed (either successfully or otherwise), try
                    //and get the preloaded MasterControl if one was created.
                    if (!m_bMasterControlPreloadRunning)
                    {
                        // Taking the control and nulling the field under the lock hands it out
                        // once; the next call gets none until another preload finishes.
                        lock (m_oMasterControlPreloadLock)
                        {
                            if (m_oPreloadedMasterControl != null)
                            {
                                oMasterControl = m_oPreloadedMasterControl;
                                m_oPreloadedMasterControl = null;
                            }
                        }

                        // After each hand-over attempt, a new preload starts at lowest priority
                        // with an 8000 ms delay, if EnablePreloadMasterControl is on. If the
                        // preload was still running after the 2 s wait, none is started.
                        if (m_oAppObject.AppConfig.EnablePreloadMasterControl)
                        {
                            //Create another MasterControl for the next time a quote is opened.
                            CreateMasterControlInBackgroundThread(ThreadPriority.Lowest, 8000);
                        }
                    }
                }
            }

            if (oMasterControl == null)
            {
                //Creating a MasterControl from scratch
                oMasterControl = new MasterControl(DisplayValidationErrors);
            }
            oMasterControl.LineItemAndLineItemMasterImages = m_oLineItemAndLineItemMasterImagesList;
            if (oAppObject.User.Manufacturer && oAppObject.AppConfig.EnablePurchaseOrdersTab && !oAppObject.User.ValidateSecurity("HidePurchaseOrdersTab"))
            {
                oMasterControl.DisplayPurchaseOrder += this.OnDisplayPurchaseOrder;
                oMasterControl.LoadPurchaseOrdersForQuote += this.OnLoadPurchaseOrdersForQuote;
            }

            (((Control)oMasterControl)).Dock = DockStyle.Fill;

            //Check if the Project is already open in another quote and assign the project info for 
            //this quote with the instance of the ProjectData object from the quote where the project is open.

            if (m_oAppObject.AppConfig.UseProjectLevelData)
            {
                // With project-level data, another open quote of the same project lends its
                // ProjectData instance, so both quotes share one object (see
                // CheckForAndGetOpenProject).
                oQuote.ProjectInfo = this.CheckForAndGetOpenProject(oQuote.QuotationID, oQuote.ProjectInfo);
            }

            oMasterControl.Initialize(m_oProgrammingPoints, oAppObject, m_oContacts, m_oQVH, DisplayReturnFormCallback, oQuote, ImmediatelyGenerateQuoteHeaderXML, initLineItemControlInvisible, quoteOpenProgressDialog);
            // The dictionary entry is added after Initialize, so an exception in Initialize leaves
            // the quote unregistered.
            m_oMasterControl.Add(oQuote.QuotationID, oMasterControl);

            // The MasterControl replaces the placeholder on the same tab, the mode becomes Used
            // and the progress icon is cleared. The selected tab does not change, so
            // m_oCurrentQuote is set directly here.
            if (isDownloading)
            {
                newQuoteTab.SetOnDeckControl(oMasterControl);
                newQuoteTab.SwitchVisibleControls();
                newQuoteTab.Mode = QuoteTabPageModes.Used;
                newQuoteTab.ImageIndex = -1;
                newQuoteTab.Refresh();
                this.m_oCurrentQuote = oQuote;

                //DEV NOTE: We are creating and caching these dialogs. This is a resource issue, so we need to eliminate them when they are no longer needed.
                this.m_oQuoteDownloadTabs[oQuote.QuotationID].Dispose();

                //Remove the downloading quote tab
                this.m_oQuoteDownloadTabs.Remove(oQuote.QuotationID);

                //Remove the OnDeckControl so there are no lingering references
                newQuoteTab.SetOnDeckControl(null);
            }
            else
            {
                newQuoteTab.Initialize(oMasterControl, null, QuoteTabPageModes.Used);
                m_tcQuoteLevel.Controls.Add(newQuoteTab);

                //initial call if empty
                if (this.m_tcQuoteLevel.Controls.Count == 1 && !this.QuotePreloadRunning)
                {
                    // When the new page is the only one in the strip, the selection handler is
                    // called directly so the current quote is set and the form is notified. This
                    // call is skipped while QuotePreloadRunning is true.
                    this.m_tcQuoteLevel_SelectedIndexChanged(null, new EventArgs());
                }

                // Project change notifications and open-project lookups are subscribed here, on
                // this branch.
                oMasterControl.ProjectDataChanged += this.OnProjectDataChanged;
                oMasterControl.GetOpenProject += this.CheckForAndGetOpenProject;
            }

            m_tcQuoteLevel.SelectedTab = newQuoteTab;

            this.UpdateTabLength();

            // The start tab is found by its caption; StartRemoved is set whether or not such a tab
            // was there.
            if (m_oAppObject.AppConfig.HideStartPageTabForOpenQuote)
            {
                foreach (TabPage focusPage in m_tcQuoteLevel.Controls)
                {
                    if (focusPage.Text == m_sStartPageTabName)
                    {
                        m_tcQuoteLevel.Controls.Remove(focusPage);
                    }
                }
                this.StartRemoved = true;
            }
        }

        internal void AfterQuoteSave()
        {
            // Does nothing unless a current quote exists and has a MasterControl.
            if (m_oMasterControl != null &&
                m_oCurrentQuote != null &&
                m_oMasterControl.ContainsKey(m_oCurrentQuote.QuotationID) &&
                m_oMasterControl[m_oCurrentQuote.QuotationID] != null)
            {
                m_oMasterControl[m_oCurrentQuote.QuotationID].AfterQuoteSave();
            }
        }

        /// <summary>
        /// Example: with a limit of 10, seven open quotes and two downloads give 9 &lt; 10, so one
        /// more may open. Quotes added by AddQuote without a tab count too.
        /// </summary>
        public bool CanOpenAnotherQuote()
        {
            return (this.m_oMasterControl.Count + this.m_oQuoteDownloadTabs.Count < this.m_oAppObject.AppConfig.QuoteOpenLimit);
        }

        /// <summary>
        /// Pages holding a download control are collected first and removed afterwards, so the
        /// strip is not changed while it is being walked. Both download lists are emptied in
        /// between.
        /// </summary>
        public void CloseDownloadingQuoteTabs()
        {
            List<TabPage> controlsNeedRemoving = new List<TabPage>();
            foreach (TabPage page in this.m_tcQuoteLevel.Controls)
            {
                foreach (Control control in page.Controls)
                {
                    if (control is DowloadingQuoteInTabControl)
                    {
                        controlsNeedRemoving.Add(page);
                        break;
                    }
                }
            }

            this.m_oQuoteDownloadTabs.Clear();
            this.m_oCompletedQuoteDownloadControls.Clear();

            foreach (TabPage page in controlsNeedRemoving)
            {
                m_tcQuoteLevel.Controls.Remove(page);
            }
        }

        /// <summary>
        /// Add a download tab (placeholder)
        /// </summary>
        /// <param name="quoteID"></param>
        public bool AddDownloadingQuoteTab(Guid quoteID, string quoteNumber, bool setFocusToNewTab)
        {
            //Too many opened quote
            if (this.m_oMasterControl.Count + this.m_oQuoteDownloadTabs.Count >= this.m_oAppObject.AppConfig.QuoteOpenLimit)
            {
                // The message shows the current count, and false tells the caller that no tab was
                // added.
                System.Windows.Forms.MessageBox.Show(string.Format(WeltaRia.CenterpointResources.Strings.ThereAreCurrentlyCountOpenQuotesCloseSomeQuotesThenTryAgain, this.m_oMasterControl.Count + this.m_oQuoteDownloadTabs.Count, this.m_oAppObject.AppConfig.SystemNameRetailQuotePlural), string.Format(WeltaRia.CenterpointResources.Strings.QuoteLimitReached, this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
                return false;
            }

            //This quote is already opened or is opening
            if (this.m_oMasterControl.ContainsKey(quoteID) || this.m_oQuoteDownloadTabs.ContainsKey(quoteID))
            {
                // A quote that is already open or already downloading gets no second tab.
                return false;
            }

            //Get the tab name
            string quoteName;
            // The caption is "Downloading..." without a number, or for example "Downloading Quote
            // Q-12..." with one.
            if (string.IsNullOrEmpty(quoteNumber))
            {
                quoteName = "Downloading...";
            }
            else
            {
                quoteName = "Downloading Quote " + quoteNumber + "...";
            }

            QuoteTabPage oDownloadingTab = new QuoteTabPage();
            oDownloadingTab.Text = quoteName;

            DowloadingQuoteInTabControl dowloadingControl = new DowloadingQuoteInTabControl(this.m_oAppObject);
            dowloadingControl.QuoteID = quoteID;
            // These three handlers drive the tab through completion, progress and closing.
            dowloadingControl.OnWorkCompleted += new DowloadingQuoteInTabControl.WorkCompletedDelegate(DownloadingControlCompleted);
            dowloadingControl.OnPercentCompleteChange += new DowloadingQuoteInTabControl.ChangePercentCompleteCallback(DownloadingControlPercentCompleteChange);
            dowloadingControl.OnCloseParentTab += new DowloadingQuoteInTabControl.ClosingParentTabDelegate(DownloadingControlClosingTab);

            oDownloadingTab.Initialize(dowloadingControl, null, QuoteTabPageModes.InDownload);
            // ParentTab lets the handlers reach the tab from the control.
            dowloadingControl.ParentTab = oDownloadingTab;
            this.m_tcQuoteLevel.Controls.Add(oDownloadingTab);
            if (setFocusToNewTab)
            {
                this.m_tcQuoteLevel.SelectedTab = oDownloadingTab;
            }

            oDownloadingTab.ImageIndex = QUOTE_ICON_0_PERCENT;

            // Registered only after the tab is in the strip; from here on,
            // GetDownloadingQuoteCallback and AddQuoteTab find it by ID.
            this.m_oQuoteDownloadTabs.Add(quoteID, dowloadingControl);

            this.UpdateTabLength();

            if (m_oAppObject.AppConfig.HideStartPageTabForOpenQuote)
            {
                foreach (TabPage focusPage in m_tcQuoteLevel.Controls)
                {
                    if (focusPage.Text == m_sStartPageTabName)
                    {
                        m_tcQuoteLevel.Controls.Remove(focusPage);
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Disposes and forgets a placeholder whose tab is closing. Each list is checked first,
        /// since either may no longer hold it.
        /// </summary>
        private void DownloadingControlClosingTab(DowloadingQuoteInTabControl sender)
        {
            if (this.m_oQuoteDownloadTabs.ContainsKey(sender.QuoteID))
            {
                //DEV NOTE: We are creating and caching these dialogs. This is a resource issue, so we need to eliminate them when they are no longer needed.
                this.m_oQuoteDownloadTabs[sender.QuoteID].Dispose();

                //Remove the downloading quote tab
                this.m_oQuoteDownloadTabs.Remove(sender.QuoteID);
            }

            if (this.m_oCompletedQuoteDownloadControls.Contains(sender))
            {
                this.m_oCompletedQuoteDownloadControls.Remove(sender);
            }
        }

        /// <summary>
        /// Marks the tab as downloaded and shows the complete icon. If the tab is selected, the
        /// quote is loaded at once and a failed load cancels the placeholder. Otherwise the control
        /// waits in m_oCompletedQuoteDownloadControls until the selection handler loads it.
        /// </summary>
        public void DownloadingControlCompleted(DowloadingQuoteInTabControl sender)
        {
            sender.ParentTab.Mode = QuoteTabPageModes.Downloaded;
            sender.ParentTab.ImageIndex = QUOTE_ICON_COMPLETE;
            sender.ParentTab.Text = "Quote Downloaded";

            //If this is the current tab either switch to the real quote or trigger the update and give the user a couple of moments to cancel the quote update
            if (this.m_tcQuoteLevel.SelectedTab == sender.ParentTab)
            {
                if (!this.LoadQuote(sender.QuoteID))
                {
                    sender.IssueCancel();
                }
            }
            else
            {
                this.m_oCompletedQuoteDownloadControls.Add(sender);
            }
        }

        /// <summary>
        /// Example: 99 or more shows the complete icon and the finished message; 80 gives the 75 %
        /// icon, 60 the 50 % icon, 30 the 25 % icon and 10 the 0 % icon.
        /// </summary>
        public void DownloadingControlPercentCompleteChange(DowloadingQuoteInTabControl sender, int amountComplete)
        {
            if (amountComplete >= 99)
            {
                sender.ParentTab.ImageIndex = QUOTE_ICON_COMPLETE;
                sender.SetLabelValue("This quote has finished downloading and will now open...");
            }
            else
            {
                if (amountComplete >= 75)
                {
                    sender.ParentTab.ImageIndex = QUOTE_ICON_75_PERCENT;
                }
                else if (amountComplete >= 50)
                {
                    sender.ParentTab.ImageIndex = QUOTE_ICON_50_PERCENT;
                }
                else if (amountComplete >= 25)
                {
                    sender.ParentTab.ImageIndex = QUOTE_ICON_25_PERCENT;
                }
                else
                {
                    sender.ParentTab.ImageIndex = QUOTE_ICON_0_PERCENT;
                }
            }
        }

        /// <summary>
        /// Removes a quote tab, including the tab's controls
        /// </summary>
        /// <param name="oQuote"></param>
        public void RemoveQuoteTab(clsQuotation oQuote)
        {
            // Focus goes to the first quote tab after the removed one, or failing that to the last
            // quote tab before it. Example: with quote tabs A, B and C, removing B selects C, and
            // removing C selects B.
            TabPage oFocusPage = null;
            TabPage oAlternateFocusPage = null;
            bool passedQuoteTab = false;

            foreach (TabPage oPage in m_tcQuoteLevel.TabPages)
            {
                foreach (Control oControl in oPage.Controls)
                {
                    if (oControl is MasterControl)
                    {
                        MasterControl oMasterControl = (MasterControl)oControl;

                        if (oMasterControl.Quote != null && oQuote != null && oMasterControl.Quote.QuotationID == oQuote.QuotationID)
                        {
                            passedQuoteTab = true;

                            // The project is released only when ProjectShouldBeReleased agrees.
                            // That check still finds this quote's MasterControl in
                            // m_oMasterControl at this point, so its read-only test applies.
                            if (m_oAppObject.AppConfig.UseProjectLevelData && ProjectShouldBeReleased(oQuote))
                            {
                                ProjectsDataControlBusinessLogic.ReleaseProject(oQuote.ProjectInfo, m_oAppObject);
                            }

                            m_tcQuoteLevel.TabPages.Remove(oPage);
                            // The MasterControl leaves the dictionary, loses its project handlers
                            // and is disposed.
                            m_oMasterControl.Remove(oQuote.QuotationID);
                            oMasterControl.ProjectDataChanged -= this.OnProjectDataChanged;
                            oMasterControl.GetOpenProject -= this.CheckForAndGetOpenProject;
                            oMasterControl.Dispose();
                            oMasterControl = null;

                            if (m_oCurrentQuote == oQuote)
                            {
                                m_oCurrentQuote = null;
                            }

                            // If no page is left and the start tab is allowed, a new start tab
                            // receives the existing web view, or axWebBrowser1 when there is none.
                            if (m_tcQuoteLevel.TabCount == 0 && !m_oAppObject.AppConfig.HideStartPageTab)
                            {
                                //add start page if necessary
                                TabPage oStartTab = new TabPage(m_sStartPageTabName);
                                oStartTab.Controls.Add((webView == null) ? (Control)axWebBrowser1 : webView);

                                m_tcQuoteLevel.Controls.Add(oStartTab);
                                m_tcQuoteLevel.SelectedTab = oStartTab;
                                this.StartRemoved = false;
                            }

                            this.UpdateTabLength();
                        }
                        else
                        {
                            if (!passedQuoteTab)
                            {
                                //set the focus page to the ones before this page - otherwise it will be the same as the one you just removed
                                oFocusPage = oPage;
                            }
                            else if (oAlternateFocusPage == null)
                            {
                                oAlternateFocusPage = oPage;
                            }
                            this.QuoteTabsStillExist = true;
                        }
                    }

                    //start page is always last tab
                    if (m_tcQuoteLevel.TabPages.Contains(oPage))
                    {
                        // Every page still in the strip is taken out and appended again as it is
                        // visited.
                        m_tcQuoteLevel.TabPages.Remove(oPage);
                        m_tcQuoteLevel.TabPages.Add(oPage);
                    }
                }
            }

            // QuoteTabsStillExist becomes false only when no other quote tab was seen.
            if (oAlternateFocusPage != null || oFocusPage != null)
            {
                m_tcQuoteLevel.SelectedTab = (oAlternateFocusPage != null ? oAlternateFocusPage : oFocusPage);
            }
            else
            {
                this.QuoteTabsStillExist = false;
            }
        }

        /// <summary>
        /// Return the MasterControl dictionary
        /// </summary>
        [Browsable(false)] 
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Dictionary<Guid, MasterControl> MasterControls
        {
            // Exposes the live dictionary; replacing it through the setter changes what every
            // per-quote method uses.
            get
            {
                return m_oMasterControl;
            }
            set
            {
                m_oMasterControl = value;
            }
        }

        /// <summary>
        /// Add a quote, without adding a tab
        /// </summary>
        /// <param name="oQuote"></param>
        public void AddQuote(clsQuotation oQuote, bool initLineItemControlInvisible )
        {
            // Builds a MasterControl with no tab, no header XML generation and no progress dialog,
            // and without project change handlers. It still counts toward the open limit.
            if (!m_oMasterControl.ContainsKey(oQuote.QuotationID))
            {
                MasterControl oMasterControl = new MasterControl(DisplayValidationErrors);
                oMasterControl.Initialize(m_oProgrammingPoints, m_oAppObject, m_oContacts, m_oQVH, DisplayReturnFormCallback, oQuote, false, initLineItemControlInvisible, null);
                m_oMasterControl.Add(oQuote.QuotationID, oMasterControl);
            }
        }

        /// <summary>
        /// Remove a quote, without removing a tab
        /// </summary>
        /// <param name="quoteID"></param>
        public void RemoveQuote(Guid quoteID)
        {
            // Unsubscribes the validation callback and the project handlers, disposes the control
            // and removes it. Any tab showing it is left alone.
            if (m_oMasterControl.ContainsKey(quoteID))
            {
                m_oMasterControl[quoteID].OnValidationError -= this.DisplayValidationErrors;
                MasterControl oMasterControl = m_oMasterControl[quoteID];
                oMasterControl.ProjectDataChanged -= this.OnProjectDataChanged;
                oMasterControl.GetOpenProject -= this.CheckForAndGetOpenProject;
                oMasterControl.Dispose();
                m_oMasterControl.Remove(quoteID);
            }
        }

        /// <summary>
        /// A quote matches when both have the same ProjectID and the given ID is above -1. It also
        /// matches, whatever the IDs, on the same OpportunityID when
        /// ProjectLevelDataForOpportunities is on, or otherwise on the same ProjectName. The first
        /// other open quote that matches supplies its own ProjectData instance; with no match, the
        /// argument comes back unchanged.
        /// </summary>
        public ProjectData CheckForAndGetOpenProject(Guid quoteID, ProjectData projectInfo)
        {
            ProjectData retProjectInfo = projectInfo;
            foreach (MasterControl oMasterControl in this.m_oMasterControl.Values)
            {
                if (oMasterControl.Quote.QuotationID != quoteID)
                {
                    if ((((projectInfo.ProjectID > -1) && (oMasterControl.Quote.ProjectInfo.ProjectID == projectInfo.ProjectID)) ||
                        ((m_oAppObject.AppConfig != null && m_oAppObject.AppConfig.ProjectLevelDataForOpportunities) ?
                        (oMasterControl.Quote.ProjectInfo.OpportunityID == projectInfo.OpportunityID) :
                        (oMasterControl.Quote.ProjectInfo.ProjectName == projectInfo.ProjectName))))
                    {
                        // It is safe to use the instance's isLocked property because if it is open,
                        // for a different quote, it is automatically locked.
                        retProjectInfo = oMasterControl.Quote.ProjectInfo;
                        break;
                    }
                }
            }

            return retProjectInfo;
        }

        /// <summary>
        /// Uses the same match rule as CheckForAndGetOpenProject. Example: closing A while B holds
        /// the same project returns false as soon as B is reached. If only A holds it, the result
        /// is true unless A's MasterControl reports the project as read-only. A quote with no
        /// matching entry returns true.
        /// </summary>
        private bool ProjectShouldBeReleased(clsQuotation quote)
        {
            // Assume it should be released until proven otherwise
            bool shouldBeReleased = true;

            // Check all the quote to see if the project is open in another quote if it is open
            foreach (MasterControl oMasterControl in this.m_oMasterControl.Values)
            {
                // Check to see if the project id of the current quote is equal to that of the checking project's ID
                if ((quote.ProjectInfo.ProjectID > -1) && (oMasterControl.Quote.ProjectInfo.ProjectID == quote.ProjectInfo.ProjectID) ||
                    ((m_oAppObject.AppConfig != null && m_oAppObject.AppConfig.ProjectLevelDataForOpportunities) ?
                    (oMasterControl.Quote.ProjectInfo.OpportunityID == quote.ProjectInfo.OpportunityID) :
                    (oMasterControl.Quote.ProjectInfo.ProjectName == quote.ProjectInfo.ProjectName)))
                {
                    // Check to see if the project is the same instance, and if so
                    // make sure the quote is open for edit and not view only.
                    if (oMasterControl.Quote.QuotationID == quote.QuotationID)
                    {
                        shouldBeReleased = !oMasterControl.CheckProjectReadOnly();
                    }
                    else
                    {
                        // The project is open in another quote, so don't allow is to be closed.
                        shouldBeReleased = false;
                        break;
                    }
                }
            }

            // Return the results
            return shouldBeReleased;
        }

        /// <summary>
        /// Whether the view/edit text box of the current quote is visible
        /// </summary>
        [Browsable(false)] 
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool QuoteViewEditTextBoxVisible
        {
            // False when there is no current quote; otherwise the current quote must be in
            // m_oMasterControl.
            get
            {
                return m_oCurrentQuote != null && m_oMasterControl[m_oCurrentQuote.QuotationID].QuoteViewEditTextBoxVisible;
            }
        }

        public void AcquireDirtyData(Guid quoteID)
        {
            m_oMasterControl[quoteID].AcquireDirtyData();
        }

        public void UpdateQuoteLastServerSave(Guid quoteID)
        {
            m_oMasterControl[quoteID].UpdateQuoteLastServerSave();
        }

        public bool ValidateSave(Guid quoteID)
        {
            // A quote that is not open passes save validation.
            if (!m_oMasterControl.ContainsKey(quoteID))
            {
                return true;
            }
            return m_oMasterControl[quoteID].ValidateSave();
        }

        public bool ValidateCertify(Guid quoteID)
        {
            // A quote that is not open passes certify validation.
            if (!m_oMasterControl.ContainsKey(quoteID))
            {
                return true;
            }
            return m_oMasterControl[quoteID].ValidateCertify();
        }

        public void RebuildContactCombobox(Guid quoteID)
        {
            m_oMasterControl[quoteID].QuoteHeaderControl2.RebuildContactCombobox();
        }

        /// <summary>
        /// Sets the "local representative" for this quote
        /// </summary>
        public void SetContact(ClientsStruct oCS, Guid quoteID)
        {
            m_oMasterControl[quoteID].QuoteHeaderControl2.SetContact(oCS);
        }

        /// <summary>
        /// Looks up the contact in input combobox, selects it if it's there.
        /// </summary>
        /// <param name="contactID"></param>
        public void SetComboboxContact(Guid contactID, Guid quoteID)
        {
            m_oMasterControl[quoteID].QuoteHeaderControl2.SetComboboxContact(contactID);
        }

        public void SaveTemplateInfo(Guid quoteID)
        {
            m_oMasterControl[quoteID].SaveTemplateInfo();
        }

        public bool POCheck(bool store, bool generateErrors, Guid quoteID)
        {
            return m_oMasterControl[quoteID].POCheck(store, generateErrors);
        }

        public bool ValidateSubmit(Guid quoteID)
        {
            return m_oMasterControl[quoteID].ValidateSubmit();
        }

        public void UpdateNotesControlFromQuoteObject(Guid quoteID)
        {
            m_oMasterControl[quoteID].UpdateNotesControlFromQuoteObject();
        }

        public bool UpdateAllLineItems(bool KeepCustomPrices, Guid quoteID)
        {
            return m_oMasterControl[quoteID].UpdateAllLineItems(KeepCustomPrices);
        }


        /// <summary>
        /// After certify, select the target LI you just created
        /// </summary>
        /// <param name="lineItemMasterID"></param>
        public void SelectLineItemMaster(Guid lineItemMasterID, Guid quoteID)
        {
            m_oMasterControl[quoteID].SelectLineItemMaster(lineItemMasterID);
        }

        /// <summary>
        /// Show the line items tab, when switching quotes via the tree
        /// </summary>
        public void ShowLines(Guid quoteID)
        {
            // An empty ID and a quote that is not open are ignored.
            if (quoteID == Guid.Empty)
                return;

            if (!m_oMasterControl.ContainsKey(quoteID))
            {
                return;
            }
            m_oMasterControl[quoteID].ShowLines();
        }

        /// <summary>
        /// Prevents a reload from getting the QuoteHeader XML again
        /// </summary>
        /// <param name="tabToDisplay"></param>
        public void DisplayQuote(Guid quoteID, QuoteTabs? tabToDisplay)
        {
            MasterControl oMasterControl;
            // The call is skipped when the quote is not open.
            if (m_oMasterControl.TryGetValue(quoteID, out oMasterControl))
            {
                oMasterControl.DisplayQuote(tabToDisplay);
            }
        }

        public void OpenAssessmentForm(Guid quoteId)
        {
            MasterControl oMasterControl;
            if (m_oMasterControl.TryGetValue(quoteId, out oMasterControl))
            {
                oMasterControl.DisplayAssessmentForm();
            }
        }

        /// <summary>
        /// Prevents a reload from getting the QuoteHeader XML again
        /// </summary>
        /// <param name="tabToDisplay"></param>
        public void DisplayQuote(Guid quoteID, QuoteTabs? tabToDisplay, bool openFromOrderHoldForm, bool readOnly)
        {
            MasterControl oMasterControl;
            // The call is skipped when the quote is not open.
            if (m_oMasterControl.TryGetValue(quoteID, out oMasterControl))
            {
                oMasterControl.DisplayQuote(tabToDisplay, openFromOrderHoldForm, readOnly);
            }
        }

        /// <summary>
        /// hot key
        /// </summary>
        public void NewLineItemFromHotKey(Guid quoteID)
        {
            m_oMasterControl[quoteID].NewLineFromHotKey();
        }

        /// <summary>
        /// Gets the currently selected LIMaster either through keyboard, or through single-selection checkbox
        /// Used during configuration
        /// </summary>
        /// <returns></returns>
        public clsLineItemMaster GetSelectedLIM(Guid quoteID)
        {
            return m_oMasterControl[quoteID].GetSelectedLIM();
        }

        /// <summary>
        /// Gets the currently selected LI either through keyboard, or through single-selection checkbox
        /// Used during configuration
        /// </summary>
        /// <returns></returns>
        public clsLineItem GetSelectedLI(Guid quoteID)
        {
            return m_oMasterControl[quoteID].GetSelectedLI();
        }

        public void ReloadContactsDropDown(Guid quoteID)
        {
            m_oMasterControl[quoteID].ReloadContactsDropDown();
        }

        public void RefreshLines(clsQuotation oQuote)
        {
            m_oMasterControl[oQuote.QuotationID].RefreshLines();
        }


        public void LineItemsChangedRefreshQuoteHeader()
        {
            // Uses the current quote, which must be set and open.
            m_oMasterControl[this.m_oCurrentQuote.QuotationID].LineItemsChangedRefreshQuoteHeader();
        }

        public bool PerformEditRequest(
            Guid quoteID, 
            clsLineItemMaster oLIM, 
            QuoteInputData InputData, 
            ref string sErrorMessage,
            DateTime startTimeOpenConfigurator)
        {
            return m_oMasterControl[quoteID].PerformEditRequest(oLIM, InputData, ref sErrorMessage, startTimeOpenConfigurator);
        }

        /// <summary>
        /// if updatePricing is false, the Update price button will be invisible.  This control will deactivate if the Update button exists.
        /// </summary>
        /// <param name="updatePricing"></param>
        public void UpdatePricing(bool updatePricing, Guid quoteID)
        {
            m_oMasterControl[quoteID].OnUpdatePricing(updatePricing);
        }

        public bool HasOpenWorkflowQueueItems()
        {
            return false;
        }

        public void ClearWorkflowDataGrid()
        {
        }

        public void UpdateQuoteHeaderControl1(Guid quoteID)
        {
            if (m_oMasterControl.ContainsKey(quoteID))
            {
                m_oMasterControl[quoteID].UpdateQuoteHeaderControl1();
            }
        }

        public void UpdateQuoteHeaderForQuote(Guid quoteID)
        {
            if (m_oMasterControl.ContainsKey(quoteID))
            {
                m_oMasterControl[quoteID].UpdateQuoteHeader();
            }
        }

        public bool RunGlobalChangesPricingLogic(Guid quoteID, PricingGlobalChangesParam globalChangesInfo)
        {
            // Returns false for a quote that is not open; the && keeps the call from being made.
            return m_oMasterControl.ContainsKey(quoteID) && m_oMasterControl[quoteID].RunGlobalChangesPricingLogic(globalChangesInfo);
        }

        /// <summary>
        /// Returns the index of the tab holding the given quote, or -1 if it is not open.
        /// </summary>
        public int GetQuoteTabPosition(Guid quoteID)
        {
            foreach (TabPage tabPage in m_tcQuoteLevel.TabPages)
            {
                foreach (Control control in tabPage.Controls)
                {
                    // The index counts every page, including the start and workflow tabs. Each
                    // MasterControl on a page must have a quote, since Quote is dereferenced
                    // without a check.
                    if (control is MasterControl && ((MasterControl)control).Quote.QuotationID == quoteID)
                    {
                        return m_tcQuoteLevel.TabPages.IndexOf(tabPage);
                    }
                }
            }
            return -1;
        }

        /// <summary>
        /// The closing UpdateTabLength call rewrites every quote tab's text and tooltip, leaving
        /// the trimmed caption in Text and the full one in ToolTipText.
        /// </summary>
        public void UpdateQuoteTabName(Guid quoteID)
        {
            foreach (TabPage tabPage in m_tcQuoteLevel.TabPages)
            {
                foreach (Control control in tabPage.Controls)
                {
                    if (control is MasterControl)
                    {
                        MasterControl master = (MasterControl)control;
                        if (master.Quote.QuotationID == quoteID)
                        {
                            string trimmedName;
                            tabPage.Text = this.CreateTabName(master.Quote, out trimmedName);
                            tabPage.ToolTipText = trimmedName;
                        }
                    }
                }
            }
            this.UpdateTabLength();
        }

        public void RefreshWFQ()
        {
            // The queue is refreshed only after it has been created and initialized.
            if (m_oWorkflowQ != null && m_oWorkflowQ.IsInitialized)
            {
                m_oWorkflowQ.RefreshQueue();
            }
        }

        public bool SetCancelledStatusForLinesOnQuote(Guid quoteId, CanceledStatus canceledStatus, List<clsLineItemMaster> linesToProcess, out List<clsLineItemMaster> updatedLines, out List<clsLineItemMaster> unchangedLines)
        {
            return m_oMasterControl[quoteId].SetCancelledStatusForLinesOnQuote(canceledStatus, linesToProcess, out updatedLines, out unchangedLines);
        }

        public void OrderTypeChanged(Guid gQuoteID)
        {
            m_oMasterControl[gQuoteID].OrderTypeChanged();
        }

        /// <summary>
        /// The download control itself serves as the progress callback; null when the quote is not
        /// downloading. A caller can pass it to AddQuoteTab as quoteOpenProgressDialog.
        /// </summary>
        public IASIProgressCallback4 GetDownloadingQuoteCallback(Guid quoteID)
        {
            if (m_oQuoteDownloadTabs.ContainsKey(quoteID))
            {
                return m_oQuoteDownloadTabs[quoteID];
            }
            return null;
        }

        /// <summary>
        /// Before the selection moves away from a quote tab, its MasterControl saves its selected
        /// PO view cells.
        /// </summary>
        private void m_tcQuoteLevel_Deselecting(object sender, TabControlCancelEventArgs e)
        {
            if (m_tcQuoteLevel.SelectedTab == null) { return; }

            foreach (Control oControl in m_tcQuoteLevel.SelectedTab.Controls)
            {
                if (oControl is MasterControl)
                {
                    ((MasterControl)oControl).SaveSelectedPOViewCells();
                }
            }
        }

        /// <summary>
        /// Designer-generated setup. Opening is wired to m_ContextMenuStrip_Opening and Opened to
        /// m_ContextMenuStrip_Popup, so the checks run before the menu shows and the item states
        /// are set after. The image list keys run 0 to 5 in the same order as the QUOTE_ICON
        /// constants.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuoteControl));
            this.m_tcQuoteLevel = new TabControl();
            this.m_ContextMenuStrip = new ContextMenuStrip(this.components);
            this.tsMenuSave = new ToolStripMenuItem();
            this.tsLeadTime = new ToolStripMenuItem();
            this.tsMenuEngineer = new ToolStripMenuItem();
            this.tsMenuCertify = new ToolStripMenuItem();
            this.tsMenuContract = new ToolStripMenuItem();
            this.tsMenuBooking = new ToolStripMenuItem();
            this.tsMenuOrder = new ToolStripMenuItem();
            this.toolStripSeparator2 = new ToolStripSeparator();
            this.tsMenuPrint = new ToolStripMenuItem();
            this.toolStripSeparator3 = new ToolStripSeparator();
            this.tsMenuClose = new ToolStripMenuItem();
            this.tsMenuCloseAll = new ToolStripMenuItem();
            this.toolStripSeparator1 = new ToolStripSeparator();
            this.tsMenuCopyName = new ToolStripMenuItem();
            this.tsMenuCancelDownload = new ToolStripMenuItem();
            this.tpStart = new TabPage();
            this.imageListQuoteTabIcons = new ImageList(this.components);
            this.m_tcQuoteLevel.SuspendLayout();
            this.m_ContextMenuStrip.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_tcQuoteLevel
            // 
            this.m_tcQuoteLevel.AllowDrop = true;
            this.m_tcQuoteLevel.ContextMenuStrip = this.m_ContextMenuStrip;
            this.m_tcQuoteLevel.Controls.Add(this.tpStart);
            resources.ApplyResources(this.m_tcQuoteLevel, "m_tcQuoteLevel");
            this.m_tcQuoteLevel.ImageList = this.imageListQuoteTabIcons;
            this.m_tcQuoteLevel.Name = "m_tcQuoteLevel";
            this.m_tcQuoteLevel.SelectedIndex = 0;
            this.m_tcQuoteLevel.DrawItem += new DrawItemEventHandler(this.m_tcQuoteLevel_DrawItem);
            this.m_tcQuoteLevel.SelectedIndexChanged += new System.EventHandler(this.m_tcQuoteLevel_SelectedIndexChanged);
            this.m_tcQuoteLevel.Deselecting += new TabControlCancelEventHandler(this.m_tcQuoteLevel_Deselecting);
            this.m_tcQuoteLevel.DragDrop += new DragEventHandler(this.m_tcQuoteLevel_DragDrop);
            this.m_tcQuoteLevel.DragEnter += new DragEventHandler(this.m_tcQuoteLevel_DragEnter);
            this.m_tcQuoteLevel.DragOver += new DragEventHandler(this.m_tcQuoteLevel_DragOver);
            this.m_tcQuoteLevel.MouseDown += new MouseEventHandler(this.m_tcQuoteLevel_MouseDown);
            this.m_tcQuoteLevel.MouseMove += new MouseEventHandler(this.m_tcQuoteLevel_MouseMove);
            // 
            // m_ContextMenuStrip
            // 
            this.m_ContextMenuStrip.Items.AddRange(new ToolStripItem[] {
            this.tsMenuSave,
            this.tsLeadTime,
            this.tsMenuEngineer,
            this.tsMenuCertify,
            this.tsMenuContract,
            this.tsMenuBooking,
            this.tsMenuOrder,
            this.toolStripSeparator2,
            this.tsMenuPrint,
            this.toolStripSeparator3,
            this.tsMenuClose,
            this.tsMenuCloseAll,
            this.toolStripSeparator1,
            this.tsMenuCopyName,
            this.tsMenuCancelDownload});
            this.m_ContextMenuStrip.Name = "m_ContextMenuStrip";
            resources.ApplyResources(this.m_ContextMenuStrip, "m_ContextMenuStrip");
            this.m_ContextMenuStrip.Opening += new System.ComponentModel.CancelEventHandler(this.m_ContextMenuStrip_Opening);
            this.m_ContextMenuStrip.Opened += new System.EventHandler(this.m_ContextMenuStrip_Popup);
            // 
            // tsMenuSave
            // 
            this.tsMenuSave.Image = global::WeltaRia.Properties.Resources.XPSave;
            this.tsMenuSave.Name = "tsMenuSave";
            resources.ApplyResources(this.tsMenuSave, "tsMenuSave");
            this.tsMenuSave.Click += new System.EventHandler(this.tsMenuSave_Click);
            // 
            // tsLeadTime
            // 
            this.tsLeadTime.Image = global::WeltaRia.Properties.Resources.XPLeadTime;
            this.tsLeadTime.Name = "tsLeadTime";
            resources.ApplyResources(this.tsLeadTime, "tsLeadTime");
            this.tsLeadTime.Click += new System.EventHandler(this.tsLeadTime_Click);
            // 
            // tsMenuEngineer
            // 
            this.tsMenuEngineer.Image = global::WeltaRia.Properties.Resources.XPEngineering;
            this.tsMenuEngineer.Name = "tsMenuEngineer";
            resources.ApplyResources(this.tsMenuEngineer, "tsMenuEngineer");
            this.tsMenuEngineer.Click += new System.EventHandler(this.tsMenuEngineer_Click);
            // 
            // tsMenuCertify
            // 
            this.tsMenuCertify.Image = global::WeltaRia.Properties.Resources.XPCertify;
            this.tsMenuCertify.Name = "tsMenuCertify";
            resources.ApplyResources(this.tsMenuCertify, "tsMenuCertify");
            this.tsMenuCertify.Click += new System.EventHandler(this.tsMenuCertify_Click);
            // 
            // tsMenuContract
            // 
            this.tsMenuContract.Image = global::WeltaRia.Properties.Resources.XPContract;
            this.tsMenuContract.Name = "tsMenuContract";
            resources.ApplyResources(this.tsMenuContract, "tsMenuContract");
            this.tsMenuContract.Click += new System.EventHandler(this.tsMenuContract_Click);
            // 
            // tsMenuBooking
            // 
            this.tsMenuBooking.Image = global::WeltaRia.Properties.Resources.XPBooking;
            this.tsMenuBooking.Name = "tsMenuBooking";
            resources.ApplyResources(this.tsMenuBooking, "tsMenuBooking");
            this.tsMenuBooking.Click += new System.EventHandler(this.tsMenuBooking_Click);
            // 
            // tsMenuOrder
            // 
            this.tsMenuOrder.Image = global::WeltaRia.Properties.Resources.XPOrder;
            this.tsMenuOrder.Name = "tsMenuOrder";
            resources.ApplyResources(this.tsMenuOrder, "tsMenuOrder");
            this.tsMenuOrder.Click += new System.EventHandler(this.tsMenuOrder_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
            // 
            // tsMenuPrint
            // 
            this.tsMenuPrint.Image = global::WeltaRia.Properties.Resources.XPPrint;
            this.tsMenuPrint.Name = "tsMenuPrint";
            resources.ApplyResources(this.tsMenuPrint, "tsMenuPrint");
            this.tsMenuPrint.Click += new System.EventHandler(this.tsMenuPrint_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            resources.ApplyResources(this.toolStripSeparator3, "toolStripSeparator3");
            // 
            // tsMenuClose
            // 
            this.tsMenuClose.Name = "tsMenuClose";
            resources.ApplyResources(this.tsMenuClose, "tsMenuClose");
            this.tsMenuClose.Click += new System.EventHandler(this.tsMenuClose_Click);
            // 
            // tsMenuCloseAll
            // 
            this.tsMenuCloseAll.Name = "tsMenuCloseAll";
            resources.ApplyResources(this.tsMenuCloseAll, "tsMenuCloseAll");
            this.tsMenuCloseAll.Click += new System.EventHandler(this.tsMenuCloseAll_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // tsMenuCopyName
            // 
            this.tsMenuCopyName.Name = "tsMenuCopyName";
            resources.ApplyResources(this.tsMenuCopyName, "tsMenuCopyName");
            this.tsMenuCopyName.Click += new System.EventHandler(this.tsMenuCopyName_Click);
            // 
            // tsMenuCancelDownload
            // 
            resources.ApplyResources(this.tsMenuCancelDownload, "tsMenuCancelDownload");
            this.tsMenuCancelDownload.Name = "tsMenuCancelDownload";
            this.tsMenuCancelDownload.Click += new System.EventHandler(this.tsMenuCancelDownload_Click);
            // 
            // tpStart
            // 
            this.tpStart.AllowDrop = true;
            resources.ApplyResources(this.tpStart, "tpStart");
            this.tpStart.Name = "tpStart";
            this.tpStart.UseVisualStyleBackColor = true;
            // 
            // imageListQuoteTabIcons
            // 
            this.imageListQuoteTabIcons.ImageStream = ((ImageListStreamer)(resources.GetObject("imageListQuoteTabIcons.ImageStream")));
            this.imageListQuoteTabIcons.TransparentColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(128)))));
            this.imageListQuoteTabIcons.Images.SetKeyName(0, "XPDownload0.ico");
            this.imageListQuoteTabIcons.Images.SetKeyName(1, "XPDownload25.ico");
            this.imageListQuoteTabIcons.Images.SetKeyName(2, "XPDownload50.ico");
            this.imageListQuoteTabIcons.Images.SetKeyName(3, "XPDownload75.ico");
            this.imageListQuoteTabIcons.Images.SetKeyName(4, "XPDownloadComplete.ico");
            this.imageListQuoteTabIcons.Images.SetKeyName(5, "XPDownloadError.ico");
            // 
            // QuoteControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.m_tcQuoteLevel);
            this.Name = "QuoteControl";
            this.m_tcQuoteLevel.ResumeLayout(false);
            this.m_ContextMenuStrip.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        #region quote disposal

        /// <summary>
        /// m_bDisposed is set before anything else, so a preload that finishes afterwards disposes
        /// its control instead of publishing it. An alive preload thread is aborted, which surfaces
        /// as ThreadAbortException in CreateMasterControlThread. A published preloaded control is
        /// disposed only on the disposing path and only when components exists.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            this.m_bDisposed = true;
            if (this.m_oMasterControlPreloadThread != null && this.m_oMasterControlPreloadThread.IsAlive)
            {
                this.m_oMasterControlPreloadThread.Abort();
            }

            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();

                    if (m_oPreloadedMasterControl != null)
                    {
                        m_oPreloadedMasterControl.Dispose();
                    }
                }
            }
            base.Dispose(disposing);
        }

        #endregion

        /// <summary>
        /// Carries a MasterControl built on the calling thread together with the start delay in
        /// milliseconds into the worker thread.
        /// </summary>
        private class PreLoadMasterControlData
        {
            public PreLoadMasterControlData(MasterControl master, int delayTime)
            {
                this.Master = master;
                this.DelayTime = delayTime;
            }
            public MasterControl Master { get; private set; }
            public int DelayTime { get; private set; }
        }

        /// <summary>
        /// Refreshes the project tab of every open quote whose project matches, using the same ID,
        /// opportunity or name rule as CheckForAndGetOpenProject. Example: when quote A changes
        /// project 5, every other quote with ProjectID 5 is refreshed and A is not; when quoteID is
        /// Guid.Empty, A is refreshed too.
        /// </summary>
        public void OnProjectDataChanged(ProjectData project, Guid quoteID)
        {
            //refresh other projects in this quotecontrol
            foreach (MasterControl oMasterControl in m_oMasterControl.Values)
            {
                if ((project.ProjectID != -1 && oMasterControl.Quote.ProjectID == project.ProjectID) ||
                    ((m_oAppObject.AppConfig != null && m_oAppObject.AppConfig.ProjectLevelDataForOpportunities) ?
                    (oMasterControl.Quote.ProjectInfo.OpportunityID == project.OpportunityID) :
                    (oMasterControl.Quote.ProjectInfo.ProjectName == project.ProjectName)))
                {
                    //assert:  quoteid = Guid.Empty if this change was an edit, not open/close
                    //refresh everything but the quote that fired the change
                    if (quoteID == Guid.Empty || oMasterControl.Quote.QuotationID != quoteID)
                    {
                        oMasterControl.UpdateProjectTab(project);
                    }
                }
            }
        }

        #region Private Event Handlers

        /// <summary>
        /// Re-raises a MasterControl's request only when this control's event has a handler.
        /// </summary>
        private void OnDisplayPurchaseOrder(POLimitedInfo purchaseOrderInfo, bool forPaperwork)
        {
            if (DisplayPurchaseOrder != null)
                DisplayPurchaseOrder(purchaseOrderInfo, forPaperwork);
        }

        /// <summary>
        /// Re-raises a MasterControl's request only when this control's event has a handler.
        /// </summary>
        private void OnLoadPurchaseOrdersForQuote(string quoteNumber, POLimitedInfoList purchaseOrders)
        {
            if (this.LoadPurchaseOrdersForQuote != null)
                this.LoadPurchaseOrdersForQuote(quoteNumber, purchaseOrders);
        }

        #endregion

        #region Preload MasterControl Methods

        /// <summary>
        /// A fresh MasterControl is constructed here, on the calling thread, and passed in with the
        /// delay; the worker only builds its preloaded header. Each call replaces
        /// m_oMasterControlPreloadThread, so Dispose can abort only the latest thread.
        /// </summary>
        private void CreateMasterControlInBackgroundThread(ThreadPriority RunPriority, int MSToDelayStart)
        {
            ParameterizedThreadStart oThreadStart = new ParameterizedThreadStart(this.CreateMasterControlThread);
            this.m_oMasterControlPreloadThread = new Thread(oThreadStart);
            // The worker takes the application's current culture for both culture settings, so
            // text it prepares matches the UI language.
            this.m_oMasterControlPreloadThread.CurrentCulture = System.Windows.Forms.Application.CurrentCulture;
            this.m_oMasterControlPreloadThread.CurrentUICulture = System.Windows.Forms.Application.CurrentCulture;
            this.m_oMasterControlPreloadThread.Priority = RunPriority;
            this.m_oMasterControlPreloadThread.Name = "MasterControlPreloadThread";
            // A background thread does not keep the process alive on exit.
            this.m_oMasterControlPreloadThread.IsBackground = true;

            //Pass this so it can be aborted easily
            this.m_oMasterControlPreloadThread.Start(new PreLoadMasterControlData(new MasterControl(DisplayValidationErrors), MSToDelayStart));
        }

        /// <summary>
        /// Sleeps for the delay and then, unless a preload is already running, sets the running
        /// flag and looks for the main Form1 window. If it finds the window, it builds the
        /// preloaded header on that window's thread, marks the control to use it and publishes it
        /// under the lock. The flag is cleared in finally whatever happens.
        /// </summary>
        private void CreateMasterControlThread(object PreLoadMasterControlData)
        {
            MasterControl oPreloadMasterControl = null;
            PreLoadMasterControlData oData = (PreLoadMasterControlData)PreLoadMasterControlData;
            try
            {
                System.Threading.Thread.Sleep(oData.DelayTime);

                if (!m_bMasterControlPreloadRunning)
                {
                    m_bMasterControlPreloadRunning = true;
                    try
                    {
                        //Wait up to two second for the main dialog to show before invoking any UI functions.
                        Form oArtificialSMUI = null;
                        // Up to 5 tries with 400 ms pauses, about 2 s in all; if Form1 never
                        // appears, nothing is built.
                        for (int tries = 5; tries > 0; tries--)
                        {
                            foreach (Form oForm in System.Windows.Forms.Application.OpenForms)
                            {
                                if (oForm is WeltaRia.ClientApplication.Form1)
                                {
                                    oArtificialSMUI = oForm;
                                    break;
                                }
                            }

                            if (oArtificialSMUI != null)
                            {
                                break;
                            }
                            else
                            {
                                System.Threading.Thread.Sleep(400);
                            }
                        }

                        if (oArtificialSMUI != null && !this.m_bDisposed)
                        {
                            oPreloadMasterControl = oData.Master;
                            // Control.Invoke runs each call on the thread that owns the form and
                            // blocks until it returns, so the header's UI parts are created there
                            // rather than on this worker.
                            oArtificialSMUI.Invoke(new MethodInvoker(oPreloadMasterControl.PreloadBaseQuoteHeader));
                            oArtificialSMUI.Invoke(new MethodInvoker(oPreloadMasterControl.PreloadedBaseQuoteHeader.RecreateTabStripPanel));

                            //When this flag is true, it causes the PreloadedBaseQuoteHeader to be used
                            //the first time MasterControl.Initialize is called.  The same 
                            //PreloadedBaseQuoteHeader is then not used after the first time.
                            oPreloadMasterControl.UsePreloadedQuoteHeader = true;

                            lock (m_oMasterControlPreloadLock)
                            {
                                // Checked again under the lock because Dispose may have run while
                                // the header was being built.
                                if (this.m_bDisposed)
                                {
                                    oPreloadMasterControl.Dispose();
                                    oPreloadMasterControl = null;
                                }
                                else
                                {
                                    m_oPreloadedMasterControl = oPreloadMasterControl;
                                }
                            }
                        }
                    }
                    finally
                    {
                        // Cleared even after an exception, so AddQuoteTab's wait loop does not run
                        // into its 2 s limit.
                        m_bMasterControlPreloadRunning = false;
                    }
                }
            }
            catch (ThreadAbortException)
            {
                // The runtime raises the ThreadAbortException again at the end of this block. The
                // disposal here covers only a control that was not yet published.
                if (oPreloadMasterControl != null && oPreloadMasterControl != m_oPreloadedMasterControl)
                {
                    try
                    {
                        oPreloadMasterControl.Dispose();
                    }
                    catch { }
                    oPreloadMasterControl = null;
                }
                //this thread abort is ok, dont log it
            }
            catch (Exception ex)
            {
                if (oPreloadMasterControl != null && oPreloadMasterControl != m_oPreloadedMasterControl)
                {
                    try
                    {
                        oPreloadMasterControl.Dispose();
                    }
                    catch { }
                    oPreloadMasterControl = null;
                }
                #region Logging
                try
                {
                    // Other failures are logged after the unpublished control is disposed; a
                    // failure while logging is swallowed.
                    ErrorLogging.WriteToErrorLog(ex);
                }
                catch { }
                #endregion
            }
        }
        #endregion
    }
}
