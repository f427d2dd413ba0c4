/*
 * Hosts one of three project views (a standard tree, a manufacturer tree or a grid) inside a
 * panel, and relays every action from that view to the host as this control's own events.
 * Initialize disposes any earlier view, picks a new one from the user's manufacturer flag and the
 * grid setting (a config flag or a security right), and wires its events to the proxy methods
 * here. Most other public methods depend on Initialize having run, since they read the stored
 * application object and call the view it created. Those methods repeat the same flag tests to
 * route each call, and a security right can switch most view updates off. The find-quote path
 * restores archived quotes, imports found ones through the ImportQuotes event, and then selects
 * them while counting against an open-quote limit tracked in m_lOpenQuotes.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.RemoteDataAccessSQL;
using ZALDETIA.QuoteManagement;
using ZALDETIA.CenterpointUI;
using WeltaRia.ProgrammingPoints;
using WeltaRia.CenterpointResources;
using QuoteInfo = ZALDETIA.IDataAccess.QuoteInfo;

namespace WeltaRia
{
    /// <summary>
    /// A user control with two buttons above a panel; the panel holds whichever project view
    /// Initialize builds. Every action from that view arrives at a proxy method in this class and
    /// leaves as one of the events below, so the host never subscribes to the view directly.
    /// </summary>
    public class ProjectControl : UserControl
    {
        #region "Events, Constructor, and Destructor"

        /// <summary>
        /// Each event below is raised only after a null check, so with no subscriber an action is
        /// dropped and the bool-returning proxies report false. Most are forwarded from the active
        /// view; ViewQuotesWithErrors, ImportQuotes and AddTabForArchivedQuote are raised by this
        /// control's own button and find-quote code.
        /// </summary>
        public event OnViewQuotesWithErrorsHandler ViewQuotesWithErrors;
        public event OnSelectedQuoteHandler SelectedQuote;
        public event OnDeleteQuoteHandler DeleteQuote;
        public event OnCopyQuoteHandler CopyQuote;
        public event OnCreateAlternateHandler CreateAlternate;
        public event OnUpdatePKHandler UpdatePK;
        public event OnUpdatePriceHandler UpdatePrice;
        public event OnUpdateDPRatingsHandler UpdateDPRatings;
        public event OnCreateNewQuoteHandler CreateQuote;
        public event OnCreateNewPurchaseOrderHandler CreatePurchaseOrder;
        public event OnDeleteQuoteErrorHandler DeleteQuoteError;
        public event OnDeleteQuotesFromTreeHandler DeleteQuotesFromTree;
        public event OnSetQuoteFlagHandler SetQuoteFlag;
        public event OnClearQuoteFlagHandler ClearQuoteFlag;
        public event OnImportQuotesHandler ImportQuotes;
        public event OnViewQuoteXMLHandler ViewQuoteXML;
        public event OnResetQuoteLockHandler ResetQuoteLock;
        public event OnResetQuoteLastUpdateHandler ResetQuoteLastUpdate;
        public event OnRenameProjectHandler RenameProject;
        public event OnPrintQuoteHandler PrintQuote;
        public event OnSetQuoteCancelledStatusHandler SetQuoteCancelledStatus;
        public event OnSetQuoteReadOnlyHandler SetQuoteReadOnly;
        public event OnRemoveCertifyHandler RemoveCertify;
        public event OnDownloadQuoteHandler DownloadQuote;
        public event OnForecastClickedHandler ForecastClicked;
        public event OnRevertToActiveHandler RevertToActiveClicked;
        public event OnCustomProcessHandler CustomProcessClicked;
        public event OnOpportunityHandler OpportunityClicked;
        public event OnCreateCredit CreateCreditClicked;
        public event OnOpenForReturn OpenForReturnClicked;
        public event OnRefreshContractFolder UpdateContractFolder;
        public event OnRefreshPendingFolder UpdatePendingFolder;
        public event OnCancelProjectFolderUpdate CancelProjectFolderUpdate;
        /// <summary>
        /// Reuses the pending-folder delegate type, since both are parameterless calls that return
        /// a success flag.
        /// </summary>
        public event OnRefreshPendingFolder UpdatePendingChangeOrderFolder;
        public event OnCreateContractAdjustment CreateContractAdjustmentClicked;
        public event OnViewManufacturingDetails ViewManufacturingDetails;
        /// <summary>
        /// Raised only for quotes that the IsQuoteOpen event reports as open; see
        /// OnUpdateAfterCopyLines.
        /// </summary>
        public event OnUpdateAfterCopy Form_UpdateAfterCopy;
        /// <summary>
        /// Answers the views' question of whether a quote is open; with no subscriber the answer is
        /// false, which also blocks Form_UpdateAfterCopy.
        /// </summary>
        public event OnIsQuoteOpen IsQuoteOpen;
        public event OnCreateServiceOrder CreateServiceOrderClicked;
        public event OnAddTemplateOption AddTemplateOptionClicked;
        public event OnCreateNewQuoteFromQuoteHandler CreateNewQuoteFromQuote;
        public event OnAddTabForArchivedQuote AddTabForArchivedQuote;
        public event OnLoadChildQuotesForTree LoadChildQuotesForTree;
        /// <summary>
        /// Raised from OnViewProject after the project dialog closes with OK and reports changes;
        /// GetOpenProject, on the next line, lets the host return different project data for a
        /// project, and OnViewProject also uses it to decide whether to release the project.
        /// </summary>
        public event ProjectData.OnProjectDataChangedHandler ProjectDataChanged;
        public event ProjectData.OnGetOpenProjectHandler GetOpenProject;
        public event OnShipOrder ShipOrderClicked;
        public event OnRefreshQuoteShellFolder UpdateQuoteShellFolder;
        public event OnCloseQuote CloseQuote;
        public event OnCustomMenuItemHandler CustomMenuItemClicked;
        public event OnCreateTemplate CreateQuoteFromTemplate;

        /// <summary>
        /// Copied from the user in Initialize; it chooses between the manufacturer view family and
        /// the standard tree, and many public methods do nothing or return empty results for one of
        /// the two families.
        /// </summary>
        bool fIsManufacturer;

        /// <summary>
        /// True while the host reads messages in a batch; with ReadMessagesInBatches set it
        /// suppresses per-quote refreshes in UpdateQuote until SetMessageBatchMode turns it off and
        /// a full refresh runs.
        /// </summary>
        bool m_bBatchMessageMode;
        /// <summary>
        /// Set in Initialize from the HideProjectTree security right. When true, refresh, select
        /// and archived-list calls to the view are skipped, although the view is still created and
        /// shown.
        /// </summary>
        bool m_bDisableUpdates;

        //.-----------------------------------------------------------------------
        // Summary:
        //   Initializes an instance of the ProjectControl class.
        //
        // Parameters:
        //   N/A
        //
        // Returns:
        //   N/A
        //
        //.-----------------------------------------------------------------------
        public ProjectControl()
        {
            // Builds only the buttons and the empty panel; no project view exists until Initialize
            // runs.
            InitializeComponent();
            // Holds every quote passed to AddOpenQuote and not yet removed; FindQuote compares its
            // count with the open-quote limit.
            m_lOpenQuotes = new List<clsQuotation>();
        }

        //.-----------------------------------------------------------------------
        // Summary:
        //   Cleans up any resources used by the ProjectControl class.
        //
        // Parameters:
        //   [in] disposing: true to release both managed and unmanaged resources;
        //     false to release only unmanaged resources.
        //
        // Returns:
        //   N/A
        //
        //.-----------------------------------------------------------------------
        protected override void Dispose(bool disposing)
        {
            // The manufacturer tree exposes static events, so its subscriptions keep a reference
            // to this instance past disposal unless they are removed here; removing them also
            // clears the shared flag so that a later instance subscribes again.
            if (disposing && this.projectControlTreeMfr1 != null)
            {
                RemoveEventsForProjectControlTreeMfr();
            }
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        //.-----------------------------------------------------------------------
        // Summary:
        //   Passes a quote to the ProjectControlTreeMfr or ProjectControlMfr for it
        //   to add to the tree so that any encounterd collapsing of the tree will
        //   still display newly opened quotes.
        //
        // Parameters:
        //   [in]  Quote
        //
        // Returns:
        //   N/A
        //
        //.-----------------------------------------------------------------------
        //PAS-1010
        public void AddOpenQuote(clsQuotation oQuote)
        {
            // The quote is kept locally for the open-limit count and then handed to every view
            // that exists; after Initialize only one does, because Initialize disposes the others.
            // Duplicates are not checked, so adding the same quote twice counts it twice against
            // the limit.
            this.m_lOpenQuotes.Add(oQuote);
            if (this.projectControlTree1 != null)
            {
                this.projectControlTree1.AddOpenQuote(oQuote);
            }
            if (this.projectControlTreeMfr1 != null)
            {
                this.projectControlTreeMfr1.AddOpenQuote(oQuote);
            }
            if (this.projectControlGrid1 != null)
            {
                this.projectControlGrid1.AddOpenQuote(oQuote);
            }
        }

        //.-----------------------------------------------------------------------
        // Summary:
        //   Passes a quote to the ProjectControlTreeMfr or ProjectControlMfr for it
        //   to remove to the tree so that any quotes that were closed do not show
        //   up in the recent quotes list.
        //
        // Parameters:
        //   [in]  Quote
        //
        // Returns:
        //   N/A
        //PAS-1010
        public void RemoveOpenQuote(clsQuotation oQuote)
        {
            // A null quote skips the local list but is still passed on to the views' own
            // RemoveOpenQuote. List.Remove drops only the first matching entry, so a quote that
            // was added twice stays counted once.
            if (oQuote != null)
            {
                // Remove from the list of open quotes that have not been confirmed saved.
                m_lOpenQuotes.Remove(oQuote);
            }

            if (this.projectControlTree1 != null)
            {
                this.projectControlTree1.RemoveOpenQuote(oQuote);
            }
            if (this.projectControlTreeMfr1 != null)
            {
                this.projectControlTreeMfr1.RemoveOpenQuote(oQuote);
            }
            if (this.projectControlGrid1 != null)
            {
                this.projectControlGrid1.RemoveOpenQuote(oQuote);
            }
        }

        /// <summary>
        /// Only the grid keeps view settings; with a tree view active the call does nothing.
        /// </summary>
        public void SaveCurrentViewSettings( bool saveSorting )
        {
            if ( this.projectControlGrid1 != null )
            {
                this.projectControlGrid1.SaveCurrentViewSettings( saveSorting );
            }
        }

        /// <summary>
        /// Returns true without doing anything for manufacturers. Otherwise the grid handles the
        /// cancel when it exists and the standard tree is used in its place, so one of them must
        /// have been created by Initialize.
        /// </summary>
        public bool CancelAllProjectFolderUpdates()
        {
            bool fOK = true;

            if (fIsManufacturer)
            {
                return true;
            }

            if (this.projectControlGrid1 != null)
            {
                fOK = this.projectControlGrid1.CancelAllProjectFolderUpdates();
            }
            else
            {
                fOK = this.projectControlTree1.CancelAllProjectFolderUpdates();
            }

            return fOK;
        }

        /// <summary>
        /// Only the standard tree refreshes the quote-shell folder at login; grid and manufacturer
        /// views are left alone.
        /// </summary>
        public void UpdateQuoteShellFolderOnLogin()
        {
            if (this.projectControlTree1 != null)
            {
                this.projectControlTree1.UpdateQuoteShellFolderOnLogin();
            }
        }

        //~.-----------------------------------------------------------------------
        // Summary:
        //   Performs any neccessary initialization of the project control
        //
        // Parameters:
        //   [in] ZALDETIAAppObject oAO: A reference to the active clsApplicationObject
        //   [in] SimpleQuoteOperations oSQO
        //
        // Returns:
        //   N/A
        //
        //.-----------------------------------------------------------------------
        public void Initialize(clsApplicationObject oAO, SimpleQuoteOperations oSQO, bool FindQuoteVisible, 
                               bool ShowErrorsOnly, ProgrammingPoints.AProgrammingPoints programmingPoints)
        {
            // Stores the application object that later methods read for configuration and security
            // checks; those methods depend on this call having run first.
            fIsManufacturer = oAO.User.Manufacturer;
            AppObject = oAO;
            m_bDisableUpdates = AppObject.User.ValidateSecurity("HideProjectTree");

            //in a metabatch installation the message mode gets stuck. reset it
            m_bBatchMessageMode = false;

            // Tears down any view left from an earlier call. Each one is removed from the panel,
            // unsubscribed and disposed before a new one is built, so repeated calls leave a
            // single view with a single set of handlers.
            if (this.projectControlTreeMfr1 != null)
            {
                this.pnlTree.Controls.Remove(this.projectControlTreeMfr1);
                // Besides detaching the static handlers, this resets the shared subscription flag,
                // which lets the block further down subscribe again for the new manufacturer tree.
                RemoveEventsForProjectControlTreeMfr();
                this.projectControlTreeMfr1.Dispose();
                this.projectControlTreeMfr1 = null;
            }

            if (this.projectControlGrid1 != null)
            {
                this.pnlTree.Controls.Remove(projectControlGrid1);
                RemoveEventsForProjectControlGrid(projectControlGrid1);
                projectControlGrid1.Dispose();
                projectControlGrid1 = null;
            }

            if (this.projectControlTree1 != null)
            {
            
                this.pnlTree.Controls.Remove(this.projectControlTree1);
                RemoveEventsForProjectControlTree(projectControlTree1);
                this.projectControlTree1.Dispose();
                this.projectControlTree1 = null;
            }

            if (fIsManufacturer)
            {
                // The grid is chosen when either the configuration flag or the user's
                // UseGridBasedProjectTree right is set. Later methods repeat this same test to
                // find the view, so the test must give the same answer as it did here, or they
                // would call a view field that is null.
                if (oAO.AppConfig.UseGridBasedProjectTree || oAO.User.ValidateSecurity("UseGridBasedProjectTree"))
                {
                    CreateProjectControlGrid(oAO, oSQO, FindQuoteVisible, ShowErrorsOnly, programmingPoints);
                }
                else
                {
                    // Layout values match the other two views: fill the panel, a fixed starting
                    // size and the same tab index.
                    this.projectControlTreeMfr1 = new ProjectControlTreeMfr();
                    this.projectControlTreeMfr1.Dock = System.Windows.Forms.DockStyle.Fill;
                    this.projectControlTreeMfr1.Name = "projectControlTreeMfr1";
                    this.projectControlTreeMfr1.Size = new System.Drawing.Size(224, 312);
                    this.projectControlTreeMfr1.TabIndex = 5;

                    this.pnlTree.Controls.Add(this.projectControlTreeMfr1);

                    //add events to static object (i hate this method) only if the class hasnt already been instantiated
                    if (!m_bManufactLoaded)
                    {
                        // ProjectControlTreeMfr events are static and the guard flag is static
                        // too, so only one ProjectControl at a time holds these subscriptions; a
                        // second instance initialized while the flag is set gets no
                        // manufacturer-tree events.
                        ProjectControlTreeMfr.SelectedQuote += new ProjectControlTreeMfr.OnSelectedQuoteHandler(OnSelectedQuote);
                        ProjectControlTreeMfr.DeleteQuote += new ProjectControlTreeMfr.OnDeleteQuoteHandler(OnDeleteQuote);
                        ProjectControlTreeMfr.CreateQuote += new ProjectControlTreeMfr.OnCreateNewQuoteHandler(OnCreateQuote);
                        ProjectControlTreeMfr.CreatePurchaseOrder += new ProjectControlTreeMfr.OnCreateNewPurchaseOrderHandler(OnCreatePurchaseOrder);
                        ProjectControlTreeMfr.UpdatePK += new ProjectControlTreeMfr.OnUpdatePKHandler(OnUpdatePK);
                        ProjectControlTreeMfr.UpdatePrice += new ProjectControlTreeMfr.OnUpdatePriceHandler(OnUpdatePrice);
                        ProjectControlTreeMfr.UpdateDPRatings += new ProjectControlTreeMfr.OnUpdateDPRatingsHandler(OnUpdateDPRatings);
                        ProjectControlTreeMfr.CopyQuote += new ProjectControlTreeMfr.OnCopyQuoteHandler(OnCopyQuote);
                        ProjectControlTreeMfr.CreateAlternate += new ProjectControlTreeMfr.OnCreateAlternateHandler(OnCreateAlternate);
                        ProjectControlTreeMfr.DeleteQuoteError += new ProjectControlTreeMfr.OnDeleteQuoteErrorHandler(OnDeleteQuoteError);
                        ProjectControlTreeMfr.SetQuoteFlag += new ProjectControlTreeMfr.OnSetQuoteFlagHandler(OnSetQuoteFlag);
                        ProjectControlTreeMfr.ClearQuoteFlag += new ProjectControlTreeMfr.OnClearQuoteFlagHandler(OnClearQuoteFlag);
                        ProjectControlTreeMfr.ViewQuoteXML += new ProjectControlTreeMfr.OnViewQuoteXMLHandler(OnViewQuoteXML);
                        ProjectControlTreeMfr.ResetQuoteLastUpdate += new ProjectControlTreeMfr.OnResetQuoteLastUpdateHandler(OnResetQuoteLastUpdate);
                        ProjectControlTreeMfr.ResetQuoteLock += new ProjectControlTreeMfr.OnResetQuoteLockHandler(OnResetQuoteLock);
                        ProjectControlTreeMfr.PrintQuote += new ProjectControlTreeMfr.OnPrintQuoteHandler(OnPrintQuote);
                        ProjectControlTreeMfr.SetQuoteCancelledStatus += new ProjectControlTreeMfr.OnSetQuoteCancelledStatusHandler(OnSetQuoteCancelledStatus);
                        ProjectControlTreeMfr.SetQuoteReadOnly += new ProjectControlTreeMfr.OnSetQuoteReadOnlyHandler(OnSetReadOnly);
                        ProjectControlTreeMfr.RemoveCertify += new ProjectControlTreeMfr.OnRemoveCertifyHandler(OnRemoveCertify);
                        ProjectControlTreeMfr.ForecastClicked += new ProjectControlTreeMfr.OnForecastingHandler(OnForecastClicked);
                        ProjectControlTreeMfr.RevertToActiveClicked += new ProjectControlTreeMfr.OnRevertToActiveHandler(OnRevertToActiveClicked);
                        ProjectControlTreeMfr.CustomProcessClicked += new ProjectControlTreeMfr.OnCustomProcessHandler(OnCustomProcessClicked);
                        ProjectControlTreeMfr.CreateCreditClicked += new ProjectControlTreeMfr.OnCreateCredit(OnCreateCreditClick);
                        ProjectControlTreeMfr.OpenForReturnClicked += new ProjectControlTreeMfr.OnOpenForReturn(OnOpenForReturnClick);
                        ProjectControlTreeMfr.CreateContractAdjustmentClicked += new ProjectControlTreeMfr.OnCreateContractAdjustment(OnCreateContractAdjustmentClick);
                        ProjectControlTreeMfr.ViewManufacturingDetails += new ProjectControlTreeMfr.OnViewManufacturingDetails(OnViewManufacturingDetailsClick);
                        ProjectControlTreeMfr.Form_UpdateAfterCopy += new ProjectControlTreeMfr.OnUpdateAfterCopy(OnUpdateAfterCopyLines);
                        ProjectControlTreeMfr.IsQuoteOpen += new ProjectControlTreeMfr.OnIsQuoteOpen(OnIsExistingQuoteOpen);
                        ProjectControlTreeMfr.CreateServiceOrderClicked += new ProjectControlTreeMfr.OnCreateServiceOrder(OnCreateServiceOrderClick);
                        ProjectControlTreeMfr.AddTemplateOptionClicked += new ProjectControlTreeMfr.OnAddTemplateOption(OnAddTemplateOptionClicked);
                        ProjectControlTreeMfr.CreateNewQuoteFromQuote += new ProjectControlTreeMfr.OnCreateNewQuoteFromQuoteHandler(OnCreateNewQuoteFromQuote);
                        ProjectControlTreeMfr.ViewProjectInfo += new ProjectControlTreeShared.ViewProjectInfoHandler(OnViewProject);
                        ProjectControlTreeMfr.ShipOrderClicked += new ProjectControlTreeMfr.OnShipOrder(OnShipOrderClicked);
                        ProjectControlTreeMfr.CloseQuote += new ProjectControlTreeMfr.OnCloseQuote(OnCloseOpenQuote);
                        ProjectControlTreeMfr.CustomMenuItemClicked += new ProjectControlTreeMfr.OnCustomMenuItemHandler(OnCustomMenuItemClick);

                        m_bManufactLoaded = true;
                    }

                    // The tree is initialized only after it is in the panel and its events are
                    // wired, so anything it raises during its own set-up already reaches the
                    // proxies.
                    this.projectControlTreeMfr1.Initialize(oAO, oSQO, programmingPoints);
                }
            }
            else if (oAO.AppConfig.UseGridBasedProjectTree || oAO.User.ValidateSecurity("UseGridBasedProjectTree"))
            {
                 CreateProjectControlGrid(oAO, oSQO, FindQuoteVisible, ShowErrorsOnly, programmingPoints);
            }
            else
            {      
                // Standard tree for non-manufacturer users without the grid setting; unlike the
                // manufacturer tree, its events belong to the instance.
                this.projectControlTree1 = new ProjectControlTree();
                this.projectControlTree1.Dock = System.Windows.Forms.DockStyle.Fill;
                this.projectControlTree1.Name = "projectControlTree1";
                this.projectControlTree1.Size = new System.Drawing.Size(224, 312);
                this.projectControlTree1.TabIndex = 5;

                this.pnlTree.Controls.Add(this.projectControlTree1);

                // Wires the tree-only events as well: rename, folder refresh and cancel,
                // quote-shell folder, and loading child quotes, each routed to a proxy that
                // forwards to this control's events.
                this.projectControlTree1.SelectedQuote += new ProjectControlTree.OnSelectedQuoteHandler(OnSelectedQuote);
                this.projectControlTree1.DeleteQuotesFromTree += new ProjectControlTree.OnDeleteQuotesFromTreeHandler(OnDeleteQuotesFromTree);
                this.projectControlTree1.CopyQuote += new ProjectControlTree.OnCopyQuoteHandler(OnCopyQuote);
                this.projectControlTree1.CreateAlternate += new ProjectControlTree.OnCreateAlternateHandler(OnCreateAlternate);
                this.projectControlTree1.CreateQuote += new ProjectControlTree.OnCreateNewQuoteHandler(OnCreateQuote);
                this.projectControlTree1.CreatePurchaseOrder += new ProjectControlTree.OnCreateNewPurchaseOrderHandler(OnCreatePurchaseOrder);
                this.projectControlTree1.UpdatePK += new ProjectControlTree.OnUpdatePKHandler(OnUpdatePK);
                this.projectControlTree1.UpdatePrice += new ProjectControlTree.OnUpdatePriceHandler(OnUpdatePrice);
                this.projectControlTree1.UpdateDPRatings += new ProjectControlTree.OnUpdateDPRatingsHandler(OnUpdateDPRatings);
                this.projectControlTree1.DeleteQuoteError += new ProjectControlTree.OnDeleteQuoteErrorHandler(OnDeleteQuoteError);
                this.projectControlTree1.SetQuoteFlag += new ProjectControlTree.OnSetQuoteFlagHandler(OnSetQuoteFlag);
                this.projectControlTree1.ClearQuoteFlag += new ProjectControlTree.OnClearQuoteFlagHandler(OnClearQuoteFlag);
                this.projectControlTree1.ViewQuoteXML += new ProjectControlTree.OnViewQuoteXMLHandler(OnViewQuoteXML);
                this.projectControlTree1.RenameProject += new ProjectControlTree.OnRenameProjectHandler(OnRenameProject);
                this.projectControlTree1.PrintQuote += new ProjectControlTree.OnPrintQuoteHandler(OnPrintQuote);
                this.projectControlTree1.SetQuoteCancelledStatus += new ProjectControlTree.OnSetQuoteCancelledStatusHandler(OnSetQuoteCancelledStatus);
                this.projectControlTree1.RemoveCertify += new ProjectControlTree.OnRemoveCertifyHandler(OnRemoveCertify);
                this.projectControlTree1.DownloadQuote += new ProjectControlTree.OnDownloadQuoteHandler(OnDownloadQuote);
                this.projectControlTree1.ForecastClicked += new ProjectControlTree.OnForecastingHandler(OnForecastClicked);
                this.projectControlTree1.RevertToActiveClicked += new ProjectControlTree.OnRevertToActiveHandler(OnRevertToActiveClicked);
                this.projectControlTree1.CustomProcessClicked += new ProjectControlTree.OnCustomProcessHandler(OnCustomProcessClicked);
                this.projectControlTree1.OpportunityClicked += new ProjectControlTree.OnOpportunityHandler(OnOpportunityClicked);
                this.projectControlTree1.UpdateContractFolder += new ProjectControlTree.OnRefreshContractFolder(projectControlTree1_UpdateContractFolder);
                this.projectControlTree1.UpdatePendingFolder += new ProjectControlTree.OnRefreshPendingFolder(projectControlTree1_UpdatePendingFolder);
                this.projectControlTree1.UpdatePendingChangeOrderFolder += new ProjectControlTree.OnRefreshPendingFolder(projectControlTree1_UpdatePendingChangeOrderFolder);
                this.projectControlTree1.CancelProjectTreeFolderUpdate += new ProjectControlTree.OnCancelProjectTreeFolderUpdate(projectControlTree1_CancelProjectTreeUpdate);
                this.projectControlTree1.UpdateQuoteShellFolder += new ProjectControlTree.OnRefreshQuoteShellFolder(projectControlTree1_UpdateQuoteShellFolder);
                this.projectControlTree1.Form_UpdateAfterCopy += new ProjectControlTree.OnUpdateAfterCopy(OnUpdateAfterCopyLines);
                this.projectControlTree1.IsQuoteOpen += new ProjectControlTree.OnIsQuoteOpen(OnIsExistingQuoteOpen);
                this.projectControlTree1.CreateServiceOrderClicked += new ProjectControlTree.OnCreateServiceOrder(OnCreateServiceOrderClick);
                this.projectControlTree1.CreateNewQuoteFromQuote += new ProjectControlTree.OnCreateNewQuoteFromQuoteHandler(OnCreateNewQuoteFromQuote);
                this.projectControlTree1.LoadChildQuotesForTree += new ProjectControlTree.OnLoadChildQuotesForTree(OnLoadChildQuotesForTreeExpand);
                this.projectControlTree1.ViewProjectInfo += new ProjectControlTreeShared.ViewProjectInfoHandler(OnViewProject);
                this.projectControlTree1.CustomMenuItemClicked += new ProjectControlTree.OnCustomMenuItemHandler(OnCustomMenuItemClick);
                this.projectControlTree1.AddTemplateOptionClicked += new ProjectControlTree.OnAddTemplateOption(OnAddTemplateOptionClicked);
                // This tree receives the ShowErrorsOnly flag, which the manufacturer tree's
                // Initialize does not take.
                this.projectControlTree1.Initialize(oAO, oSQO, ShowErrorsOnly, programmingPoints);
            }

            // Makes the selected view visible and brings it to the front of the panel, hiding any
            // other view that still exists.
            if (fIsManufacturer)
            {
                if (oAO.AppConfig.UseGridBasedProjectTree || oAO.User.ValidateSecurity("UseGridBasedProjectTree"))
                {
                    if (projectControlGrid1 != null)
                    {
                        projectControlGrid1.Visible = true;
                        projectControlGrid1.BringToFront();
                    }
                }
                else
                {
                    if (this.projectControlTreeMfr1 != null)
                    {
                        this.projectControlTreeMfr1.Visible = true;
                        this.projectControlTreeMfr1.BringToFront();
                    }

                    if (this.projectControlTree1 != null)
                    {
                        this.projectControlTree1.Visible = false;
                    }

                    if (projectControlGrid1 != null)
                    {
                        projectControlGrid1.Visible = false;
                    }
                }
            }
            else if (oAO.AppConfig.UseGridBasedProjectTree || oAO.User.ValidateSecurity("UseGridBasedProjectTree"))
            {
                if (projectControlGrid1 != null)
                {
                    projectControlGrid1.Visible = true;
                    projectControlGrid1.BringToFront();
                }
            }
            else
            {
                if (this.projectControlTree1 != null)
                {
                    this.projectControlTree1.Visible = true;
                    this.projectControlTree1.BringToFront();
                }

                if (this.projectControlTreeMfr1 != null)
                {
                    this.projectControlTreeMfr1.Visible = false;
                }

                if (projectControlGrid1 != null)
                {
                    projectControlGrid1.Visible = false;
                }
            }


            // When find-quote is not wanted both buttons are hidden; the next check then decides
            // button2 again and can make it visible.
            if (!FindQuoteVisible)
            {
                //find quote has been deprecated, from the remote toolbar. its replacement can be found within the quote.
                this.button2.Visible = false;
                this.button1.Visible = false;
            }

            // This check sets button2's final visibility whatever the block above did: hidden when
            // the new toolbar find button is configured or the HideFindQuote right is set,
            // otherwise shown.
            if (oAO.AppConfig.ShowNewToolbarFindQuoteButton || oAO.User.ValidateSecurity("HideFindQuote"))
            {
                //find quote has been deprecated, from the remote toolbar. its replacement can be found within the quote.
                this.button2.Visible = false;
            }else
            {
                this.button2.Visible= true;                    
            }

            //VendorMode 
            if(oAO.VendorMode)
            {//  find quote is done by class method not remote object. FindQuote is Disabled
                // In vendor mode the find button can stay visible but is disabled.
                this.button2.Enabled=false;
            }

            // The button captions loaded from the resources are used as format strings, with the
            // configured singular quote name as argument zero.
            this.button1.Text = string.Format(this.button1.Text, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
            this.button2.Text = string.Format(this.button2.Text, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
        }

        /// <summary>
        /// Builds the grid view, adds it to the panel and wires every grid event to its proxy
        /// before calling the grid's Initialize. It serves both manufacturer and standard users
        /// when the grid setting is on, so the grid carries the actions of both trees, such as
        /// single and multi-quote delete, download and read-only.
        /// </summary>
        private void CreateProjectControlGrid(clsApplicationObject oAO, SimpleQuoteOperations oSQO, bool FindQuoteVisible, bool ShowErrorsOnly, ProgrammingPoints.AProgrammingPoints programmingPoints)
        {
            projectControlGrid1 = new ProjectControlGrid();
            projectControlGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            projectControlGrid1.Name = "projectControlGrid1";
            projectControlGrid1.Size = new System.Drawing.Size(224, 312);
            projectControlGrid1.TabIndex = 5;

            this.pnlTree.Controls.Add(this.projectControlGrid1);

            projectControlGrid1.SelectedQuote += new ProjectControlGrid.OnSelectedQuoteHandler(OnSelectedQuote);
            projectControlGrid1.DeleteQuote += new ProjectControlGrid.OnDeleteQuoteHandler(OnDeleteQuote);
            projectControlGrid1.DeleteQuotesFromTree += new ProjectControlGrid.OnDeleteQuotesFromTreeHandler(OnDeleteQuotesFromTree);
            projectControlGrid1.CopyQuote += new ProjectControlGrid.OnCopyQuoteHandler(OnCopyQuote);
            projectControlGrid1.CreateAlternate += new ProjectControlGrid.OnCreateAlternateHandler(OnCreateAlternate);
            projectControlGrid1.CreateQuote += new ProjectControlGrid.OnCreateNewQuoteHandler(OnCreateQuote);
            projectControlGrid1.CreatePurchaseOrder += new ProjectControlGrid.OnCreateNewPurchaseOrderHandler(OnCreatePurchaseOrder);
            projectControlGrid1.UpdatePK += new ProjectControlGrid.OnUpdatePKHandler(OnUpdatePK);
            projectControlGrid1.UpdatePrice += new ProjectControlGrid.OnUpdatePriceHandler(OnUpdatePrice);
            projectControlGrid1.UpdateDPRatings += new ProjectControlGrid.OnUpdateDPRatingsHandler(OnUpdateDPRatings);
            projectControlGrid1.DeleteQuoteError += new ProjectControlGrid.OnDeleteQuoteErrorHandler(OnDeleteQuoteError);
            projectControlGrid1.SetQuoteFlag += new ProjectControlGrid.OnSetQuoteFlagHandler(OnSetQuoteFlag);
            projectControlGrid1.ClearQuoteFlag += new ProjectControlGrid.OnClearQuoteFlagHandler(OnClearQuoteFlag);
            projectControlGrid1.ViewQuoteXML += new ProjectControlGrid.OnViewQuoteXMLHandler(OnViewQuoteXML);
            projectControlGrid1.PrintQuote += new ProjectControlGrid.OnPrintQuoteHandler(OnPrintQuote);
            projectControlGrid1.SetQuoteCancelledStatus += new ProjectControlGrid.OnSetQuoteCancelledStatusHandler(OnSetQuoteCancelledStatus);
            projectControlGrid1.RemoveCertify += new ProjectControlGrid.OnRemoveCertifyHandler(OnRemoveCertify);
            projectControlGrid1.DownloadQuote += new ProjectControlGrid.OnDownloadQuoteHandler(OnDownloadQuote);
            projectControlGrid1.ForecastClicked += new ProjectControlGrid.OnForecastingHandler(OnForecastClicked);
            projectControlGrid1.RevertToActiveClicked += new ProjectControlGrid.OnRevertToActiveHandler(OnRevertToActiveClicked);
            projectControlGrid1.CustomProcessClicked += new ProjectControlGrid.OnCustomProcessHandler(OnCustomProcessClicked);
            projectControlGrid1.OpportunityClicked += new ProjectControlGrid.OnOpportunityHandler(OnOpportunityClicked);
            projectControlGrid1.Form_UpdateAfterCopy += new ProjectControlGrid.OnUpdateAfterCopy(OnUpdateAfterCopyLines);
            projectControlGrid1.IsQuoteOpen += new ProjectControlGrid.OnIsQuoteOpen(OnIsExistingQuoteOpen);
            projectControlGrid1.CreateServiceOrderClicked += new ProjectControlGrid.OnCreateServiceOrder(OnCreateServiceOrderClick);
            projectControlGrid1.CreateNewQuoteFromQuote += new ProjectControlGrid.OnCreateNewQuoteFromQuoteHandler(OnCreateNewQuoteFromQuote);
            projectControlGrid1.CreateContractAdjustmentClicked += new ProjectControlGrid.OnCreateContractAdjustment(OnCreateContractAdjustmentClick);
            projectControlGrid1.AddTemplateOptionClicked += new ProjectControlGrid.OnAddTemplateOption(OnAddTemplateOptionClicked);
            projectControlGrid1.ViewManufacturingDetails += new ProjectControlGrid.OnViewManufacturingDetails(OnViewManufacturingDetailsClick);
            projectControlGrid1.SetQuoteReadOnly += new ProjectControlGrid.OnSetQuoteReadOnlyHandler(OnSetReadOnly);
            projectControlGrid1.ResetQuoteLastUpdate += new ProjectControlGrid.OnResetQuoteLastUpdateHandler(OnResetQuoteLastUpdate);
            projectControlGrid1.ResetQuoteLock += new ProjectControlGrid.OnResetQuoteLockHandler(OnResetQuoteLock);
            projectControlGrid1.OpenForReturnClicked += new ProjectControlGrid.OnOpenForReturn(OnOpenForReturnClick);
            projectControlGrid1.CreateCreditClicked += new ProjectControlGrid.OnCreateCredit(OnCreateCreditClick);
            projectControlGrid1.ShipOrderClicked += new ProjectControlGrid.OnShipOrder(OnShipOrderClicked);
            projectControlGrid1.CloseQuote += new ProjectControlGrid.OnCloseQuote(OnCloseOpenQuote);
            projectControlGrid1.CustomMenuItemClicked += new ProjectControlGrid.OnCustomMenuItemHandler(OnCustomMenuItemClick);
            // Only the grid raises CreateQuoteFromTemplate; neither tree subscribes it.
            projectControlGrid1.CreateQuoteFromTemplate += new ProjectControlGrid.OnCreateTemplate(OnCreateQuoteFromTemplate);

            projectControlGrid1.Initialize(oAO, oSQO, ShowErrorsOnly, programmingPoints);
        }

        /// <summary>
        /// Unsubscribes exactly the handlers added in Initialize, each with a new delegate for the
        /// same method and target, which event removal matches by equality. Clearing the static
        /// flag here is what allows the next manufacturer tree to be wired.
        /// </summary>
        private void RemoveEventsForProjectControlTreeMfr()
        {
            ProjectControlTreeMfr.SelectedQuote -= new ProjectControlTreeMfr.OnSelectedQuoteHandler(OnSelectedQuote);
            ProjectControlTreeMfr.DeleteQuote -= new ProjectControlTreeMfr.OnDeleteQuoteHandler(OnDeleteQuote);
            ProjectControlTreeMfr.CreateQuote -= new ProjectControlTreeMfr.OnCreateNewQuoteHandler(OnCreateQuote);
            ProjectControlTreeMfr.CreatePurchaseOrder -= new ProjectControlTreeMfr.OnCreateNewPurchaseOrderHandler(OnCreatePurchaseOrder);
            ProjectControlTreeMfr.UpdatePK -= new ProjectControlTreeMfr.OnUpdatePKHandler(OnUpdatePK);
            ProjectControlTreeMfr.UpdatePrice -= new ProjectControlTreeMfr.OnUpdatePriceHandler(OnUpdatePrice);
            ProjectControlTreeMfr.UpdateDPRatings -= new ProjectControlTreeMfr.OnUpdateDPRatingsHandler(OnUpdateDPRatings);
            ProjectControlTreeMfr.CopyQuote -= new ProjectControlTreeMfr.OnCopyQuoteHandler(OnCopyQuote);
            ProjectControlTreeMfr.CreateAlternate -= new ProjectControlTreeMfr.OnCreateAlternateHandler(OnCreateAlternate);
            ProjectControlTreeMfr.DeleteQuoteError -= new ProjectControlTreeMfr.OnDeleteQuoteErrorHandler(OnDeleteQuoteError);
            ProjectControlTreeMfr.SetQuoteFlag -= new ProjectControlTreeMfr.OnSetQuoteFlagHandler(OnSetQuoteFlag);
            ProjectControlTreeMfr.ClearQuoteFlag -= new ProjectControlTreeMfr.OnClearQuoteFlagHandler(OnClearQuoteFlag);
            ProjectControlTreeMfr.ViewQuoteXML -= new ProjectControlTreeMfr.OnViewQuoteXMLHandler(OnViewQuoteXML);
            ProjectControlTreeMfr.ResetQuoteLastUpdate -= new ProjectControlTreeMfr.OnResetQuoteLastUpdateHandler(OnResetQuoteLastUpdate);
            ProjectControlTreeMfr.ResetQuoteLock -= new ProjectControlTreeMfr.OnResetQuoteLockHandler(OnResetQuoteLock);
            ProjectControlTreeMfr.PrintQuote -= new ProjectControlTreeMfr.OnPrintQuoteHandler(OnPrintQuote);
            ProjectControlTreeMfr.SetQuoteCancelledStatus -= new ProjectControlTreeMfr.OnSetQuoteCancelledStatusHandler(OnSetQuoteCancelledStatus);
            ProjectControlTreeMfr.SetQuoteReadOnly -= new ProjectControlTreeMfr.OnSetQuoteReadOnlyHandler(OnSetReadOnly);
            ProjectControlTreeMfr.RemoveCertify -= new ProjectControlTreeMfr.OnRemoveCertifyHandler(OnRemoveCertify);
            ProjectControlTreeMfr.ForecastClicked -= new ProjectControlTreeMfr.OnForecastingHandler(OnForecastClicked);
            ProjectControlTreeMfr.RevertToActiveClicked -= new ProjectControlTreeMfr.OnRevertToActiveHandler(OnRevertToActiveClicked);
            ProjectControlTreeMfr.CustomProcessClicked -= new ProjectControlTreeMfr.OnCustomProcessHandler(OnCustomProcessClicked);
            ProjectControlTreeMfr.CreateCreditClicked -= new ProjectControlTreeMfr.OnCreateCredit(OnCreateCreditClick);
            ProjectControlTreeMfr.OpenForReturnClicked -= new ProjectControlTreeMfr.OnOpenForReturn(OnOpenForReturnClick);
            ProjectControlTreeMfr.CreateContractAdjustmentClicked -= new ProjectControlTreeMfr.OnCreateContractAdjustment(OnCreateContractAdjustmentClick);
            ProjectControlTreeMfr.ViewManufacturingDetails -= new ProjectControlTreeMfr.OnViewManufacturingDetails(OnViewManufacturingDetailsClick);
            ProjectControlTreeMfr.Form_UpdateAfterCopy -= new ProjectControlTreeMfr.OnUpdateAfterCopy(OnUpdateAfterCopyLines);
            ProjectControlTreeMfr.IsQuoteOpen -= new ProjectControlTreeMfr.OnIsQuoteOpen(OnIsExistingQuoteOpen);
            ProjectControlTreeMfr.CreateServiceOrderClicked -= new ProjectControlTreeMfr.OnCreateServiceOrder(OnCreateServiceOrderClick);
            ProjectControlTreeMfr.AddTemplateOptionClicked -= new ProjectControlTreeMfr.OnAddTemplateOption(OnAddTemplateOptionClicked);
            ProjectControlTreeMfr.CreateNewQuoteFromQuote -= new ProjectControlTreeMfr.OnCreateNewQuoteFromQuoteHandler(OnCreateNewQuoteFromQuote);
            ProjectControlTreeMfr.ViewProjectInfo -= new ProjectControlTreeShared.ViewProjectInfoHandler(OnViewProject);
            ProjectControlTreeMfr.ShipOrderClicked -= new ProjectControlTreeMfr.OnShipOrder(OnShipOrderClicked);
            ProjectControlTreeMfr.CloseQuote -= new ProjectControlTreeMfr.OnCloseQuote(OnCloseOpenQuote);
            ProjectControlTreeMfr.CustomMenuItemClicked -= new ProjectControlTreeMfr.OnCustomMenuItemHandler(OnCustomMenuItemClick);

            m_bManufactLoaded = false;
        }

        /// <summary>
        /// Mirror of the subscriptions in CreateProjectControlGrid, working on the grid passed in;
        /// Initialize calls it before disposing the old grid.
        /// </summary>
        private void RemoveEventsForProjectControlGrid(ProjectControlGrid projectControlGrid)
        {
            projectControlGrid.SelectedQuote -= new ProjectControlGrid.OnSelectedQuoteHandler(OnSelectedQuote);
            projectControlGrid.DeleteQuote -= new ProjectControlGrid.OnDeleteQuoteHandler(OnDeleteQuote);
            projectControlGrid.DeleteQuotesFromTree -= new ProjectControlGrid.OnDeleteQuotesFromTreeHandler(OnDeleteQuotesFromTree);
            projectControlGrid.CopyQuote -= new ProjectControlGrid.OnCopyQuoteHandler(OnCopyQuote);
            projectControlGrid.CreateAlternate -= new ProjectControlGrid.OnCreateAlternateHandler(OnCreateAlternate);
            projectControlGrid.CreateQuote -= new ProjectControlGrid.OnCreateNewQuoteHandler(OnCreateQuote);
            projectControlGrid.CreatePurchaseOrder -= new ProjectControlGrid.OnCreateNewPurchaseOrderHandler(OnCreatePurchaseOrder);
            projectControlGrid.UpdatePK -= new ProjectControlGrid.OnUpdatePKHandler(OnUpdatePK);
            projectControlGrid.UpdatePrice -= new ProjectControlGrid.OnUpdatePriceHandler(OnUpdatePrice);
            projectControlGrid.UpdateDPRatings -= new ProjectControlGrid.OnUpdateDPRatingsHandler(OnUpdateDPRatings);
            projectControlGrid.DeleteQuoteError -= new ProjectControlGrid.OnDeleteQuoteErrorHandler(OnDeleteQuoteError);
            projectControlGrid.SetQuoteFlag -= new ProjectControlGrid.OnSetQuoteFlagHandler(OnSetQuoteFlag);
            projectControlGrid.ClearQuoteFlag -= new ProjectControlGrid.OnClearQuoteFlagHandler(OnClearQuoteFlag);
            projectControlGrid.ViewQuoteXML -= new ProjectControlGrid.OnViewQuoteXMLHandler(OnViewQuoteXML);
            projectControlGrid.PrintQuote -= new ProjectControlGrid.OnPrintQuoteHandler(OnPrintQuote);
            projectControlGrid.SetQuoteCancelledStatus -= new ProjectControlGrid.OnSetQuoteCancelledStatusHandler(OnSetQuoteCancelledStatus);
            projectControlGrid.RemoveCertify -= new ProjectControlGrid.OnRemoveCertifyHandler(OnRemoveCertify);
            projectControlGrid.DownloadQuote -= new ProjectControlGrid.OnDownloadQuoteHandler(OnDownloadQuote);
            projectControlGrid.ForecastClicked -= new ProjectControlGrid.OnForecastingHandler(OnForecastClicked);
            projectControlGrid.RevertToActiveClicked -= new ProjectControlGrid.OnRevertToActiveHandler(OnRevertToActiveClicked);
            projectControlGrid.CustomProcessClicked -= new ProjectControlGrid.OnCustomProcessHandler(OnCustomProcessClicked);
            projectControlGrid.OpportunityClicked -= new ProjectControlGrid.OnOpportunityHandler(OnOpportunityClicked);
            projectControlGrid.Form_UpdateAfterCopy -= new ProjectControlGrid.OnUpdateAfterCopy(OnUpdateAfterCopyLines);
            projectControlGrid.IsQuoteOpen -= new ProjectControlGrid.OnIsQuoteOpen(OnIsExistingQuoteOpen);
            projectControlGrid.CreateServiceOrderClicked -= new ProjectControlGrid.OnCreateServiceOrder(OnCreateServiceOrderClick);
            projectControlGrid.CreateNewQuoteFromQuote -= new ProjectControlGrid.OnCreateNewQuoteFromQuoteHandler(OnCreateNewQuoteFromQuote);
            projectControlGrid.CreateContractAdjustmentClicked -= new ProjectControlGrid.OnCreateContractAdjustment(OnCreateContractAdjustmentClick);
            projectControlGrid.AddTemplateOptionClicked -= new ProjectControlGrid.OnAddTemplateOption(OnAddTemplateOptionClicked);
            projectControlGrid.ViewManufacturingDetails -= new ProjectControlGrid.OnViewManufacturingDetails(OnViewManufacturingDetailsClick);
            projectControlGrid.SetQuoteReadOnly -= new ProjectControlGrid.OnSetQuoteReadOnlyHandler(OnSetReadOnly);
            projectControlGrid.ResetQuoteLastUpdate -= new ProjectControlGrid.OnResetQuoteLastUpdateHandler(OnResetQuoteLastUpdate);
            projectControlGrid.ResetQuoteLock -= new ProjectControlGrid.OnResetQuoteLockHandler(OnResetQuoteLock);
            projectControlGrid.OpenForReturnClicked -= new ProjectControlGrid.OnOpenForReturn(OnOpenForReturnClick);
            projectControlGrid.CreateCreditClicked -= new ProjectControlGrid.OnCreateCredit(OnCreateCreditClick);
            projectControlGrid1.ShipOrderClicked -= new ProjectControlGrid.OnShipOrder(OnShipOrderClicked);
            projectControlGrid.CloseQuote -= new ProjectControlGrid.OnCloseQuote(OnCloseOpenQuote);
            projectControlGrid.CustomMenuItemClicked -= new ProjectControlGrid.OnCustomMenuItemHandler(OnCustomMenuItemClick);
            projectControlGrid.CreateQuoteFromTemplate -= new ProjectControlGrid.OnCreateTemplate(OnCreateQuoteFromTemplate);
        }

        /// <summary>
        /// Mirror of the standard-tree subscriptions in Initialize; removing a handler that was
        /// never added has no effect, so the method can be run on a tree whatever its wiring.
        /// </summary>
        private void RemoveEventsForProjectControlTree(ProjectControlTree projectControlTree)
        {
            projectControlTree.SelectedQuote -= new ProjectControlTree.OnSelectedQuoteHandler(OnSelectedQuote);
            projectControlTree.DeleteQuotesFromTree -= new ProjectControlTree.OnDeleteQuotesFromTreeHandler(OnDeleteQuotesFromTree);
            projectControlTree.CopyQuote -= new ProjectControlTree.OnCopyQuoteHandler(OnCopyQuote);
            projectControlTree.CreateAlternate -= new ProjectControlTree.OnCreateAlternateHandler(OnCreateAlternate);
            projectControlTree.CreateQuote -= new ProjectControlTree.OnCreateNewQuoteHandler(OnCreateQuote);
            projectControlTree.CreatePurchaseOrder -= new ProjectControlTree.OnCreateNewPurchaseOrderHandler(OnCreatePurchaseOrder);
            projectControlTree.UpdatePK -= new ProjectControlTree.OnUpdatePKHandler(OnUpdatePK);
            projectControlTree.UpdatePrice -= new ProjectControlTree.OnUpdatePriceHandler(OnUpdatePrice);
            projectControlTree.UpdateDPRatings -= new ProjectControlTree.OnUpdateDPRatingsHandler(OnUpdateDPRatings);
            projectControlTree.DeleteQuoteError -= new ProjectControlTree.OnDeleteQuoteErrorHandler(OnDeleteQuoteError);
            projectControlTree.SetQuoteFlag -= new ProjectControlTree.OnSetQuoteFlagHandler(OnSetQuoteFlag);
            projectControlTree.ClearQuoteFlag -= new ProjectControlTree.OnClearQuoteFlagHandler(OnClearQuoteFlag);
            projectControlTree.ViewQuoteXML -= new ProjectControlTree.OnViewQuoteXMLHandler(OnViewQuoteXML);
            projectControlTree.RenameProject -= new ProjectControlTree.OnRenameProjectHandler(OnRenameProject);
            projectControlTree.PrintQuote -= new ProjectControlTree.OnPrintQuoteHandler(OnPrintQuote);
            projectControlTree.SetQuoteCancelledStatus -= new ProjectControlTree.OnSetQuoteCancelledStatusHandler(OnSetQuoteCancelledStatus);
            projectControlTree.RemoveCertify -= new ProjectControlTree.OnRemoveCertifyHandler(OnRemoveCertify);
            projectControlTree.DownloadQuote -= new ProjectControlTree.OnDownloadQuoteHandler(OnDownloadQuote);
            projectControlTree.ForecastClicked -= new ProjectControlTree.OnForecastingHandler(OnForecastClicked);
            projectControlTree.RevertToActiveClicked -= new ProjectControlTree.OnRevertToActiveHandler(OnRevertToActiveClicked);
            projectControlTree.CustomProcessClicked -= new ProjectControlTree.OnCustomProcessHandler(OnCustomProcessClicked);
            projectControlTree.OpportunityClicked -= new ProjectControlTree.OnOpportunityHandler(OnOpportunityClicked);
            projectControlTree.UpdateContractFolder -= new ProjectControlTree.OnRefreshContractFolder(projectControlTree1_UpdateContractFolder);
            projectControlTree.UpdatePendingFolder -= new ProjectControlTree.OnRefreshPendingFolder(projectControlTree1_UpdatePendingFolder);
            projectControlTree.UpdatePendingChangeOrderFolder -= new ProjectControlTree.OnRefreshPendingFolder(projectControlTree1_UpdatePendingChangeOrderFolder);
            projectControlTree.CancelProjectTreeFolderUpdate -= new ProjectControlTree.OnCancelProjectTreeFolderUpdate(projectControlTree1_CancelProjectTreeUpdate);
            projectControlTree.UpdateQuoteShellFolder -= new ProjectControlTree.OnRefreshQuoteShellFolder(projectControlTree1_UpdateQuoteShellFolder);
            projectControlTree.Form_UpdateAfterCopy -= new ProjectControlTree.OnUpdateAfterCopy(OnUpdateAfterCopyLines);
            projectControlTree.IsQuoteOpen -= new ProjectControlTree.OnIsQuoteOpen(OnIsExistingQuoteOpen);
            projectControlTree.CreateServiceOrderClicked -= new ProjectControlTree.OnCreateServiceOrder(OnCreateServiceOrderClick);
            projectControlTree.CreateNewQuoteFromQuote -= new ProjectControlTree.OnCreateNewQuoteFromQuoteHandler(OnCreateNewQuoteFromQuote);
            projectControlTree.LoadChildQuotesForTree -= new ProjectControlTree.OnLoadChildQuotesForTree(OnLoadChildQuotesForTreeExpand);
            projectControlTree.ViewProjectInfo -= new ProjectControlTreeShared.ViewProjectInfoHandler(OnViewProject);
            projectControlTree.CustomMenuItemClicked -= new ProjectControlTree.OnCustomMenuItemHandler(OnCustomMenuItemClick);
            projectControlTree.AddTemplateOptionClicked -= new ProjectControlTree.OnAddTemplateOption(OnAddTemplateOptionClicked);
        }

        //PAS-5625
        private void OnViewProject(int projectID, string projectName, string opportunityID)
        {
            // Shows the project dialog for a project picked in a view. The project is loaded from
            // the data store first, then the GetOpenProject handler may return different project
            // data for it, with Guid.Empty passed as the quote ID.
            ProjectData pd = new ProjectData();
            pd.ProjectID = projectID;
            pd.ProjectName = projectName;
            pd.OpportunityID = opportunityID;
            ProjectsDataControlBusinessLogic.LoadProject(AppObject, ref pd);

            if (this.GetOpenProject != null)
            {
                pd = this.GetOpenProject(Guid.Empty, pd);
            }

            FormViewProjectData form = new FormViewProjectData(AppObject, pd);
            // Modal, with the containing control as owner; the results are read from the form
            // after it closes.
            form.ShowDialog(this.Parent);

            // Changes are reported only when the dialog ends with OK and the form marks the
            // project dirty; the quote ID passed with them is empty.
            if (form.DialogResult == DialogResult.OK)
            {
                if (form.ProjectDirty)
                {
                    if (this.ProjectDataChanged != null)
                    {
                        this.ProjectDataChanged(form.ProjectInfo, Guid.Empty);
                    }
                }
            }

            // After an editable session the project is checked before release: a copy with a blank
            // name is passed to GetOpenProject, and a name that is still blank afterward is taken
            // to mean that no open quote holds the project.
            if (!form.ReadOnly)
            {                
                //Project may be changed and so project needs to be checked in again... We are releasing the project just to be sure it has been checked back in!
                pd = new ProjectData(form.ProjectInfo);
                // Blanking the name turns it into a marker: only a handler that finds the project
                // open fills it back in.
                pd.ProjectName = string.Empty;
                if (this.GetOpenProject != null)
                {
                    pd = this.GetOpenProject(Guid.Empty, pd);
                }

                //If not open by another quote then release
                if (string.IsNullOrEmpty(pd.ProjectName))
                {
                    // With no GetOpenProject subscriber the name stays blank, so in that case the
                    // project is always released.
                    ProjectsDataControlBusinessLogic.ReleaseProject(form.ProjectInfo, AppObject);
                }
            }
        }
        #endregion

        #region "ProjectControl Events"
        //PAS-1010
        private bool OnDeleteQuotesFromTree(List<Guid> quotesIDsToDelete, out List<Guid> quotesNotDeleted)
        {
            // Forwards a multi-quote delete. When no one subscribes, the out list must still be
            // assigned, so it becomes an empty list and the method returns false.
            bool fOK = false;
            if (this.DeleteQuotesFromTree != null)
            {
                fOK = DeleteQuotesFromTree(quotesIDsToDelete, out quotesNotDeleted);
            }
            else
            {
                quotesNotDeleted = new List<Guid>();
            }
            return fOK;
        }

        /// <summary>
        /// This and the next two folder proxies return false when the host has not subscribed,
        /// which the tree receives as a failed refresh.
        /// </summary>
        private bool projectControlTree1_UpdatePendingFolder()
        {
            bool fOK = false;
            if (this.UpdatePendingFolder != null)
            {
                fOK = UpdatePendingFolder();
            }
            return fOK;
        }

        private bool projectControlTree1_UpdateContractFolder()
        {
            bool fOK = false;
            if (this.UpdateContractFolder != null)
            {
                fOK = UpdateContractFolder();
            }
            return fOK;
        }

        private bool projectControlTree1_UpdatePendingChangeOrderFolder()
        {
            bool fOK = false;
            if (this.UpdatePendingChangeOrderFolder != null)
            {
                fOK = UpdatePendingChangeOrderFolder();
            }
            return fOK;
        }

        /// <summary>
        /// Passes on which folder update the tree is abandoning.
        /// </summary>
        private void projectControlTree1_CancelProjectTreeUpdate(ReasonForLocalDownloadMessage UpdateProjectTreeMode)
        {
            if (this.CancelProjectFolderUpdate != null)
            {
                CancelProjectFolderUpdate(UpdateProjectTreeMode);
            }
        }

        /// <summary>
        /// onLogin is passed through unchanged; false is returned when there is no subscriber.
        /// </summary>
        private bool projectControlTree1_UpdateQuoteShellFolder(bool onLogin)
        {
            bool fOK = false;

            if (this.UpdateQuoteShellFolder != null)
            {
                fOK = this.UpdateQuoteShellFolder(onLogin);
            }

            return fOK;
        }

        /// <summary>
        /// Lets the host end a folder update on the standard tree; skipped for manufacturers, when
        /// updates are disabled, or when the grid is the active view and the tree field is null.
        /// </summary>
        public void FinishProjectFolderUpdate(ReasonForLocalDownloadMessage oUpdateProjectTreeMode)
        {
            if (!m_bDisableUpdates && !fIsManufacturer && projectControlTree1 != null)
            {
                projectControlTree1.EndUpdate(oUpdateProjectTreeMode);
            }
        }

        /// <summary>
        /// The proxies in this region are public, so code outside can raise the same events through
        /// them; each forwards its arguments unchanged.
        /// </summary>
        public void OnRevertToActiveClicked(Guid gQuoteID)
        {
            if (RevertToActiveClicked != null)
            {
                RevertToActiveClicked(gQuoteID);
            }
        }

        public void OnCustomProcessClicked(Guid gQuoteID)
        {
            if (CustomProcessClicked != null)
            {
                CustomProcessClicked(gQuoteID);
            }
        }

        public void OnOpportunityClicked(string sProjectName)
        {
            if (OpportunityClicked != null)
            {
                OpportunityClicked(sProjectName);
            }
        }

        /// <summary>
        /// Forwards the source quote together with the credit quote the view supplies.
        /// </summary>
        private void OnCreateCreditClick(clsQuotation oSourceQuote, clsQuotation oCreditQuote)
        {
            if (CreateCreditClicked != null)
            {
                CreateCreditClicked(oSourceQuote, oCreditQuote);
            }
        }

        private void OnOpenForReturnClick(clsQuotation oQuote, clsQuotation oRetQuote)
        {
            if (OpenForReturnClicked != null)
            {
                OpenForReturnClicked(oQuote, oRetQuote);
            }
        }

        public void OnCreateContractAdjustmentClick(clsQuotation oQuote)
        {
            if (CreateContractAdjustmentClicked != null)
            {
                CreateContractAdjustmentClicked(oQuote);
            }
        }

        public void OnCreateServiceOrderClick(clsQuotation oQuote)
        {
            if (CreateServiceOrderClicked != null)
            {
                CreateServiceOrderClicked(oQuote);
            }
        }

        private void OnViewManufacturingDetailsClick(string quoteNumber)
        {
            if (ViewManufacturingDetails != null)
            {
                ViewManufacturingDetails(quoteNumber);
            }
        }

        public void OnAddTemplateOptionClicked(clsQuotation oQuote)
		{
            if (AddTemplateOptionClicked != null)
            {
                AddTemplateOptionClicked(oQuote);
            }
		}		

        public void OnCreateNewQuoteFromQuote(Guid sourceQuoteID)
        {
            if (CreateNewQuoteFromQuote != null)
            {
                CreateNewQuoteFromQuote(sourceQuoteID);
            }
        }

        /// <summary>
        /// Forwards the whole list of selected quote IDs in one call rather than one event per
        /// quote.
        /// </summary>
        public void OnCustomMenuItemClick(List<Guid> sourceQuoteIDList)
        {
            if (CustomMenuItemClicked != null)
            {
                CustomMenuItemClicked(sourceQuoteIDList);
            }
        }

        #endregion

        #region "ProjectControl Methods"

        //~.-----------------------------------------------------------------------
        // Summary:
        //   Gets the quote(s) selected from the tree.
        //
        // Parameters:
        //   oParentQuote: The quote within the tree that is the parent of the selected quote.
        //         In the unlikely event that the tree node is a direct child of a folder
        //         the parentQuote will be null.
        //
        //   oChildQuote: The quote within the tree that is the child of the parent quote. The
        //         child quote is the selected node.
        //          
        //
        // Returns:
        //   Bool: The result from the active project view, or false when the user is not
        //   a manufacturer.
        //
        //.-----------------------------------------------------------------------
        public bool GetSelectedParentChildQuote(out clsQuotation oParentQuote, out clsQuotation oChildQuote)
        {
            // Only the manufacturer views track a parent and child selection; standard users get
            // two nulls and false. The grid-or-tree choice repeats the test Initialize used.
            if (fIsManufacturer)
            {
                if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                {
                    return projectControlGrid1.GetSelectedParentChildQuote(out oParentQuote, out oChildQuote);
                }
                else
                {
                    return this.projectControlTreeMfr1.GetSelectedParentChildQuote(out oParentQuote, out oChildQuote);
                }
            }
            else
            {
                oParentQuote = null;
                oChildQuote = null;
                return false;
            }
        }

        /// <summary>
        /// Loads a quote's children for standard users only; for manufacturers, or when updates are
        /// disabled, it does nothing.
        /// </summary>
        public void ForceLoadChildren(Guid quoteID)
        {
            if (!m_bDisableUpdates && !fIsManufacturer)
            {
                if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                {
                    this.projectControlGrid1.ForceLoadChildren(quoteID);
                }
                else
                {
                    this.projectControlTree1.ForceLoadChildren(quoteID);
                }
            }
        }

        /// <summary>
        /// Full refresh of the active view, skipped entirely when updates are disabled by the
        /// HideProjectTree right.
        /// </summary>
        public void UpdateMe()
        {
            if (!m_bDisableUpdates)
            {
                if (!fIsManufacturer)
                {
                    if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                    {
                        projectControlGrid1.ProjectManagerUpdate();
                    }
                    else
                    {
                        projectControlTree1.ProjectManagerUpdate();
                    }
                }
                else
                {
                    if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                    {
                        projectControlGrid1.ProjectManagerUpdate();
                    }
                    else
                    {
                        projectControlTreeMfr1.ProjectManagerUpdate();
                    }
                }
            }
        }

        /// <summary>
        /// Refreshes one quote unless batch reading is configured and a batch is in progress, in
        /// which case the refresh is left to SetMessageBatchMode ending the batch. Example:
        /// ReadMessagesInBatches true and batch mode on give !true || !true, which is false, so
        /// nothing runs.
        /// </summary>
        public void UpdateQuote(Guid QuoteID)
        {
            if (!m_bDisableUpdates)
            {
                if (!AppObject.AppConfig.ReadMessagesInBatches || !m_bBatchMessageMode)
                {
                    if (!fIsManufacturer)
                    {
                        if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                        {
                            projectControlGrid1.ProjectManagerUpdate(QuoteID);
                        }
                        else
                        {
                            projectControlTree1.ProjectManagerUpdate(QuoteID);
                        }
                    }
                    else
                    {
                        if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                        {
                            projectControlGrid1.ProjectManagerUpdate(QuoteID);
                        }
                        else
                        {
                            // The manufacturer tree is refreshed through its parameterless update,
                            // so QuoteID is not passed to it.
                            projectControlTreeMfr1.ProjectManagerUpdate();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Records batch mode unless updates are disabled. Turning batching off with
        /// ReadMessagesInBatches set triggers one full refresh, which catches up on the per-quote
        /// updates that UpdateQuote skipped meanwhile; turning it on only stores the flag.
        /// </summary>
        public void SetMessageBatchMode(bool BatchModeOn)
        {
            if (!m_bDisableUpdates)
            {
                m_bBatchMessageMode = BatchModeOn;
                if (AppObject.AppConfig.ReadMessagesInBatches && !m_bBatchMessageMode)
                {
                    if (fIsManufacturer == false)
                    {
                        if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                        {
                            projectControlGrid1.ProjectManagerUpdate();
                        }
                        else
                        {
                            projectControlTree1.ProjectManagerUpdate();
                        }
                    }
                    else
                    {
                        if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                        {
                            projectControlGrid1.ProjectManagerUpdate();
                        }
                        else
                        {
                             projectControlTreeMfr1.ProjectManagerUpdate();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Clears the selection in whichever view is active; skipped when updates are disabled.
        /// </summary>
        public void UnSelectQuote()
        {
            if (!m_bDisableUpdates)
            {
                if (!fIsManufacturer)
                {
                    if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                    {
                        projectControlGrid1.UnSelectQuote();
                    }
                    else
                    {
                        projectControlTree1.UnSelectQuote();
                    }
                }
                else
                {
                    if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                    {
                        projectControlGrid1.UnSelectQuote();
                    }
                    else
                    {
                        projectControlTreeMfr1.UnSelectQuote();
                    }
                }
            }
        }

        /// <summary>
        /// Only standard users start a new project through this method; for manufacturers nothing
        /// is called.
        /// </summary>
        public void NewProject()
        {
            if (!fIsManufacturer)
            {
                if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                {
                    projectControlGrid1.NewProject();
                }
                else
                {
                    projectControlTree1.NewProject();
                }
            }
        }

        /// <summary>
        /// Column state comes from the grid only; without a grid a new empty dictionary is
        /// returned.
        /// </summary>
        public Dictionary<string, bool> GetCurrentProjectGridState()
        {
            if (projectControlGrid1 != null)
            {
                return projectControlGrid1.GetCurrentProjectGridState();
            }
            else
            {
                return new Dictionary<string, bool>();
            }
        }

        /// <summary>
        /// Zero when no grid exists.
        /// </summary>
        public int GetCurrentProjectGridWidth()
        {
            int width = 0;
            if (projectControlGrid1 != null)
            {
                width = projectControlGrid1.GetCurrentProjectGridWidth();
            }

            return width;
        }

        /// <summary>
        /// Marks a quote as downloaded for the given folder mode, for standard users only.
        /// </summary>
        public void MarkAsDownloadedForFolder(Guid QuoteID, ReasonForLocalDownloadMessage ModeDownloadedIn)
        {
            if (!fIsManufacturer)
            {
                if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                {
                    projectControlGrid1.MarkAsDownloadedForFolder(QuoteID, ModeDownloadedIn);
                }
                else
                {
                    projectControlTree1.MarkAsDownloadedForFolder(QuoteID, ModeDownloadedIn);
                }
            }
        }

        /// <summary>
        /// Project list of the active standard view; manufacturers get a fresh empty list on every
        /// read, so changes made to it are not kept.
        /// </summary>
        public ArrayList Projects
        {
            get
            {
                if (!fIsManufacturer)
                {
                    if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                    {
                        return projectControlGrid1.Projects;
                    }
                    else
                    {
                        return projectControlTree1.Projects;
                    }
                }
                else
                {
                    return new ArrayList();
                }
            }
        }

        /// <summary>
        /// The recent-quotes list exists only in the manufacturer views; the call is ignored for
        /// standard users or when updates are disabled.
        /// </summary>
        public void AddRecentQuotes(ArrayList addQuotes)
        {
            if (!m_bDisableUpdates && fIsManufacturer)
            {
                if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                {
                    projectControlGrid1.AddRecentQuotes(addQuotes);
                }
                else
                {
                    projectControlTreeMfr1.AddRecentQuotes(addQuotes);
                }
            }
        }

        public void RemoveRecentQuotes(Guid QuoteID)
        {
            if (!m_bDisableUpdates && fIsManufacturer)
            {
                if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                {
                    // The grid removes the quote from both its project view and its recent list in
                    // one call.
                    projectControlGrid1.RemoveQuoteFromProjectTreeAndRecentList(QuoteID);
                }
                else
                {
                    projectControlTreeMfr1.RemoveRecentQuotes(QuoteID);
                }
            }
        }

        /// <summary>
        /// Selects a quote in the active view when updates are enabled; RaiseEvent is handed to the
        /// views that take it.
        /// </summary>
        public void SelectQuote(Guid QuoteID, bool RaiseEvent)
        {
            if (!m_bDisableUpdates)
            {
                if (!fIsManufacturer)
                {
                    if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                    {
                        projectControlGrid1.SelectQuote(QuoteID, RaiseEvent);
                    }
                    else
                    {
                        projectControlTree1.SelectQuote(QuoteID, RaiseEvent);
                    }
                }
                else
                {
                    if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                    {
                        projectControlGrid1.SelectQuote(QuoteID, RaiseEvent);
                    }
                    else
                    {
                        // The manufacturer tree's SelectQuote takes no event flag, so RaiseEvent
                        // is not passed on here.
                        projectControlTreeMfr1.SelectQuote(QuoteID);
                    }
                }
            }
        }
        #endregion

        #region "Windows Code"

        /// <summary>
        /// Designer layout: two resource-styled buttons in a flow panel and an empty panel that
        /// later hosts the view; button2 opens the find-quote dialog and button1 raises
        /// ViewQuotesWithErrors.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProjectControl));
            this.button2 = new System.Windows.Forms.Button();
            this.button1 = new System.Windows.Forms.Button();
            this.flpnlButtons = new System.Windows.Forms.FlowLayoutPanel();
            this.pnlTree = new System.Windows.Forms.Panel();
            this.flpnlButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // button2
            // 
            resources.ApplyResources(this.button2, "button2");
            this.button2.Name = "button2";
            this.button2.Click += new System.EventHandler(this.button2_Click);
            // 
            // button1
            // 
            resources.ApplyResources(this.button1, "button1");
            this.button1.Name = "button1";
            this.button1.Click += new System.EventHandler(this.button1_Click);
            // 
            // flpnlButtons
            // 
            resources.ApplyResources(this.flpnlButtons, "flpnlButtons");
            this.flpnlButtons.Controls.Add(this.button2);
            this.flpnlButtons.Controls.Add(this.button1);
            this.flpnlButtons.Name = "flpnlButtons";
            // 
            // pnlTree
            // 
            resources.ApplyResources(this.pnlTree, "pnlTree");
            this.pnlTree.Name = "pnlTree";
            // 
            // ProjectControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlTree);
            this.Controls.Add(this.flpnlButtons);
            this.Name = "ProjectControl";
            this.flpnlButtons.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion

        #region Event Proxies

        //.-----------------------------------------------------------------------
        // Summary:
        //   Raises the SelectedQuote event for the quote specified.
        //
        // Parameters:
        //   [in] gQuoteID.
        //
        // Returns:
        //   N/A
        //
        //.-----------------------------------------------------------------------
        public void OnSelectedQuote(Guid gQuoteID)
        {
            // Selection proxy; the host's bool reply is dropped here, although FindQuote uses the
            // same event's reply to stop early.
            if ( SelectedQuote != null ) SelectedQuote( gQuoteID );
        }

        public void OnSetQuoteCancelledStatus(Guid gQuoteID, CanceledStatus CancelledStatus)
        {
            if (SetQuoteCancelledStatus != null) SetQuoteCancelledStatus(gQuoteID, CancelledStatus);
        }

        public void OnSetReadOnly(Guid gQuoteID, bool ReadOnly)
        {
            if (SetQuoteReadOnly != null) SetQuoteReadOnly(gQuoteID, ReadOnly);
        }

        public void OnRemoveCertify(Guid gQuoteID)
        {
            if (RemoveCertify != null) RemoveCertify(gQuoteID);
        }

        /// <summary>
        /// The views supply four flags; the fifth argument of the host event is always false on
        /// this path.
        /// </summary>
        public void OnDownloadQuote(Guid gQuoteID, bool SuppressMessage, bool LoadAllLines, bool UseQuoteCache)
        {
            if (DownloadQuote != null) 
                //PAS-889, 890
                DownloadQuote(gQuoteID, SuppressMessage, LoadAllLines, UseQuoteCache, false);
        }

        /// <summary>
        /// Single-argument form used by the views; it always passes false for justDoIt.
        /// </summary>
        public void OnDeleteQuote(Guid gQuoteID)
        {
            OnDeleteQuote(gQuoteID, false);
        }

        public void OnDeleteQuote(Guid gQuoteID, bool justDoIt)
        {
            if (DeleteQuote != null) DeleteQuote(gQuoteID, justDoIt);
        }

        public void OnResetQuoteLastUpdate(Guid gQuoteID)
        {
            if (ResetQuoteLastUpdate != null) ResetQuoteLastUpdate(gQuoteID);
        }

        public void OnResetQuoteLock(Guid gQuoteID)
        {
            if (ResetQuoteLock != null) ResetQuoteLock(gQuoteID);
        }

        public void OnPrintQuote(Guid gQuoteID)
        {
            if (PrintQuote != null) PrintQuote(gQuoteID);
        }

        public void OnUpdatePK( Guid gQuoteID, bool DisplayUI )
        {
            if (UpdatePK != null) UpdatePK(gQuoteID, DisplayUI);
        }

        public void OnUpdatePrice(Guid QuoteID)
        {
            if (UpdatePrice != null) UpdatePrice(QuoteID);
        }

        public void OnUpdateDPRatings(Guid QuoteID)
        {
            if ( UpdateDPRatings != null ) UpdateDPRatings( QuoteID );
        }

        /// <summary>
        /// Success means the host returned a non-empty ID for the copy. Example: a handler
        /// returning Guid.Empty gives !true, which is false; any other ID gives true; no subscriber
        /// also gives false.
        /// </summary>
        public bool OnCopyQuote(Guid gQuoteID)
        {
            /// This function is just a mechanism for copying quotes, it is the 
            /// responsibility of the calling method to ensure uniquness of the 
            /// new quote name, and to rename the copied quote appropriately, 
            bool fOK = false;
            
            if ( CopyQuote != null ) 
            {
                Guid clrGuid = Guid.Empty;
				fOK = !clrGuid.Equals( CopyQuote( gQuoteID ) );
            }
            
            return fOK;
        }

        /// <summary>
        /// Returns the host's result, or false when nothing is subscribed.
        /// </summary>
        public bool OnCreateAlternate(Guid gQuoteID)
        {
            bool fOK = false;

            if (CreateAlternate != null)
            {
                fOK = CreateAlternate(gQuoteID);
            }

            return fOK;
        }

        public void OnDeleteQuoteError(Guid gQuoteID)
        {
            if (DeleteQuoteError != null) DeleteQuoteError(gQuoteID);
        }

        public void OnViewQuoteXML(Guid gQuoteID)
        {
            if (ViewQuoteXML != null) ViewQuoteXML(gQuoteID);
        }

        public void OnRenameProject(Guid gQuoteID, string NewName)
        {
            if (RenameProject != null) RenameProject(gQuoteID, NewName);
        }

        public void OnCreateQuote(string projectName)
        {
            if (CreateQuote != null) CreateQuote(projectName);
        }

        public void OnCreatePurchaseOrder(string ProjectName)
        {
            if (CreatePurchaseOrder != null) CreatePurchaseOrder(ProjectName);
        }

        public void OnSetQuoteFlag(Guid gQuoteID, string sQuoteNumber)
        {
            if (SetQuoteFlag != null) SetQuoteFlag(gQuoteID, sQuoteNumber);
        }

        public void OnClearQuoteFlag(Guid gQuoteID)
        {
            if (ClearQuoteFlag != null) ClearQuoteFlag(gQuoteID);
        }

        /// <summary>
        /// Same pattern: false when no one handles the forecast request.
        /// </summary>
        public bool OnForecastClicked(Guid gQuoteID)
        {
            bool fOK = false;

            if (ForecastClicked != null) fOK = ForecastClicked(gQuoteID);

            return fOK;
        }

        /// <summary>
        /// The short-circuit keeps the event from being invoked when it is null and makes the
        /// result false in that case.
        /// </summary>
        public bool OnShipOrderClicked(Guid gQuoteID)
        {
            return ShipOrderClicked != null && this.ShipOrderClicked(gQuoteID);
        }
        #endregion

        #region "Form Code"

        /// <summary>
        /// Find button: runs the dialog-based search below.
        /// </summary>
        private void button2_Click(object sender, EventArgs e)
        {
            FindQuote();
        }

        /// <summary>
        /// Acts on quotes chosen in a search: restores archived ones, imports the found set through
        /// ImportQuotes when asked, refreshes the view, and then selects each quote within the
        /// open-quote limit. Standard users and manufacturers take separate branches, with a
        /// restore prompt only for manufacturers and no import for them.
        /// </summary>
        public void FindQuote(QuoteArchiveBaseList foundQuotes, bool importQuote, bool useQuoteCache, bool importQuoteInfoOnly)
        {
            // A null or empty result does nothing.
            if (foundQuotes != null && foundQuotes.Count > 0)
            {
                // Standard-user branch. The success flag starts true when no import is requested,
                // so the selection loop below is not held back by an import that never ran.
                if (fIsManufacturer == false)
                {
                    //COMMENT: Keeping track of whether or not any import quotes were successful.
                    Boolean fAnyImportQuoteWasSuccessful = !importQuote;

                    // PAS-11138, Adding Restoration of setting the eQM system up to store the checked out archived quotes.
                    List<Guid> RestoredQuoteGuidsForEQuoteManager = new List<Guid>();
                    // Filled below with every non-archived found ID plus, when archive searching
                    // is enabled, the IDs restored here.
                    ArrayList successfullyRestoredQuoteGuids;

                    // For standard users archived quotes are restored without a prompt, but only
                    // with the AllowRestoreQuoteFromArchive right.
                    if (foundQuotes.GetArchivedGuids().Count > 0)
                    {
                        if (AppObject.User.ValidateSecurity("AllowRestoreQuoteFromArchive"))
                        {

                            RestoreQuotesFromSQLArchive restoreQuotes = new RestoreQuotesFromSQLArchive(AppObject);

                            // Restores the archived IDs and returns information on the restored
                            // quotes; while updates are enabled, each one is added to the view's
                            // archived list and offered a tab.
                            QuoteInfoList restoredList = restoreQuotes.RestoreQuotesForExternalUsers(foundQuotes.GetArchivedGuids());

                            if (restoredList.Count > 0)
                            {                                            
                                
                                // Once AddTabForArchivedQuote returns false, no further tabs are
                                // requested for the rest of the list, though each quote is still
                                // added to the archived list.
                                bool fOk = true;
                                foreach (QuoteInfo qi in restoredList)
                                {
                                    if (!m_bDisableUpdates)
                                    {
                                        if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                                        {
                                            projectControlGrid1.AddToArchivedList(qi);                                          
                                        }
                                        else
                                        {
                                            projectControlTree1.AddToArchivedList(qi);
                                        }

                                        if (fOk && AddTabForArchivedQuote != null)
                                        {
                                            fOk = this.AddTabForArchivedQuote(qi);
                                        }
                                    }
                                }
                            }

                            // The restorer's own list of restored IDs is kept for merging below;
                            // it is read even when restoredList came back empty.
                            RestoredQuoteGuidsForEQuoteManager.AddRange(restoreQuotes.RestoredQuoteGuids);
                        }
                        else
                        {
                            // Without the right, archived quotes are reported and skipped; the
                            // non-archived ones still go on.
                            System.Windows.Forms.MessageBox.Show(
                                Strings.YouHaveSelectedOneOrMoreArchivedQuotesHoweverYouDoNotHaveTheCorrectSecurityPermissionsToRestoreQuotesFromTheArchivePleaseContactYourSystemAdministrator);
                        }
                    }


                    // Grab all GUIDs for ImportQuote(), including any successfully restored quote guids from archive.
                    successfullyRestoredQuoteGuids = foundQuotes.GetNonArchivedGuidsArrayList();
                    // Restored IDs join the working list only when archive searching is enabled;
                    // otherwise they are restored but not imported or selected here.
                    if (AppObject.AppConfig.EnableArchiveQuoteSearching)
                    {
                        foreach (Guid guid in RestoredQuoteGuidsForEQuoteManager)
                        {
                            successfullyRestoredQuoteGuids.Add(guid);
                        }
                    }

                    // Import runs only when requested and the host subscribes; importMode starts
                    // at zero and is passed by reference, so the host can change it between the
                    // two calls below.
                    if (importQuote && ImportQuotes != null)
                    {
                        int importMode=0;
                        
                        //PAS-6641
                        if (AppObject.AppConfig.AutoLoadFromQuoteSearch)
                        {
                            // With auto-load on, the first quote is imported on its own, never in
                            // info-only mode, and the rest follow with the caller's info-only
                            // setting. Example: three IDs give one call with the first and a
                            // second call with the other two.
                            int quoteCount = successfullyRestoredQuoteGuids.Count;

                            if (quoteCount > 0)
                            {                                
                                //PAS-8674
                                ArrayList initialDownload = successfullyRestoredQuoteGuids.GetRange(0, 1);
                                ArrayList remainingDownloads;

                                int lockedByProcess = 0;
                                string lockingUserName = Strings.NotFound;
                                string lockTime = Strings.NotFound;

                                // The lock check covers only the first quote; a positive process
                                // count means it is locked.
                                AppObject.RemoteDataAccess.IsQuoteLocked((Guid)initialDownload[0], ref lockedByProcess);

                                // If the first quote is locked, the lock holder and time are shown
                                // and none of the found quotes is imported.
                                if (lockedByProcess > 0)
                                {
                                    AppObject.RemoteDataAccess.GetLockUserNameAndTime((Guid)initialDownload[0], ref lockingUserName, ref lockTime);

                                    // The lock time string is read at fixed positions: a
                                    // four-digit year, then two digits each for month, day, hour,
                                    // minute and second, with one separator character between
                                    // fields.
                                    int year = Convert.ToInt32(lockTime.Substring(0, 4));
                                    int month = Convert.ToInt32(lockTime.Substring(5, 2));
                                    int day = Convert.ToInt32(lockTime.Substring(8, 2));
                                    int hour = Convert.ToInt32(lockTime.Substring(11, 2));
                                    int minute = Convert.ToInt32(lockTime.Substring(14, 2));
                                    int second = Convert.ToInt32(lockTime.Substring(17, 2));
                                    DateTime lockedDt = new DateTime(year, month, day, hour, minute, second);

                                    ZALDETIABox.Show(
                                        Strings.ThisQuoteIsBeingEditedBy + lockingUserName + Strings.ItWasLockedAt + lockedDt.ToString() + Strings.PleaseContactThisUserOrTryAgainLater,
                                        Strings.QuoteLocked);
                                }
                                else
                                {
                                    // |= keeps the flag true once any import call succeeds.
                                    fAnyImportQuoteWasSuccessful |= ImportQuotes(initialDownload, false, useQuoteCache, ref importMode);
                                    if (quoteCount > 1)
                                    {
                                        remainingDownloads = new ArrayList(successfullyRestoredQuoteGuids);
                                        remainingDownloads.RemoveAt(0);
                                        fAnyImportQuoteWasSuccessful |= ImportQuotes(remainingDownloads, importQuoteInfoOnly, useQuoteCache, ref importMode);
                                    }
                                }
                            }
                        }
                        else
                        {
                            // Without auto-load every ID is imported in one call.
                            fAnyImportQuoteWasSuccessful |= ImportQuotes(successfullyRestoredQuoteGuids, importQuoteInfoOnly, useQuoteCache, ref importMode);
                        }
                    }

                    // Might as well update it here, since we needed foundQuotes anyway.
                    AppObject.DataAccess.UpdateUserRecentQuotesTable(foundQuotes[0].QuoteID, AppObject.User.UserID);

                    //  we need to remove updates if quote is loaded here see button click
                    if (!m_bDisableUpdates)
                    {
                        // The recent-quotes table written just above is updated for the first
                        // found quote only; the view refresh then follows unless updates are
                        // disabled.
                        if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                        {
                            projectControlGrid1.ProjectManagerUpdate();
                        }
                        else
                        {
                            projectControlTree1.ProjectManagerUpdate();
                        }
                    }

                    // Each quote is checked against the open limit before it is selected;
                    // m_lOpenQuotes supplies the count of open quotes.
                    foreach (Guid oQuoteId in successfullyRestoredQuoteGuids)
                    {
                        int openLimit;
                        // The user's own preference wins when it is positive; otherwise the
                        // terminal-server or desktop limit from configuration applies.
                        if (ZALDETIA.CommonLibrary.TerminalServer.TerminalServer.IsTerminalSession())
                        {
                            //0-326: Check User ApplicationPrefs open limit.
                            openLimit = AppObject.User.ApplicationPreferences.OpenQuoteLimit > 0
                                ? AppObject.User.ApplicationPreferences.OpenQuoteLimit
                                : AppObject.AppConfig.TerminalQuoteOpenLimit;
                        }
                        else
                        {
                            //0-326: Check User ApplicationPrefs open limit.
                            openLimit = AppObject.User.ApplicationPreferences.OpenQuoteLimit > 0
                                ? AppObject.User.ApplicationPreferences.OpenQuoteLimit
                                : AppObject.AppConfig.QuoteOpenLimit;
                        }

                        // The cap is reached when open quotes equal or exceed the limit. Example:
                        // a limit of 5 with 5 open gives 5 > 5, which is false.
                        bool haventHitOpenQuoteCap = openLimit > m_lOpenQuotes.Count;

                        // Reaching the cap on an archived quote shows the count and ends the whole
                        // method, so later quotes in the list are not selected either; a
                        // non-archived quote at the cap is just skipped.
                        if (!haventHitOpenQuoteCap && foundQuotes.GetArchivedGuids().Contains(oQuoteId))
                        {
                            MessageBox.Show(string.Format(WeltaRia.CenterpointResources.Strings.TheArchivedQuoteCouldNotBeOpenDueToXQuotesBeingOpen, m_lOpenQuotes.Count), WeltaRia.CenterpointResources.Strings.Error, MessageBoxButtons.OK);
                            return;
                        }

                        // The non-short-circuit | gives the same result as || here: select when
                        // tabbed download is off or some import succeeded.
                        if (!AppObject.AppConfig.DownloadQuotesInTabs | fAnyImportQuoteWasSuccessful)
                        {
                            if (haventHitOpenQuoteCap)
                            {
                                // In vendor mode nothing more is selected once one quote is open.
                                if (!(AppObject.VendorMode && m_lOpenQuotes.Count == 1))
                                {
                                    if (!m_bDisableUpdates)
                                    {
                                        if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                                        {
                                            projectControlGrid1.SelectQuote(oQuoteId, true);
                                        }
                                        else
                                        {
                                            projectControlTree1.SelectQuote(oQuoteId, true);
                                        }
                                    }
                                    else
                                    {
                                        // With view updates disabled the selection is raised
                                        // straight to the host; a false reply stops processing of
                                        // the remaining quotes.
                                        if (SelectedQuote != null)
                                        {
                                            if (!SelectedQuote(oQuoteId))
                                            {
                                                return;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                else //Manufacturer View
                {
                    // PAS-11140 Restoring successfullyRestoredQuoteGuids using RestoredQuoteGuidsForEQuoteManager
                    //COMMENT: Adding in tracking any archived quote guids that may have be restored as well.
                    List<Guid> RestoredQuoteGuidsForEQuoteManager = new List<Guid>();
                    // Manufacturer branch: with the restore right the user is asked first, and
                    // only a Yes restores the archived quotes, with the parent form's icon passed
                    // to the restore.
                    if (foundQuotes.GetArchivedGuids().Count > 0)
                    {
                        //Allow only users with the permission to restore archived quotes to do so.
                        if (AppObject.User.ValidateSecurity("AllowRestoreQuoteFromArchive"))
                        {
                            if (MessageBox.Show(WeltaRia.CenterpointResources.Strings.OneOrMoreSelectedQuotesAreLocatedInTheArchiveRestoreTheseFromTheArchiveIntoTheMainDatabase,
                                WeltaRia.CenterpointResources.Strings.Restore,
                                MessageBoxButtons.YesNo) == DialogResult.Yes)
                            {
                                RestoreQuotesFromSQLArchive restoreQuotes = new RestoreQuotesFromSQLArchive(AppObject);
                                restoreQuotes.RestoreQuotes(foundQuotes.GetArchivedGuids(), this.ParentForm.Icon);
                                RestoredQuoteGuidsForEQuoteManager.AddRange(restoreQuotes.RestoredQuoteGuids);
                            }
                        }
                        else
                        {
                            // Without the right, archived quotes are reported and skipped.
                            System.Windows.Forms.MessageBox.Show(WeltaRia.CenterpointResources.Strings.YouHaveSelectedOneOrMoreArchivedQuotesHoweverYouDoNotHaveTheCorrectSecurityPermissionsToRestoreQuotesFromTheArchivePleaseContactYourSystemAdministrator);
                        }
                    }


                    // Grab all GUIDs for commands below as well as select the quote, including any successfully restored quote guids from archive.
                    ArrayList successfullyRestoredQuoteGuids = foundQuotes.GetNonArchivedGuidsArrayList();
                    // Same merge rule as the standard branch: restored IDs count only when archive
                    // searching is enabled.
                    if (AppObject.AppConfig.EnableArchiveQuoteSearching)
                    {
                        foreach (Guid guid in RestoredQuoteGuidsForEQuoteManager)
                        {
                            successfullyRestoredQuoteGuids.Add(guid);
                        }
                    }

                    if (!m_bDisableUpdates)
                    {
                        if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                        {
                            // The found quotes become recent quotes in the view before it
                            // refreshes; nothing is imported in this branch.
                            projectControlGrid1.AddRecentQuotes(successfullyRestoredQuoteGuids);
                            projectControlGrid1.ProjectManagerUpdate();
                        }
                        else
                        {
                            projectControlTreeMfr1.AddRecentQuotes(successfullyRestoredQuoteGuids);
                            projectControlTreeMfr1.ProjectManagerUpdate();
                        }


                        // PAS-11140 Set Quote Association
                        if (AppObject.User.ValidateSecurity("InternalUserKeepsRecentQuotes") && AppObject.LocalDataAccess != null)
                        {
                            // With the InternalUserKeepsRecentQuotes right and a local data store,
                            // each quote is also recorded in the local recent-quotes table.
                            foreach (Guid quoteGuid in successfullyRestoredQuoteGuids)
                            {
                                AppObject.LocalDataAccess.UpdateUserRecentQuotesTable(quoteGuid, AppObject.User.UserID);
                            }
                        }
                    }

                    if (AppObject.AppConfig.AutoLoadFromQuoteSearch)
                    {
                        // The first found quote is selected in the view. Its RaiseEvent argument
                        // is the inverse of the user's manufacturer flag, which is false here when
                        // the flag is unchanged since Initialize.
                        SelectQuote(foundQuotes[0].QuoteID, !AppObject.User.Manufacturer);

                        // Each quote is then raised to the host one at a time, under the same
                        // open-limit rule as the standard branch; a false reply or an archived
                        // quote at the cap ends the method.
                        if (this.SelectedQuote != null)
                        {
                            foreach (Guid oQuoteId in successfullyRestoredQuoteGuids)
                            {
                                int openLimit;
                                if (ZALDETIA.CommonLibrary.TerminalServer.TerminalServer.IsTerminalSession())
                                {
                                    //0-326: Check User ApplicationPrefs open limit.
                                    openLimit = AppObject.User.ApplicationPreferences.OpenQuoteLimit > 0
                                        ? AppObject.User.ApplicationPreferences.OpenQuoteLimit
                                        : AppObject.AppConfig.TerminalQuoteOpenLimit;
                                }
                                else
                                {
                                    //0-326: Check User ApplicationPrefs open limit.
                                    openLimit = AppObject.User.ApplicationPreferences.OpenQuoteLimit > 0
                                        ? AppObject.User.ApplicationPreferences.OpenQuoteLimit
                                        : AppObject.AppConfig.QuoteOpenLimit;
                                }

                                bool haventHitOpenQuoteCap = openLimit > m_lOpenQuotes.Count;

                                if (!haventHitOpenQuoteCap && foundQuotes.GetArchivedGuids().Contains(oQuoteId))
                                {
                                    MessageBox.Show(string.Format(WeltaRia.CenterpointResources.Strings.TheArchivedQuoteCouldNotBeOpenDueToXQuotesBeingOpen, m_lOpenQuotes.Count), WeltaRia.CenterpointResources.Strings.Error, MessageBoxButtons.OK);
                                    return;
                                }

                                if (!this.SelectedQuote(oQuoteId))
                                {
                                    return;
                                }
                            }
                        }
                    }
                }
            }
        }

        public void FindQuote()
        {
            // A disabled application shows a message instead of the dialog.
            if (AppObject.ApplicationDisabled)
            {
                OptionDisabled();
                return;
            }

            FormQuoteSearch dlg = new FormQuoteSearch(AppObject.DataAccess, AppObject, AppObject.User.Manufacturer, true, true, true, false, false, false);

            if (dlg.ShowDialog(ParentForm) == DialogResult.OK)
            {
                // On OK the dialog's chosen IDs and import choices go to the overload above, with
                // info-only import off.
                FindQuote(dlg.QuoteGuids, dlg.ImportQuote, dlg.UseQuoteCache, false);
            }
        }

        private void button1_Click(object sender, EventArgs e)
        {
            // Raised directly from the button; no view raises it.
            if (ViewQuotesWithErrors != null) ViewQuotesWithErrors();
        }

        //PAS-7958
        //PAS-3607.
        private void OnUpdateAfterCopyLines(clsQuotation oQuote)
        {
            // Forwards only when the copied quote is open, as reported by IsQuoteOpen through
            // OnIsExistingQuoteOpen.
            if (this.Form_UpdateAfterCopy != null && this.OnIsExistingQuoteOpen(oQuote.QuotationID))
            {
                this.Form_UpdateAfterCopy(oQuote);
            }
        }

        //PAS-7958
        //PAS-3607.
        private bool OnIsExistingQuoteOpen(Guid gQuoteID)
        {
            // False when no host answers, so an unanswered check counts as not open.
            return (this.IsQuoteOpen != null && this.IsQuoteOpen(gQuoteID));
        }

        private void OnCreateQuoteFromTemplate(Guid quoteId)
        {
            if (CreateQuoteFromTemplate != null)
            {
                CreateQuoteFromTemplate(quoteId);
            }
        }

        /// <summary>
        /// This needs to prevent any unsaved quote the user may have work done on and needs to be saved before closing.
        /// </summary>
        //PAS-7753
        private bool OnCloseOpenQuote(Guid quoteID)
        {
            // Returns the host's answer; false when nothing is subscribed.
            return (this.CloseQuote != null && this.CloseQuote(quoteID));
        }

        //PAS-11322
        private void OnLoadChildQuotesForTreeExpand(Guid quoteID)
        {
            // Forwards the standard tree's request to load a quote's child quotes.
            if (LoadChildQuotesForTree != null)
            {
                LoadChildQuotesForTree(quoteID);
            }
        }

        private void OptionDisabled()
        {
            ZALDETIABox.Show(Strings.ThisOptionIsDisabledUntilTheApplicationIsRestartedAndUpdatesAreApplied, Strings.Error);
        }

        //PAS-9549
        public List<Guid> QuotesToDeleteOnLogOff()
        {
            // Starts empty and stays empty for manufacturers.
            List<Guid> quotesNotInRecentListThreshold = new List<Guid>();
            // For standard users, every quote shown in the view, together with all its descendants
            // from the local store, is passed to DeleteRecentQuoteInformation; the method then
            // returns the local IDs that are not in the recent list.
            if (!fIsManufacturer)
            {
                List<Guid> allVisibleQuotes = null;
                if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                {
                    allVisibleQuotes = this.projectControlGrid1.AllQuotesDisplayed();
                }
                else
                {
                    allVisibleQuotes = this.projectControlTree1.AllQuotesDisplayed();
                }

                //We want to delete all of the guids poulated in the quotes to be deleted on log off.
                List<Guid> allSafeToDeleteQuotes = FindAllSafeQuotes(allVisibleQuotes);

                //We want to update all of the quotes that are currently populated in the tree to no longer be deleted
                AppObject.LocalDataAccess.DeleteRecentQuoteInformation(AppObject.User.UserID, allSafeToDeleteQuotes);

                //Lastly, since information might exist in the local database called RecentQuotes, we want to find all of the information in that database that hasn't been touched in a while...
                //and delete it since we have information in the local database not being used.
                quotesNotInRecentListThreshold = AppObject.LocalDataAccess.GetAllQuoteIDsNotInRecentList();

            }
            return quotesNotInRecentListThreshold;
        }

        //PAS-9549
        public void UpdateArchiveRestoreErrorMessage(Guid quoteID, string errorMessage)
        {
            // One of the two views must exist; the setting test then picks which one receives the
            // message, so it must match the view Initialize built.
            if (this.projectControlTree1 != null || this.projectControlGrid1 != null)
            {
                if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                {
                    this.projectControlGrid1.UpdateArchivedQuoteErrorMessage(quoteID, errorMessage);
                }
                else
                {
                    this.projectControlTree1.UpdateArchivedQuoteErrorMessage(quoteID, errorMessage);
                }
            }
        }
        #endregion

        //PAS-9549
        #region Helpers
        private List<Guid> FindAllSafeQuotes(List<Guid> oQuoteIDList)
        {
            // Depth-first expansion: each ID is followed by all of its descendants from the local
            // store. Example: A with children B and C, where B has child D, gives A, B, D, C. IDs
            // reached twice appear twice, and the walk expects the child links to contain no
            // cycles.
            List<Guid> returnList = new List<Guid>();
            foreach (Guid id in oQuoteIDList)
            {
                returnList.Add(id);
                returnList.AddRange(FindAllSafeQuotes(AppObject.LocalDataAccess.GetQuoteChildIDS(id)));
            }
            return returnList;
        }

        #endregion

        #region "Private Members / Variables"

        private List<clsQuotation> m_lOpenQuotes;
        private Button button2;
        /// <summary>
        /// Set by Initialize; read by almost every method for configuration and security checks.
        /// </summary>
        private clsApplicationObject AppObject;
        /// <summary>
        /// Static, so it is shared by all instances, matching the static events of
        /// ProjectControlTreeMfr that it guards.
        /// </summary>
        private static bool m_bManufactLoaded = false;

        private Button button1;
        private FlowLayoutPanel flpnlButtons;
        /// <summary>
        /// After Initialize at most one of the three view fields is non-null; the others stay null.
        /// </summary>
        private ProjectControlTree projectControlTree1;
        private ProjectControlTreeMfr projectControlTreeMfr1;
        private Panel pnlTree;
        private ProjectControlGrid projectControlGrid1;

        private System.ComponentModel.Container components = null;
        public delegate void UpdateControlDelegate();
        public delegate void UpdateControlDelegateGuid(Guid QuoteID);
        public delegate void UpdateProjectTreeBatchModeDelegate(bool BatchModeOn);

        //.-----------------------------------------------------------------------
        //
        // Summary:
        // public delegates for the events thrown by this form.
        //
        //.-----------------------------------------------------------------------
        public delegate void OnViewQuotesWithErrorsHandler();
        /// <summary>
        /// The bool reply matters in FindQuote, where false stops selecting further quotes.
        /// </summary>
        public delegate bool OnSelectedQuoteHandler( Guid gQuoteID );
        public delegate void OnDeleteQuoteHandler(Guid gQuoteID, bool justDoIt);
        public delegate void OnResetQuoteLastUpdateHandler(Guid gQuoteID);
        public delegate void OnResetQuoteLockHandler(Guid gQuoteID);
        /// <summary>
        /// Returns the new copy's ID; OnCopyQuote treats Guid.Empty as a failed copy.
        /// </summary>
        public delegate Guid OnCopyQuoteHandler(Guid gQuoteID);
        public delegate bool OnCreateAlternateHandler(Guid gQuoteID);
        public delegate bool OnUpdatePKHandler( Guid gQuoteID, bool DisplayUI );
        public delegate bool OnUpdatePriceHandler(Guid QuoteID);
        public delegate void OnUpdateDPRatingsHandler(Guid gQuoteID);
        public delegate void OnCreateNewQuoteHandler(string projectName);
        public delegate void OnCreateNewPurchaseOrderHandler(string ProjectName);
        public delegate void OnDeleteQuoteErrorHandler(Guid gQuoteID);
        //PAS-1010
        public delegate bool OnDeleteQuotesFromTreeHandler(List<Guid> quoteIDsToDelete, out List<Guid> quoteIDsNotDeleted);
        public delegate void OnSetQuoteFlagHandler(Guid gQuoteID, string sQuoteNumber);
        public delegate void OnClearQuoteFlagHandler(Guid gQuoteID);
        /// <summary>
        /// Takes the IDs to import, the info-only flag, the cache flag and an import mode the
        /// handler may change; the bool result is combined by FindQuote with |= to tell whether any
        /// import succeeded.
        /// </summary>
        public delegate bool OnImportQuotesHandler(System.Collections.ArrayList alQuoteID, bool ImportQuoteInfoOnly, bool UseQuoteCache, ref int importMode);
        public delegate void OnViewQuoteXMLHandler(Guid gQuoteID);
        public delegate void OnRenameProjectHandler(Guid gQuoteID, string NewName);
        public delegate void OnPrintQuoteHandler(Guid gQuoteID);
        public delegate bool OnSetQuoteCancelledStatusHandler(Guid gQuoteID, CanceledStatus CancelledStatus);
        public delegate void OnSetQuoteReadOnlyHandler(Guid gQuoteID, bool ReadOnly);
        public delegate void OnRemoveCertifyHandler(Guid gQuoteID);
        public delegate void OnDownloadQuoteHandler(Guid gQuoteID, bool SuppressMessage, bool LoadAllLines, bool UseQuoteCache, bool suppressErrorMessage);
        public delegate bool OnForecastClickedHandler(Guid gQuoteID);
        public delegate void OnRevertToActiveHandler(Guid gQuoteID);
        public delegate void OnCustomProcessHandler(Guid gQuoteID);
        public delegate void OnOpportunityHandler(string sProjectName);
        public delegate bool OnRefreshContractFolder();
        public delegate bool OnRefreshPendingFolder();
        public delegate void OnCancelProjectFolderUpdate(ReasonForLocalDownloadMessage folderUpdateToCancel);
        public delegate bool OnRefreshQuoteShellFolder(bool onLogin);
        public delegate void OnCreateCredit(clsQuotation oSourceQuote, clsQuotation oChildQuote);
        public delegate void OnOpenForReturn(clsQuotation oParentQuote, clsQuotation oReturnQuote);
        public delegate void OnCreateContractAdjustment(clsQuotation QuoteToAdjust);
        public delegate void OnViewManufacturingDetails(string quoteNumber);
        public delegate void OnUpdateAfterCopy(clsQuotation oQuote);

        //PAS-7958
        //PAS-3607
        public delegate bool OnIsQuoteOpen(Guid gQuoteID);

        public delegate void OnCreateServiceOrder(clsQuotation Quote);
        public delegate void OnAddTemplateOption(clsQuotation Quote);
        public delegate void OnCreateNewQuoteFromQuoteHandler(Guid sourceQuoteID);
        /// <summary>
        /// A false reply tells FindQuote to stop asking for tabs for the remaining restored quotes.
        /// </summary>
        public delegate bool OnAddTabForArchivedQuote(QuoteInfo quoteInfo);
        public delegate void OnLoadChildQuotesForTree(Guid quoteID);
        public delegate bool OnShipOrder(Guid quoteID);
        /// <summary>
        /// The host's reply is returned to the view unchanged by OnCloseOpenQuote.
        /// </summary>
        public delegate bool OnCloseQuote(Guid quoteID);
        public delegate void OnCustomMenuItemHandler(List<Guid> sourceQuoteIDList);
        public delegate void OnCreateTemplate(Guid quoteID);
        #endregion       
    }
}
