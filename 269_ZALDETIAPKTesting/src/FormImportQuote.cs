/*
 * Collects line item masters from existing quotes, turns them into PKTest records for the given
 * PKTestGroup and stores them, with a way to undo a cancelled run. Lines reach the import list in
 * two ways: a single quote-number search that fills the left list with lines matching the group's
 * configurator type, or CSV files of quote number and line number pairs read on a separate thread.
 * Both paths go through AddSelectedLine, which keeps the import ListView and the
 * m_oLineItemMastersToImport set in step. Import converts that set to PKTests, optionally runs a
 * conversion dialog, then hands the list to a BackgroundWorker that adds each test and records the
 * ones it stored. If the user cancels mid-import and agrees to roll back, the same worker is
 * restarted in rollback mode to delete those recorded tests by ID.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.AdvancedSearch;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.Errorhandler;
using ZALDETIA.IDataAccess;
using ZALDETIA.PKTesting.Properties;
using ZALDETIA.QuoteManagement;
using ZALDETIA.PKTesting.PKTestingResources;

namespace ZALDETIA.PKTesting
{
    /// <summary>
    /// Dialog that searches our quotes by quote number and extracts test cases from
    /// existing applicable line items. These <see cref="PKTest"/> are then modified as appropriate
    /// and imported to our current group.
    /// </summary>
    public class FormImportQuote : Form
    {
        /// <summary>
        /// Help provider built in the constructor rather than in InitializeComponent; it points the
        /// form at a topic inside the compiled help file.
        /// </summary>
        private HelpProvider hpHelpProvider;

        #region Constants

        /// <summary>
        /// Constant for the help file name.
        /// </summary>
        private const String HELP_FILE_NAME = "CenterPoint.chm";

        /// <summary>
        /// Constant for the help file topic.
        /// </summary>
        private const String HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/PK_Testing.htm";

        #endregion

        #region Private Member Variables

        /// <summary>
        /// Quotes downloaded by the CSV reader, keyed by quote ID, so several CSV lines from one
        /// quote trigger one download; cleared at the start of each import, not between CSV loads.
        /// </summary>
        private Dictionary<Guid, clsQuotation>  m_dcQuotesToBeImported = new Dictionary<Guid, clsQuotation>();
        private ZALDETIA.ApplicationObject.clsApplicationObject            m_oAppObject;                   // application object
        private ZALDETIA.CommonLibrary.PKTestGroup                         m_oGroup;                       // PK test group
        /// <summary>
        /// Created lazily by GetSearchObject and reused for every search, so its QuoteNumber field
        /// keeps whatever value was set last.
        /// </summary>
        private ZALDETIA.AdvancedSearch.BaseAdvancedSearch                 m_oSearch;                      // manufacturing search
        /// <summary>
        /// Tests that AddPKTest stored during the current import, each carrying its new PKTestID;
        /// the rollback pass deletes exactly these.
        /// </summary>
        private PKTestList                                            m_lImportedPKTests = new PKTestList();
        /// <summary>
        /// Snapshot of the skip-PK checkbox taken when Import is pressed; read by the worker
        /// thread.
        /// </summary>
        private bool                                                  m_bSkipUpdatePKForImport;
        /// <summary>
        /// Snapshot of the skip-BOM checkbox; DoWork regenerates BOMs only when PK update is
        /// skipped and this is false.
        /// </summary>
        private bool                                                  m_bSkipUpdatePKAndBOMGenerationForImport;
        /// <summary>
        /// Chooses DoWork's branch: false adds tests, true deletes m_lImportedPKTests; it also
        /// switches how progress and completion are reported.
        /// </summary>
        private bool                                                  m_bRollbackImport;
        /// <summary>
        /// Wrappers behind listViewImportLineItems; membership decides duplicates in
        /// AddSelectedLine, and GetList copies it for import.
        /// </summary>
        private HashSet<LineItemMasterWrapper>                        m_oLineItemMastersToImport = new HashSet<LineItemMasterWrapper>();
        /// <summary>
        /// Incremented on the worker thread for each test that fails to store; read by
        /// ProgressChanged and RunWorkerCompleted and reset on each import.
        /// </summary>
        int                                                           m_iFailedImportedPKTestCount;
        /// <summary>
        /// Relative path, so the log is written in the process's current directory; it is opened in
        /// append mode and never truncated here.
        /// </summary>
        private const string                                          IMPORT_ERRORS_LOG_FILENAME = "PKTestQuoteImportErrors.log";

        #endregion

        #region Designer Member Variables

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.GroupBox groupBoxSearch;
        private System.Windows.Forms.GroupBox groupBoxLineItems;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.GroupBox groupBoxLineItemToImport;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button buttonGetLineItems;
        private System.Windows.Forms.TextBox textBoxQuoteNumber;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ListView listViewLineItems;
        private System.Windows.Forms.Button buttonAdd;
        private System.Windows.Forms.ListView listViewImportLineItems;
        private System.Windows.Forms.ColumnHeader columnLineNumber;
        private System.Windows.Forms.ColumnHeader columnHeaderQuoteNumber;
        private System.Windows.Forms.ColumnHeader columnHeaderLineNumber;
        private System.Windows.Forms.ColumnHeader columnHeaderDesc;
        private System.Windows.Forms.ColumnHeader columnHeaderDescr;
        private System.Windows.Forms.Button buttonImport;
        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton tsbtnAddLineItemsToImportFromCSV;
        private System.Windows.Forms.ToolStripButton tsbtnRemoveLineItemToImport;
        private System.Windows.Forms.CheckBox chkSkipPKUpdate;
        private System.Windows.Forms.StatusStrip statusStrip1;
        private System.Windows.Forms.ToolStripProgressBar tspbImportProgress;
        private System.Windows.Forms.ToolStripStatusLabel tslblSuccessfulImportStatus;
        private System.Windows.Forms.Button btnCancel;
        /// <summary>
        /// Runs both the add pass and the rollback pass; InitializeComponent turns on progress
        /// reporting and cancellation for it.
        /// </summary>
        private System.ComponentModel.BackgroundWorker bgImportLineItems;
        private System.Windows.Forms.OpenFileDialog openFileDialogCSV;
        private System.Windows.Forms.ToolStripStatusLabel tslblCancelling;
        private System.Windows.Forms.CheckBox chkSkipBOMGeneration;
        private System.Windows.Forms.ToolStripStatusLabel tslblFailedImportStatus;
        /// <summary>
        /// Bound by FillConfiguratorContext to name/value pairs; its SelectedValue is cast to
        /// WebConfiguratorContext for every imported test.
        /// </summary>
        private System.Windows.Forms.ComboBox cboContext;
        private System.Windows.Forms.Label lblConfiguratorContext;

        #endregion

        #region Constructors

        /// <summary>
        /// The constructor.
        /// </summary>
        /// <param name="icon">
        /// Icon to display in window title bar.
        /// </param>
        /// <param name="appObject">
        /// The application object.
        /// </param>
        /// <param name="group">
        /// The PK test group.
        /// </param>
        public FormImportQuote(Icon icon, ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.PKTestGroup group)
        {
            // Must run first: FillConfiguratorContext below fills cboContext, which
            // InitializeComponent creates.
            this.InitializeComponent();

            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = FormImportQuote.HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, FormImportQuote.HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            this.Icon = icon;
            this.m_oAppObject = appObject;
            this.m_oGroup = group;

            // The context list is filled once; the user's choice is read when Import is pressed.
            FillConfiguratorContext();
        }

        #endregion

        #region Event Handlers

        /// <summary>
        /// Searches for a quote from our company if using local app, but for all companies if we 
        /// are using the web service.
        /// </summary>
        private void SearchForOurQuotes()
        {
            // initialize the cursor
            Cursor.Current = Cursors.WaitCursor;

            // determine if the quote exists; this will dowload a "fairly light" quote object
            Guid quoteID = this.GetQuoteIDForQuoteNumber(textBoxQuoteNumber.Text);
            // Guid.Empty is GetQuoteIDForQuoteNumber's signal that the search returned no rows.
            if (quoteID != Guid.Empty)
            {
                // download the quote
                clsQuotation oQuote = this.DownloadQuote(quoteID);

                // load the list of possible line items
                this.LoadLineItems(oQuote);

                // The wait cursor is reset before the warning box below can be shown.
                Cursor.Current = Cursors.Default;

                // check for no line items - if we dont have any applicable line items the cant do anything
                if (this.listViewLineItems.Items.Count == 0)
                {
                    // Reached when the quote exists but no line's first item uses the group's
                    // configurator type; that type is appended to the message.
                    ZALDETIABox.Show(PKTestingResources.Strings.NoLinesFoundForConfiguratorType + this.m_oGroup.ConfiguratorType.ToString(), PKTestingResources.Strings.Warning);
                }
            }
            else
            {
                // no quotes found from our own company
                Cursor.Current = Cursors.Default;
                ZALDETIABox.Show(PKTestingResources.Strings.NoDataFound, PKTestingResources.Strings.Warning);
                // Empties the search list so lines from an earlier quote can't be added after a
                // failed search.
                this.ClearList();
            }
        }

        /// <summary>
        /// Gets the quote ID or empty guid
        /// </summary>
        /// <param name="quoteNumber">
        /// quote number to look for
        /// </param>
        /// <returns></returns>
        private Guid GetQuoteIDForQuoteNumber(string quoteNumber)
        {
            // Returned unchanged when the search yields no rows.
            Guid quoteID = Guid.Empty;

            // get the search object
            BaseAdvancedSearch oSearch = this.GetSearchObject();
            // The cached search object keeps field values between calls, so the QuoteNumber field
            // is overwritten on each call; only the first field with that name is set.
            List<Field> fields = oSearch.SearchObject.FieldsList;
            for (int i = 0; i < fields.Count; i++)
            {
                Field field = (Field)fields[i];
                if (field.FieldName == "QuoteNumber")
                {   
                    field.Value = quoteNumber;
                    break;
                }
            }

            // Only non-manufacturer users switch between web service and local search by network
            // availability; for manufacturers the flag stays as the search object has it.
            if (!this.m_oAppObject.User.Manufacturer)
            {
                if (this.m_oAppObject.NetworkIsAvailable)
                {
                    oSearch.UseWebService = true;
                }
                else
                {
                    oSearch.UseWebService = false;
                }
            }
            // The search runs synchronously on the calling thread, which is the CSV reader thread
            // when called from ImportLineItemMastersFromCSVThreaded.
            SearchResult oResult = oSearch.DoSearch();

            // Only the first row is used; if several quotes match, the rest are ignored.
            if (oResult.SearchResultList.Count > 0)
            {
                FieldCollection oField = (FieldCollection)oResult.SearchResultList[0];
                // The row's first field is parsed as a GUID; a value that is not one makes the
                // Guid constructor throw FormatException.
                quoteID = new Guid(((Field)oField.FieldsList[0]).Value);
            }

            return quoteID;
        }

        /// <summary>
        /// Downloads the quote.
        /// The method used to download quotes is different depending on whether the
        /// app is internal or external
        /// </summary>
        /// <param name="quoteID">
        /// quote ID
        /// </param>
        /// <returns></returns>
        /// <exception cref="Exception">
        /// </exception>
        private clsQuotation DownloadQuote(Guid quoteID)
        {
            // Manufacturer users read the quote straight through data access; everyone else loads
            // it through QuoteImport.
            if (m_oAppObject.User.Manufacturer)
            {
                return DownloadQuoteInternal(quoteID);
            }
            else
            {
                return DownloadQuoteExternal(quoteID);
            }
        }

        /// <summary>
        /// Downloads the quote externally.
        /// </summary>
        /// <param name="quoteID">
        /// quote ID
        /// </param>
        /// <returns></returns>
        /// <exception cref="Exception">
        /// </exception>
        private clsQuotation DownloadQuoteExternal(Guid quoteID)
        {
            // Returns whatever quote DoImportQuoteAndLoadQuote loads; the boolean flags are passed
            // to it as they stand.
            return new ZALDETIA.QuoteManagement.QuoteImport(m_oAppObject).DoImportQuoteAndLoadQuote(quoteID, false, true, false, false, false);
        }

        /// <summary>
        /// Downloads the quote internally.
        /// </summary>
        /// <param name="gQuoteID">
        /// quote ID
        /// </param>
        /// <returns></returns>
        private clsQuotation DownloadQuoteInternal(Guid gQuoteID)
        {
            // Builds a partial quote: only ID, number and line item masters are filled, and every
            // other property keeps the clsQuotation default.
            clsQuotation oQuote = new clsQuotation();

            // fetch full info for the quote
            IDataAccess.QuoteLimitedInfo qf = m_oAppObject.DataAccess.GetQuoteLimitedInfo(gQuoteID, false);
            oQuote.QuotationID = qf.QuoteID;
            oQuote.QuoteNumber = qf.QuoteNumber;
      
            // fill the LIMs
            foreach (clsLineItemMaster lim in m_oAppObject.RemoteDataAccessSQL.GetAllLineItemMasters(oQuote.QuotationID))
            {
                oQuote.AddLineItemMaster(lim);
            }

            return oQuote;
        }

        /// <summary>
        /// Loads the line items into the Listview that meet our criteria.
        /// </summary>
        private void LoadLineItems(clsQuotation oQuote)
        {
            // BeginUpdate and EndUpdate suspend repainting while the list is rebuilt.
            this.listViewLineItems.BeginUpdate();
            this.listViewLineItems.Items.Clear();

            // A null quote leaves the list empty, which SearchForOurQuotes reports as no
            // applicable lines.
            if (oQuote != null)
            {
                // load all line items whose configurator type is the one being asked
                foreach (clsLineItemMaster oLIM in oQuote.LineItemMasters)
                {
                    // A LIM qualifies only if it has at least one line item and its first item's
                    // configurator type equals the group's; the count check keeps LineItems[0]
                    // from being read on an empty LIM.
                    if (oLIM.LineItemCount() > 0 && ((clsLineItem)oLIM.LineItems[0]).ConfiguratorType == this.m_oGroup.ConfiguratorType)
                    {
                        // Wrappers from a search carry UserQuoteNumber, whereas the CSV path
                        // builds them with QuoteNumber.
                        this.LoadCurrentLineItemMaster(oQuote.UserQuoteNumber, oLIM);
                    }
                }
            }

            this.listViewLineItems.EndUpdate();
        }

        /// <summary>
        /// Inserts a single line item/lim to the current list of line items
        /// </summary>
        /// <param name="oLIM"></param>
        private void LoadCurrentLineItemMaster(string QuoteNumber, clsLineItemMaster oLIM)
        {
            // Each row shows the display line number and the first item's description; the Tag
            // wrapper is what buttonAdd_Click reads.
            ListViewItem item = new ListViewItem();
            item.Text = oLIM.NumberForDisplay.ToString();
            item.SubItems.Add(((clsLineItem)oLIM.LineItems[0]).Description);

            LineItemMasterWrapper wrap = new LineItemMasterWrapper(oLIM, QuoteNumber);
            item.Tag = wrap;

            this.listViewLineItems.Items.Add(item);
        }

        /// <summary>
        /// Empties only the search-result list; the import list and its set are untouched.
        /// </summary>
        private void ClearList()
        {
            listViewLineItems.BeginUpdate();
            listViewLineItems.Items.Clear();
            listViewLineItems.EndUpdate();
        }

        /// <summary>
        /// Get the advanced search object.
        /// </summary>
        /// <returns></returns>
        private ZALDETIA.AdvancedSearch.BaseAdvancedSearch GetSearchObject()
        {
            // Built once per dialog; later calls reuse it. The manufacturer flag and its negation
            // are passed in as they stand.
            if(this.m_oSearch == null)
            {
                // initialize the base search
                this.m_oSearch = new ZALDETIA.AdvancedSearch.BaseAdvancedSearch(
                    this.m_oAppObject.User.UserID, 
                    this.m_oAppObject.User.Manufacturer, 
                    !this.m_oAppObject.User.Manufacturer, 
                    this.m_oAppObject.DataAccess, 
                    this.m_oAppObject);

                // initialize web services
                ArrayList webServices = new ArrayList();
                // Four remote servers are registered in this order, together with the quote
                // service setting, before Initialize is called.
                webServices.Add(this.m_oAppObject.AppConfig.RemoteServer1);
                webServices.Add(this.m_oAppObject.AppConfig.RemoteServer2);
                webServices.Add(this.m_oAppObject.AppConfig.RemoteServer3);
                webServices.Add(this.m_oAppObject.AppConfig.RemoteServer4);
                this.m_oSearch.InitializeWebService(webServices, this.m_oAppObject.AppConfig.QuoteService);
                
                // initialize searches
                this.m_oSearch.Initialize();
            }
            return this.m_oSearch;
        }

        /// <summary>
        /// Handles the user pressing the "Get Line Items" button.
        /// </summary>
        private void buttonGetLineItems_Click(object sender, EventArgs e)
        {
            // Only empty text is refused; whitespace passes and goes to the search.
            if (this.textBoxQuoteNumber.Text.Length > 0)
            {
                this.SearchForOurQuotes();
            }
            else
            {
                ZALDETIABox.Show(PKTestingResources.Strings.AQuoteNumberIsRequired, PKTestingResources.Strings.Error);
            }
        }

        /// <summary>
        /// Adds the specified wrapper to the list of lines that will be imported.
        /// </summary>
        private void AddSelectedLine(LineItemMasterWrapper wrapper)
        {
            // Duplicates are decided by membership in the set, so adding the same line twice, by
            // search or CSV, leaves one row.
            if (!LineAlreadyAdded(wrapper))
            {
                ListViewItem item = new ListViewItem();

                clsLineItemMaster oLIM = wrapper.LineItemMaster;

                // Import rows show quote number, display line number and first item description.
                item.Text = wrapper.QuoteNumber;
                item.SubItems.Add(oLIM.NumberForDisplay.ToString());
                item.SubItems.Add(((clsLineItem)oLIM.LineItems[0]).Description);
                item.Tag = wrapper;
                this.listViewImportLineItems.Items.Add(item);
                // ListView row and set entry are added together; buttonRemove_Click removes both.
                this.m_oLineItemMastersToImport.Add(wrapper);
                // Import becomes available as soon as one row exists.
                this.buttonImport.Enabled = true;
            }
        }

        private bool LineAlreadyAdded(LineItemMasterWrapper wrapper)
        {
            return this.m_oLineItemMastersToImport.Contains(wrapper);
        }

        /// <summary>
        /// Adds every selected search row; rows already in the import list are skipped silently.
        /// </summary>
        private void buttonAdd_Click(object sender, EventArgs e)
        {
            this.listViewImportLineItems.BeginUpdate();
            foreach (ListViewItem item in this.listViewLineItems.Items)
            {
                if (item.Selected)
                {
                    this.AddSelectedLine((LineItemMasterWrapper)item.Tag);
                }
            }

            this.listViewImportLineItems.EndUpdate();
        }

        /// <summary>
        /// Handles the user pressing the "Remove" button.
        /// </summary>
        private void buttonRemove_Click(object sender, EventArgs e)
        {
            ArrayList itemsToRemove = new ArrayList();

            this.listViewImportLineItems.BeginUpdate();

            // collect the selected items first because they can't be removed while enumerating
            foreach (ListViewItem item in this.listViewImportLineItems.Items)
            {
                if (item.Selected)
                {
                    itemsToRemove.Add(item);
                }
            }

            foreach (ListViewItem item in itemsToRemove)
            {
                this.listViewImportLineItems.Items.Remove(item);
                // Removing the wrapper from the set lets the same line be added again later.
                LineItemMasterWrapper wrap = (LineItemMasterWrapper)item.Tag;
                this.m_oLineItemMastersToImport.Remove(wrap);
            }

            this.listViewImportLineItems.EndUpdate();

            // Import is disabled once the list becomes empty.
            this.buttonImport.Enabled = this.listViewImportLineItems.Items.Count > 0;
        }

        /// <summary>
        /// Handles the user pressing the "Import" button.  This takes the list of line items
        /// to be imported and adds them as test cases to the current group.
        /// </summary>
        private void buttonImport_Click(object sender, EventArgs e)
        {
            #region prep work

            // Per-run state is reset; with m_bRollbackImport false, DoWork adds rather than
            // deletes.
            this.m_bRollbackImport = false;
            this.m_dcQuotesToBeImported.Clear();
            this.m_lImportedPKTests.Clear();
            // get boolean values for skipping pk conversion from the checkbox
            this.m_bSkipUpdatePKAndBOMGenerationForImport = this.chkSkipBOMGeneration.Checked; // this need to be first
            this.m_bSkipUpdatePKForImport = this.chkSkipPKUpdate.Checked;
            // Failure count starts at zero for each run.
            m_iFailedImportedPKTestCount = 0;
            // During an import Cancel requests cancellation of the worker instead of closing the
            // dialog.
            this.btnCancel.Enabled = true;
            this.tslblFailedImportStatus.Visible = false;

            #endregion

            // get the converted data
            // first, convert the line item masters to PKTests
            PKTestList oCurrentList = new PKTestList();
            try
            {
                this.Cursor = Cursors.WaitCursor;
                // Converts a snapshot of the set (GetList) into tests for this group on the UI
                // thread, under a wait cursor.
                oCurrentList = CommonFunctions.CreatePKTestsFromLineItemMaster(
                    this.GetList(),
                    this.m_oGroup.PKTestGroupID, 
                    this.m_bSkipUpdatePKForImport,
                    this.m_bSkipUpdatePKForImport,
                    this.m_bSkipUpdatePKForImport);
                // Every test gets the selected context; one test whose configurator class differs
                // from the group's aborts the whole import before anything is written.
                foreach (PKTest test in oCurrentList)
                {
                    // apply the context
                    test.ConfiguratorContext = (WebConfiguratorContext)cboContext.SelectedValue;

                    // check for the correct configurator class
                    if (test.ConfiguratorClass != this.m_oGroup.ConfiguratorClass)
                    {
                        this.Cursor = Cursors.Default;
                        MessageBox.Show(PKTestingResources.Strings.TheConfiguratorClassOfAnItemBeingImportedDoesNotMatchTheConfiguratorClassOfCurrentGroup, PKTestingResources.Strings.ConfiguratorClassMismatch, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        // Returning from inside try still runs the finally block, so the cursor is
                        // reset.
                        return;
                    }
                }
            }
            finally
            {
                this.Cursor = Cursors.Default;
            }

            // assume this value as true in case we dont have powerKnot conversion
            bool oContinueWithPKTesting = true;

            // second, run the PK and BOM conversion (if desired) at this point so that any failures will not affect our data
            if (!this.m_bSkipUpdatePKForImport)
            {
                // get the latest configurator information
                ConfiguratorStruct oCurrentConfigurator = this.GetConfiguratorInfo();

                // call the conversion object
                PKConversionQuote oConversion = new PKConversionQuote(
                    this.m_oAppObject, 
                    this.m_oAppObject.DataAccess, 
                    oCurrentList, 
                    true, 
                    true, 
                    true, 
                    CanRunNomenclatureUpdate(oCurrentConfigurator), 
                    oCurrentConfigurator);

                // The conversion runs on a pool thread while ShowDialog below blocks this handler
                // in a modal loop; WorkThreadPKConversionQuote marshals its finish back to the
                // dialog.
                ThreadPool.QueueUserWorkItem(new WaitCallback(this.WorkThreadPKConversionQuote), oConversion);
                // Only OK continues; any other result stops before any database write.
                oContinueWithPKTesting = (oConversion.ShowDialog() == DialogResult.OK);
                // Tests returned by the conversion replace the list built above.
                oCurrentList = oConversion.UpdatedPKTests;
                // Disposed only after UpdatedPKTests has been read.
                oConversion.Dispose();
            }

            // third, update the database using a backgroundworker thread
            if (oContinueWithPKTesting)
            {
                // Inputs stay disabled while the worker runs; RunWorkerCompleted re-enables them.
                this.SetFormEnabledForImport(false);
                this.tslblSuccessfulImportStatus.Visible = this.tspbImportProgress.Visible = true;
                this.tslblSuccessfulImportStatus.Text = PKTestingResources.Strings.BeginningImport;
                // The list goes to the worker as its argument; DoWork reads it from e.Argument.
                this.bgImportLineItems.RunWorkerAsync(oCurrentList);
            }
        }

        /// <summary>
        /// Toggles every input that could change the import list or options.
        /// </summary>
        private void SetFormEnabledForImport(bool enabled)
        {
            this.groupBoxSearch.Enabled = enabled;
            this.groupBoxLineItems.Enabled = enabled;
            this.toolStrip1.Enabled = enabled;
            this.listViewImportLineItems.Enabled = enabled;
            this.chkSkipPKUpdate.Enabled = enabled;
            this.chkSkipBOMGeneration.Enabled = enabled;
            this.buttonGetLineItems.Enabled = enabled;
            this.chkSkipPKUpdate.Enabled = enabled;
            this.tsbtnAddLineItemsToImportFromCSV.Enabled = enabled;
            this.tsbtnRemoveLineItemToImport.Enabled = enabled;
            // Import stays disabled on an empty list whatever enabled says; after a successful
            // import the list is cleared, so re-enabling leaves Import off.
            if (this.listViewImportLineItems.Items.Count == 0)
            {
                this.buttonImport.Enabled = false;
                return;
            }
            this.buttonImport.Enabled = enabled;
        }

        /// <summary>
        /// Gets the latest configurator information.
        /// </summary>
        /// <returns></returns>
        private ConfiguratorStruct GetConfiguratorInfo()
        {
            // Fetches the newest version of the configurator whose ID matches the group's
            // configurator type.
            ConfiguratorStruct oConfigurator = this.m_oAppObject.LocalDataAccess.GetNewestVersion(
                this.m_oAppObject.LocalDataAccess.GetConfiguratorID(this.m_oGroup.ConfiguratorType), 
                false, 
                false);
            // ClassToLoad is overridden with the group's class, so the loaded class matches the
            // imported tests.
            oConfigurator.ClassToLoad = this.m_oGroup.ConfiguratorClass;
            return oConfigurator;
        }

        private void WorkThreadPKConversionQuote(object o)
        {
            // Runs on a thread-pool thread; the argument is the conversion dialog queued by
            // buttonImport_Click.
            PKConversionQuote form = o as PKConversionQuote;
            try
            {
                // Initialize and the conversion both run here, off the UI thread.
                form.Initialize();
                form.RunConversion(true);
            }
            catch (ThreadAbortException)
            {
                // no special handling required
            }
            finally
            {
                // The finally re-enables the dialog's cancel button even after a
                // ThreadAbortException.
                if (form != null)
                {
                    // Finish is called only when ContinueWithOutUserClick is set; otherwise the
                    // user closes the dialog.
                    MethodInvoker finish = delegate
                    {
                        form.CancelBtn.Enabled = true;
                        if (form.ContinueWithOutUserClick)
                        {
                            form.Finish();
                        }
                    };
                    // Invoke blocks this thread until the UI thread has run the delegate.
                    if (form.InvokeRequired)
                    {
                        form.Invoke(finish);
                    }
                    else
                    {
                        finish();
                    }
                }
            }
        }

        /// <summary>
        /// Gets a list version of the LineItemMasters to be imported
        /// </summary>
        /// <returns></returns>
        private List<LineItemMasterWrapper> GetList()
        {
            // Copies the set, so the conversion works on a snapshot; order follows set
            // enumeration, not ListView order.
            return new List<LineItemMasterWrapper>(m_oLineItemMastersToImport);
        }

        /// <summary>
        /// Sets the backgroundworker process to delete the test case just imported
        /// </summary>
        private void RollbackImportedTestCases()
        {
            // Set before starting, so DoWork takes the delete branch and ProgressChanged reports
            // deletions.
            this.m_bRollbackImport = true;
            // Called from RunWorkerCompleted, when IsBusy is already false; the first
            // RunWorkerAsync sets IsBusy and ends the loop.
            while (!this.bgImportLineItems.IsBusy)
            {
                this.bgImportLineItems.RunWorkerAsync(m_lImportedPKTests);
            }
        }

        /// <summary>
        /// LogsImportException to file
        /// </summary>
        /// <param name="ex"></param>
        /// <param name="testCase"></param>
        void LogImportExceptionsToFile(Exception ex, PKTest testCase)
        {
            // Any exception while writing is swallowed, so a logging failure never escapes into
            // DoWork's catch.
            try
            {
                // Append mode; each entry is a timestamp and test name followed by the full
                // exception text.
                using (StreamWriter s = new StreamWriter(IMPORT_ERRORS_LOG_FILENAME, true))
                {
                    s.WriteLine("[" + DateTime.Now.ToString() + "] " + testCase.Name);
                    s.WriteLine(ex.ToString());
                    s.Flush();
                    s.Close();
                }
            }
            catch {}            
        }

        /// <summary>
        /// Imports the selected line items
        /// </summary>
        /// <param name="data"></param>
        /// <devnote>
        /// Yes, this inconsistently uses network data access and local data access.  This is 
        /// what I tested, and I noticed no problems.
        /// </devnote>
        private void ImportLineItemMastersFromCSVThreaded(object data)
        {
            // Runs on a separate thread with the file names chosen in the open dialog, so every UI
            // change goes through Invoke.
            string[] fileList = data as string[];

            if (data != null)
            {
                foreach (string file in fileList)
                {
                    try
                    {
                        // BeginUpdate here pairs with EndUpdate in the finally, once per file,
                        // even when a file throws.
                        this.Invoke((MethodInvoker)delegate
                        {
                            this.Cursor = Cursors.WaitCursor;
                            listViewImportLineItems.BeginUpdate();
                        });

                        // open the file with the stream reader
                        // each line contains one line item master
                        // the first is quote number and the second is line number
                        using (StreamReader sr = new StreamReader(file))
                        {
                            // Peek returns -1 at end of stream.
                            while (sr.Peek() > -1)
                            {
                                // read the line
                                string line = sr.ReadLine();

                                // Blank lines are skipped.
                                if (!String.IsNullOrEmpty(line))
                                {
                                    // trim the line just in case there's a poorly place carriage return
                                    line = line.Trim();

                                    // separate the two values
                                    string[] values = line.Split(new string[] { "," }, StringSplitOptions.RemoveEmptyEntries);

                                    // Example: "Q1, 5" gives "Q1" and "5"; "Q1,,5" also gives "Q1"
                                    // and "5" because empty entries are dropped; a line with one
                                    // value is skipped and extra columns are ignored.
                                    if (values.Length >= 2)
                                    {
                                        // pull the values out
                                        string sQuoteNumber = values[0].Trim();
                                        string sLineNumber = values[1].Trim();

                                        // Each CSV line runs its own synchronous search, even for
                                        // a quote already cached below.
                                        Guid quoteID = this.GetQuoteIDForQuoteNumber(sQuoteNumber);

                                        if (quoteID != Guid.Empty)
                                        {
                                            clsQuotation quote = null;
                                            // Reuses a quote already downloaded by an earlier line
                                            // or file.
                                            if (m_dcQuotesToBeImported.ContainsKey(quoteID))
                                            {
                                                quote = m_dcQuotesToBeImported[quoteID];
                                            }
                                            else
                                            {
                                                // The result is cached even when null; a null quote
                                                // is skipped below.
                                                quote = this.DownloadQuote(quoteID);
                                                m_dcQuotesToBeImported.Add(quoteID, quote);
                                            }

                                            if (quote != null)
                                            {
                                                clsLineItemMaster oLIM = null;
                                                foreach (clsLineItemMaster lim in quote.LineItemMasters)
                                                {
                                                    if (lim.NumberForDisplay.ToString() == sLineNumber.ToString() 
                                                        && lim.LineItemCount() > 0 && ((clsLineItem)lim.LineItems[0]).ConfiguratorType == this.m_oGroup.ConfiguratorType)
                                                    {
                                                        oLIM = lim;
                                                        break;
                                                    }
                                                }

                                                if (oLIM != null)
                                                {
                                                    LineItemMasterWrapper wrap = new LineItemMasterWrapper(oLIM, quote.QuoteNumber);
                                                    // AddSelectedLine touches the ListView and the set,
                                                    // so it runs on the UI thread; duplicates are
                                                    // dropped there.
                                                    this.Invoke((MethodInvoker)delegate { this.AddSelectedLine(wrap); });
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // An exception ends the current file, skipping its remaining lines, shows
                        // the error dialog, and the loop moves on to the next file.
                        using (ErrorHandler oErrorHandler = new ErrorHandler(ex))
                        {
                            oErrorHandler.ShowDialog();
                        }
                    }
                    finally
                    {
                        // Cursor and EndUpdate are restored on the UI thread after every file.
                        this.Invoke((MethodInvoker)delegate
                        {
                            this.Cursor = Cursors.Default;
                            listViewImportLineItems.EndUpdate();
                        });
                    }
                }
            }
        }

        /// <summary>
        /// Fills the Configurator context.
        /// </summary>
        private void FillConfiguratorContext()
        {
            // Lists every context value except PriceRequest, keyed by its localized name.
            cboContext.Items.Clear();
            Dictionary<string, int> contextValues = new Dictionary<string, int>();
            foreach (int context in Enum.GetValues(typeof(WebConfiguratorContext)))
            {
                if (context != (int)WebConfiguratorContext.PriceRequest)
                {
                    // Dictionary.Add throws ArgumentException if two values share a localized
                    // name.
                    contextValues.Add(EnumUIStaticLibrary.GetLocalizedName((WebConfiguratorContext)context, CommonLibraryResources.Strings.ResourceManager), context);
                }
            }
            // The BindingSource yields KeyValuePair items: Key is shown, and the int Value becomes
            // SelectedValue, cast back to the enum at import.
            cboContext.DataSource = new BindingSource(contextValues, null);
            cboContext.DisplayMember = "Key";
            cboContext.ValueMember = "Value";
        }

        #endregion

        #region Backgroundworker event handlers

        private void tsbtnAddLineItemsToImportFromCSV_Click(object sender, EventArgs e)
        {
            // Several files may be chosen; the thread and the file names go to the box helper,
            // which starts the thread with them.
            if (this.openFileDialogCSV.ShowDialog() == DialogResult.OK && this.openFileDialogCSV.FileNames.Length > 0)
            {
                ASITBox.Show(new Thread(ImportLineItemMastersFromCSVThreaded), PKTestingResources.Strings.AddingLineItems, this.Text, false, openFileDialogCSV.FileNames);
            }
        }

        private void bgImportLineItems_DoWork(object sender, DoWorkEventArgs e)
        {
            // Runs on the worker thread; the argument is the converted list or, in rollback,
            // m_lImportedPKTests itself.
            PKTestList list = e.Argument as PKTestList;
            if (list != null)
            {
                if (!this.m_bRollbackImport)
                {
                    Hashtable oConfigurators = null;
                    ConfiguratorStruct oCurConfigurator = null;

                    // update PK Configuration values requires running nomenclature for each test case
                    // therefor in order to to update pk configuration val not nomenclature,
                    // override is needed in CallConfigurator bcs recalculateNomenclature required a controlHolder
                    if (m_bSkipUpdatePKForImport && !m_bSkipUpdatePKAndBOMGenerationForImport)
                    {
                        // All configurators, keyed by ConfiguratorID, are loaded once for
                        // CallConfigurator, and only when BOMs are regenerated; a repeated ID
                        // would make Hashtable.Add throw.
                        ConfiguratorStructList oConfiguratorInfo = m_oAppObject.LocalDataAccess.GetAllConfigurators(true, false, false);
                        oConfigurators = new Hashtable();
                        foreach (ConfiguratorStruct configurator in oConfiguratorInfo)
                        {
                            oConfigurators.Add(configurator.ConfiguratorID, configurator);
                        }

                        oCurConfigurator = GetConfiguratorInfo();

                    }

                    // Cancellation is checked before each test, so the current one finishes:
                    // cancelling during test 3 of 10 leaves tests 1 to 3 stored.
                    for (int i = 0; i < list.Count; i++)
                    {
                        PKTest item = list[i];

                        // a failed test case is counted and logged, and the import goes on with the next one
                        try
                        {
                            if (!this.bgImportLineItems.CancellationPending)
                            {
                                //  implement the update PK Configuration
                                if (m_bSkipUpdatePKForImport && !m_bSkipUpdatePKAndBOMGenerationForImport)
                                {
                                    // get quote for PKTest
                                    clsQuotation oQuote = CommonFunctions.GetQuote(this.m_oAppObject, this.m_oAppObject.PKTestDataAccess.GetClientIDFromPKGroup(item.PKTestGroupID), null, String.Empty, false);
                                    
                                    // apply the pk settings to the quote in case they are needed for pricing
                                    CommonFunctions.ApplyLinePKAttributesToQuote(oQuote, item);

                                    // A new CallConfigurator is built for each test, using the
                                    // quote that carries that test's PK attributes.
                                    CallConfigurator oConfig = new CallConfigurator(
                                        oCurConfigurator,
                                        m_oAppObject,
                                        null,
                                        oQuote,
                                        oConfigurators);

                                    // The configurator is told not to use the latest PK, to ignore
                                    // brand version filtering and to skip user brand access
                                    // checks.
                                    oConfig.UseLatestPK = false;
                                    oConfig.RespectBrandVersionFilteringRule = false;
                                    oConfig.SkipUserBrandAccessChecks = true;

                                    // A line item master is rebuilt from the test so the
                                    // configurator can produce its BOM.
                                    clsLineItemMaster lim = CommonFunctions.GetLineItemMasterFromPKTestForConfigurator(item, oCurConfigurator, m_oAppObject);

                                    // The generated BOM replaces the test's BOM before it is
                                    // stored.
                                    item.BOM = oConfig.GenerateBOM(lim); // call config and get the BOM with nomenclature
                                }

                                // The item is recorded only after AddPKTest succeeds, so rollback
                                // deletes only tests that were stored.
                                int id = this.m_oAppObject.PKTestDataAccess.AddPKTest(item); // add the single item
                                item.PKTestID = id; // set the item's PKtestID so the backgroundthread has the id
                                this.m_lImportedPKTests.Add(item); // add item to list in order to delete in _Completed
                            }
                            else
                            {
                                e.Cancel = true;
                                return;
                            }
                        }
                        catch (Exception ex)
                        {
                            // The failure is counted and logged, and the loop goes on; progress is
                            // still reported, so the count covers processed tests, not successes.
                            m_iFailedImportedPKTestCount++;
                            LogImportExceptionsToFile(ex, item);
                        }

                        // Reports the processed count (i+1), not a percentage; ProgressChanged
                        // converts it.
                        this.bgImportLineItems.ReportProgress(i+1);
                    }
                }
                else
                {
                    // Rollback deletes each recorded test by PKTestID, with the same per-item
                    // cancellation check.
                    for (int i = 0; i < list.Count; i++)
                    {
                        PKTest item = list[i];
                        if (!this.bgImportLineItems.CancellationPending)
                        {
                            this.m_oAppObject.PKTestDataAccess.DeletePKTest(item.PKTestID);
                        }                            
                        else
                        {
                            e.Cancel = true;
                            return;
                        }
                        this.bgImportLineItems.ReportProgress(i+1);
                    }
                }
            }
        }

        private void bgImportLineItems_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // Runs on the UI thread after either pass.
            this.tspbImportProgress.Visible = false;
            this.tslblCancelling.Visible = false;
            this.btnCancel.Enabled = true;

            if (e.Cancelled)
            {
                // Only a cancelled add pass prompts: Yes starts the rollback and returns with the
                // form still disabled; No keeps the stored tests. A cancelled rollback shows no
                // prompt.
                if (!m_bRollbackImport && System.Windows.Forms.MessageBox.Show(this,
                    PKTestingResources.Strings.CancelImport,
                    this.Text, 
                    MessageBoxButtons.YesNo)
                    == DialogResult.Yes
                    )
                {
                    RollbackImportedTestCases();
                    return;
                }
            }
            else if (e.Error != null)
            {
                // An exception escaping DoWork is rethrown here on the UI thread.
                throw e.Error;
            }
            else
            {
                // TQ 9609 - if some test cases were added but other failed to be added
                // show appropriate message to let user know what happened
                if (!m_bRollbackImport)
                {
                    // The error form is given the log file name and the failure count.
                    if (m_iFailedImportedPKTestCount > 0)
                    {   
                        using (FormImportQuoteErrors frm = new FormImportQuoteErrors(IMPORT_ERRORS_LOG_FILENAME, m_iFailedImportedPKTestCount, this.Text, this.Icon))
                        {
                            frm.ShowDialog();
                        }
                    }

                    ZALDETIABox.Show(PKTestingResources.Strings.ImportComplete, this.Text);
                    // After success the list and set are cleared, so the same lines can be added
                    // again.
                    this.listViewImportLineItems.Items.Clear();
                    this.m_oLineItemMastersToImport.Clear();
                }
                else
                {
                    // Shown when the rollback pass finished without cancellation.
                    ZALDETIABox.Show(PKTestingResources.Strings.TestCaseImportRolledBack, this.Text);
                }
            }            
            // Re-enables inputs after every path except the one that started a rollback.
            SetFormEnabledForImport(true);
        }

        private void bgImportLineItems_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            if (!this.m_bRollbackImport)
            {
                // Total is the import list's row count. Example: 3 processed, 1 failed, 4 rows
                // gives a bar of 75 and a label of 2 of 4.
                int total = this.listViewImportLineItems.Items.Count;
                if (total > 0)
                {
                    this.tspbImportProgress.Value = (int)(Convert.ToDouble(e.ProgressPercentage) / Convert.ToDouble(total) * 100);
                    this.tslblSuccessfulImportStatus.Text = string.Format(PKTestingResources.Strings.RunningCountOfLineItemsImported, e.ProgressPercentage - this.m_iFailedImportedPKTestCount, total) + " ";
                    if (this.m_iFailedImportedPKTestCount > 0)
                    {
                        this.tslblFailedImportStatus.Visible = true;
                        this.tslblFailedImportStatus.Text =  " " + string.Format(PKTestingResources.Strings.RunningCountOfLineItemsThatFailedImport, this.m_iFailedImportedPKTestCount, total) + " ";
                    }
                }
            }
            else
            {
                tslblFailedImportStatus.Visible = false;
                if (this.m_lImportedPKTests.Count > 0)
                {
                    // Rollback progress uses the recorded count: 2 of 4 deleted gives 50.
                    this.tspbImportProgress.Value = (int)(Convert.ToDouble(e.ProgressPercentage) / Convert.ToDouble(this.m_lImportedPKTests.Count) * 100);
                    this.tslblSuccessfulImportStatus.Text = string.Format(PKTestingResources.Strings.RunningCountOfImportedLineItemsDeleted, e.ProgressPercentage, this.m_lImportedPKTests.Count);
                }
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            // While busy, cancellation is requested once; when idle the button closes the dialog.
            if (this.bgImportLineItems.IsBusy)
            {
                if (!this.bgImportLineItems.CancellationPending)
                {
                    this.bgImportLineItems.CancelAsync();
                    // Stays disabled until RunWorkerCompleted re-enables it.
                    this.btnCancel.Enabled = false;
                    this.tslblCancelling.Visible = true;
                }
            }
            else
            {
                this.Close();
            }
        }

        private void FormImportQuote_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Closing is refused and cancellation requested while the worker runs; once
            // cancellation is pending, a further close attempt is allowed.
            if (this.bgImportLineItems.IsBusy && !this.bgImportLineItems.CancellationPending)
            {
                this.bgImportLineItems.CancelAsync();
                this.btnCancel.Enabled = false;
                this.tslblCancelling.Visible = true;
                e.Cancel = true;
            }
        }


        #endregion

        private void chkSkipPKUpdate_CheckedChanged(object sender, EventArgs e)
        {
            // The BOM option is usable only while PK update is skipped.
            this.chkSkipBOMGeneration.Enabled = this.chkSkipPKUpdate.Checked;
			
			if(!this.chkSkipPKUpdate.Checked)
			{
				// Unchecking skip-PK also clears skip-BOM, so skip-BOM can't stay set while PK
				// update runs.
				this.chkSkipBOMGeneration.Checked = false;
			}
        }

        // Determine if nomenclature updates are allowed for this configurator
        private bool CanRunNomenclatureUpdate(ConfiguratorStruct oCS)
        {
            // True when any available brand defines nomenclature; no brands gives false.
            return CommonFunctions.GetAvailableBrands(this, m_oAppObject, Guid.Empty, oCS).Any(brand => brand.DefinesNomenclature);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Disposes designer components only on an explicit dispose, not from the finalizer.
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormImportQuote));
            this.groupBoxSearch = new System.Windows.Forms.GroupBox();
            this.buttonGetLineItems = new System.Windows.Forms.Button();
            this.textBoxQuoteNumber = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.groupBoxLineItems = new System.Windows.Forms.GroupBox();
            this.panel4 = new System.Windows.Forms.Panel();
            this.listViewLineItems = new System.Windows.Forms.ListView();
            this.columnLineNumber = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderDesc = new System.Windows.Forms.ColumnHeader();
            this.panel3 = new System.Windows.Forms.Panel();
            this.buttonAdd = new System.Windows.Forms.Button();
            this.groupBoxLineItemToImport = new System.Windows.Forms.GroupBox();
            this.panel2 = new System.Windows.Forms.Panel();
            this.listViewImportLineItems = new System.Windows.Forms.ListView();
            this.columnHeaderQuoteNumber = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderLineNumber = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderDescr = new System.Windows.Forms.ColumnHeader();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.tsbtnAddLineItemsToImportFromCSV = new System.Windows.Forms.ToolStripButton();
            this.tsbtnRemoveLineItemToImport = new System.Windows.Forms.ToolStripButton();
            this.panel1 = new System.Windows.Forms.Panel();
            this.cboContext = new System.Windows.Forms.ComboBox();
            this.lblConfiguratorContext = new System.Windows.Forms.Label();
            this.chkSkipBOMGeneration = new System.Windows.Forms.CheckBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.chkSkipPKUpdate = new System.Windows.Forms.CheckBox();
            this.buttonImport = new System.Windows.Forms.Button();
            this.statusStrip1 = new System.Windows.Forms.StatusStrip();
            this.tslblSuccessfulImportStatus = new System.Windows.Forms.ToolStripStatusLabel();
            this.tslblFailedImportStatus = new System.Windows.Forms.ToolStripStatusLabel();
            this.tspbImportProgress = new System.Windows.Forms.ToolStripProgressBar();
            this.tslblCancelling = new System.Windows.Forms.ToolStripStatusLabel();
            this.bgImportLineItems = new System.ComponentModel.BackgroundWorker();
            this.openFileDialogCSV = new System.Windows.Forms.OpenFileDialog();
            this.groupBoxSearch.SuspendLayout();
            this.groupBoxLineItems.SuspendLayout();
            this.panel4.SuspendLayout();
            this.panel3.SuspendLayout();
            this.groupBoxLineItemToImport.SuspendLayout();
            this.panel2.SuspendLayout();
            this.toolStrip1.SuspendLayout();
            this.panel1.SuspendLayout();
            this.statusStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBoxSearch
            // 
            this.groupBoxSearch.Controls.Add(this.buttonGetLineItems);
            this.groupBoxSearch.Controls.Add(this.textBoxQuoteNumber);
            this.groupBoxSearch.Controls.Add(this.label1);
            resources.ApplyResources(this.groupBoxSearch, "groupBoxSearch");
            this.groupBoxSearch.Name = "groupBoxSearch";
            this.groupBoxSearch.TabStop = false;
            // 
            // buttonGetLineItems
            // 
            resources.ApplyResources(this.buttonGetLineItems, "buttonGetLineItems");
            this.buttonGetLineItems.Name = "buttonGetLineItems";
            this.buttonGetLineItems.Click += new System.EventHandler(this.buttonGetLineItems_Click);
            // 
            // textBoxQuoteNumber
            // 
            resources.ApplyResources(this.textBoxQuoteNumber, "textBoxQuoteNumber");
            this.textBoxQuoteNumber.Name = "textBoxQuoteNumber";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // groupBoxLineItems
            // 
            this.groupBoxLineItems.Controls.Add(this.panel4);
            this.groupBoxLineItems.Controls.Add(this.panel3);
            resources.ApplyResources(this.groupBoxLineItems, "groupBoxLineItems");
            this.groupBoxLineItems.Name = "groupBoxLineItems";
            this.groupBoxLineItems.TabStop = false;
            // 
            // panel4
            // 
            this.panel4.Controls.Add(this.listViewLineItems);
            resources.ApplyResources(this.panel4, "panel4");
            this.panel4.Name = "panel4";
            // 
            // listViewLineItems
            // 
            this.listViewLineItems.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnLineNumber,
            this.columnHeaderDesc});
            resources.ApplyResources(this.listViewLineItems, "listViewLineItems");
            this.listViewLineItems.FullRowSelect = true;
            this.listViewLineItems.Name = "listViewLineItems";
            this.listViewLineItems.UseCompatibleStateImageBehavior = false;
            this.listViewLineItems.View = System.Windows.Forms.View.Details;
            // 
            // columnLineNumber
            // 
            resources.ApplyResources(this.columnLineNumber, "columnLineNumber");
            // 
            // columnHeaderDesc
            // 
            resources.ApplyResources(this.columnHeaderDesc, "columnHeaderDesc");
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.buttonAdd);
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Name = "panel3";
            // 
            // buttonAdd
            // 
            resources.ApplyResources(this.buttonAdd, "buttonAdd");
            this.buttonAdd.Name = "buttonAdd";
            this.buttonAdd.UseVisualStyleBackColor = true;
            this.buttonAdd.Click += new System.EventHandler(this.buttonAdd_Click);
            // 
            // groupBoxLineItemToImport
            // 
            this.groupBoxLineItemToImport.Controls.Add(this.panel2);
            this.groupBoxLineItemToImport.Controls.Add(this.panel1);
            resources.ApplyResources(this.groupBoxLineItemToImport, "groupBoxLineItemToImport");
            this.groupBoxLineItemToImport.Name = "groupBoxLineItemToImport";
            this.groupBoxLineItemToImport.TabStop = false;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.listViewImportLineItems);
            this.panel2.Controls.Add(this.toolStrip1);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // listViewImportLineItems
            // 
            this.listViewImportLineItems.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderQuoteNumber,
            this.columnHeaderLineNumber,
            this.columnHeaderDescr});
            resources.ApplyResources(this.listViewImportLineItems, "listViewImportLineItems");
            this.listViewImportLineItems.FullRowSelect = true;
            this.listViewImportLineItems.Name = "listViewImportLineItems";
            this.listViewImportLineItems.UseCompatibleStateImageBehavior = false;
            this.listViewImportLineItems.View = System.Windows.Forms.View.Details;
            // 
            // columnHeaderQuoteNumber
            // 
            resources.ApplyResources(this.columnHeaderQuoteNumber, "columnHeaderQuoteNumber");
            // 
            // columnHeaderLineNumber
            // 
            resources.ApplyResources(this.columnHeaderLineNumber, "columnHeaderLineNumber");
            // 
            // columnHeaderDescr
            // 
            resources.ApplyResources(this.columnHeaderDescr, "columnHeaderDescr");
            // 
            // toolStrip1
            // 
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbtnAddLineItemsToImportFromCSV,
            this.tsbtnRemoveLineItemToImport});
            resources.ApplyResources(this.toolStrip1, "toolStrip1");
            this.toolStrip1.Name = "toolStrip1";
            this.toolStrip1.TabStop = true;
            // 
            // tsbtnAddLineItemsToImportFromCSV
            // 
            this.tsbtnAddLineItemsToImportFromCSV.Image = global::ZALDETIA.PKTesting.Properties.Resources.XPNew;
            resources.ApplyResources(this.tsbtnAddLineItemsToImportFromCSV, "tsbtnAddLineItemsToImportFromCSV");
            this.tsbtnAddLineItemsToImportFromCSV.Name = "tsbtnAddLineItemsToImportFromCSV";
            this.tsbtnAddLineItemsToImportFromCSV.Click += new System.EventHandler(this.tsbtnAddLineItemsToImportFromCSV_Click);
            // 
            // tsbtnRemoveLineItemToImport
            // 
            this.tsbtnRemoveLineItemToImport.Image = global::ZALDETIA.PKTesting.Properties.Resources.XPDelete;
            resources.ApplyResources(this.tsbtnRemoveLineItemToImport, "tsbtnRemoveLineItemToImport");
            this.tsbtnRemoveLineItemToImport.Name = "tsbtnRemoveLineItemToImport";
            this.tsbtnRemoveLineItemToImport.Click += new System.EventHandler(this.buttonRemove_Click);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.cboContext);
            this.panel1.Controls.Add(this.lblConfiguratorContext);
            this.panel1.Controls.Add(this.chkSkipBOMGeneration);
            this.panel1.Controls.Add(this.btnCancel);
            this.panel1.Controls.Add(this.chkSkipPKUpdate);
            this.panel1.Controls.Add(this.buttonImport);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // cboContext
            // 
            this.cboContext.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboContext.FormattingEnabled = true;
            resources.ApplyResources(this.cboContext, "cboContext");
            this.cboContext.Name = "cboContext";
            // 
            // lblConfiguratorContext
            // 
            resources.ApplyResources(this.lblConfiguratorContext, "lblConfiguratorContext");
            this.lblConfiguratorContext.Name = "lblConfiguratorContext";
            // 
            // chkSkipBOMGeneration
            // 
            resources.ApplyResources(this.chkSkipBOMGeneration, "chkSkipBOMGeneration");
            this.chkSkipBOMGeneration.Name = "chkSkipBOMGeneration";
            this.chkSkipBOMGeneration.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // chkSkipPKUpdate
            // 
            resources.ApplyResources(this.chkSkipPKUpdate, "chkSkipPKUpdate");
            this.chkSkipPKUpdate.Checked = true;
            this.chkSkipPKUpdate.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkSkipPKUpdate.Name = "chkSkipPKUpdate";
            this.chkSkipPKUpdate.UseVisualStyleBackColor = true;
            this.chkSkipPKUpdate.CheckedChanged += new System.EventHandler(this.chkSkipPKUpdate_CheckedChanged);
            // 
            // buttonImport
            // 
            resources.ApplyResources(this.buttonImport, "buttonImport");
            this.buttonImport.Name = "buttonImport";
            this.buttonImport.UseVisualStyleBackColor = true;
            this.buttonImport.Click += new System.EventHandler(this.buttonImport_Click);
            // 
            // statusStrip1
            // 
            this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tslblSuccessfulImportStatus,
            this.tslblFailedImportStatus,
            this.tspbImportProgress,
            this.tslblCancelling});
            resources.ApplyResources(this.statusStrip1, "statusStrip1");
            this.statusStrip1.Name = "statusStrip1";
            // 
            // tslblSuccessfulImportStatus
            // 
            this.tslblSuccessfulImportStatus.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.tslblSuccessfulImportStatus.BorderStyle = System.Windows.Forms.Border3DStyle.Etched;
            this.tslblSuccessfulImportStatus.Name = "tslblSuccessfulImportStatus";
            resources.ApplyResources(this.tslblSuccessfulImportStatus, "tslblSuccessfulImportStatus");
            // 
            // tslblFailedImportStatus
            // 
            this.tslblFailedImportStatus.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right;
            this.tslblFailedImportStatus.BorderStyle = System.Windows.Forms.Border3DStyle.Etched;
            this.tslblFailedImportStatus.Name = "tslblFailedImportStatus";
            resources.ApplyResources(this.tslblFailedImportStatus, "tslblFailedImportStatus");
            // 
            // tspbImportProgress
            // 
            this.tspbImportProgress.Name = "tspbImportProgress";
            resources.ApplyResources(this.tspbImportProgress, "tspbImportProgress");
            this.tspbImportProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous;
            // 
            // tslblCancelling
            // 
            this.tslblCancelling.BorderStyle = System.Windows.Forms.Border3DStyle.Etched;
            this.tslblCancelling.Name = "tslblCancelling";
            resources.ApplyResources(this.tslblCancelling, "tslblCancelling");
            // 
            // bgImportLineItems
            // 
            this.bgImportLineItems.WorkerReportsProgress = true;
            this.bgImportLineItems.WorkerSupportsCancellation = true;
            this.bgImportLineItems.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bgImportLineItems_DoWork);
            this.bgImportLineItems.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.bgImportLineItems_ProgressChanged);
            this.bgImportLineItems.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.bgImportLineItems_RunWorkerCompleted);
            // 
            // openFileDialogCSV
            // 
            resources.ApplyResources(this.openFileDialogCSV, "openFileDialogCSV");
            this.openFileDialogCSV.Multiselect = true;
            // 
            // FormImportQuote
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.groupBoxLineItemToImport);
            this.Controls.Add(this.statusStrip1);
            this.Controls.Add(this.groupBoxLineItems);
            this.Controls.Add(this.groupBoxSearch);
            this.MinimizeBox = false;
            this.Name = "FormImportQuote";
            this.ShowInTaskbar = false;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormImportQuote_FormClosing);
            this.groupBoxSearch.ResumeLayout(false);
            this.groupBoxSearch.PerformLayout();
            this.groupBoxLineItems.ResumeLayout(false);
            this.panel4.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.groupBoxLineItemToImport.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
