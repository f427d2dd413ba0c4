using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;
using ZALDETIA.IDataAccess;
using ZALDETIA.StockUnitConfigurator.Resources;
using ZALDETIA.StockUnitDataAccess;
using System;
using System.Data.OleDb;
using System.Threading;
using System.Windows.Forms;

namespace ZALDETIA.StockUnitConfigurator
{
    public partial class frmProductBuilderSelectMatchingSKU : Form
    {
        /// <summary>
        /// The help provider
        /// </summary>
        private HelpProvider hpHelpProvider;
        /// <summary>
        /// This is the name of the HTML help file used by the application
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        /// <summary>
        /// The page in the help file that pertains to this form
        /// </summary>
        private const string HELP_FILE_TOPIC = "CenterPoint/SKU_Configurator/Stock_Unit_Management1.htm";

        /// <summary>
        /// The stock unit search options
        /// </summary>
        private StockUnitDescriptionSearchOptions m_oSearchOptions;
        /// <summary>
        /// Holds the line built from the chosen record, or null when nothing has been chosen or the
        /// full line could not be loaded.
        /// </summary>
        private clsLineItemMaster m_oLIM;
        private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;
        private clsApplicationObject m_oAppObject;
        private clsQuotation m_oQuote;

        // Used when resizing the description column to keep
        // from having infinite resize loops
        private bool m_bResizing;
        /// <summary>
        /// Designer width of the description column, kept as the narrowest width the resize handler
        /// will set.
        /// </summary>
        private int m_iDescriptionOriginalWidth;

        /// <summary>
        /// Initializes a new instance of the frmProductBuilderSelectMatchingSKU class.
        /// 
        /// This form allows the user to select a matching stock unit from search results in
        /// the product builder.
        /// </summary>
        /// <param name="appObject">The application object.</param>
        /// <param name="quote">A quote.</param>
        /// <param name="searchOptions">The search options for the stock unit search.</param>
        /// <param name="programmingPoints">The programming points.</param>
        public frmProductBuilderSelectMatchingSKU(clsApplicationObject appObject, clsQuotation quote, StockUnitDescriptionSearchOptions searchOptions, WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints)
        {
            InitializeComponent();

            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            this.m_oSearchOptions = searchOptions;
            this.m_oProgrammingPoints = programmingPoints;
            this.m_oAppObject = appObject;
            this.m_oQuote = quote;

            // The form caption and the first column header are format strings whose placeholder
            // takes the configured stock unit name in title case.
            this.Text = String.Format(this.Text, appObject.AppConfig.SystemNameStockUnit.ToTitleCase());
            this.clmStockUnitNumber.Text = String.Format(this.clmStockUnitNumber.Text, appObject.AppConfig.SystemNameStockUnit.ToTitleCase());

            // Taken after InitializeComponent, so it reflects the designer width before any
            // resize.
            m_iDescriptionOriginalWidth = clmDescription.Width;

            // Search for matching SKUs
            ASITBox.Show(new Thread(new ThreadStart(SearchForStockUnits)), Strings.Searching, this.Text);
        }

        /// <summary>
        /// Searches for stock units.
        /// </summary>
        private void SearchForStockUnits()
        {
            try
            {
                this.Cursor = Cursors.WaitCursor;

                // Determine the filter options to search with
                WeltaRia.ProgrammingPoints.GetConfigurableFilterValuesForProductBuilderParameters oParams = new WeltaRia.ProgrammingPoints.GetConfigurableFilterValuesForProductBuilderParameters(m_oAppObject, m_oQuote);
                // Fills the four filter options in oParams, which are then passed to the search
                // below.
                QuoteHelper.GetConfigurableFilterValuesForProductBuilder(oParams, m_oProgrammingPoints);

                // Search the data source for stock units matching the given filters
                ProductBuilderRecordList records;
                // Manufacturer users search through the SQL remote access, which returns the list.
                // Other users search through the call that hands the list back as an out
                // parameter.
                if (m_oAppObject.User.Manufacturer)
                    records = m_oAppObject.RemoteDataAccessSQL.FindProductBuilderSKURecords(this.m_oQuote.ClientID, this.m_oQuote.TwoStepCompanyID, m_oSearchOptions.SKUNumber, oParams.FilterOption1, oParams.FilterOption2, oParams.FilterOption3, oParams.FilterOption4, m_oSearchOptions.LineDescription);
                else
                    m_oAppObject.RemoteDataAccess.FindProductBuilderSKURecords(this.m_oQuote.ClientID, this.m_oQuote.TwoStepCompanyID, m_oSearchOptions.SKUNumber, oParams.FilterOption1, oParams.FilterOption2, oParams.FilterOption3, oParams.FilterOption4, m_oSearchOptions.LineDescription, out records);

                lvStockUnits.Items.Clear();

                foreach (ProductBuilderRecord record in records)
                {
                    // Add the stock unit to the list
                    ListViewItem item = new ListViewItem(new String[] {
                        record.SKUIdentifier, record.Description
                    });
                    // The record is kept on the row so that Accept and double-click can build the
                    // line from it later.
                    item.Tag = record;
                    lvStockUnits.Items.Add(item);
                }

                // Cleared before results are checked, so only a single match can fill it without
                // the user choosing.
                m_oLIM = null;
                lvStockUnits.Focus();

                // Be sure to select an item
                if (lvStockUnits.Items.Count != 0 && lvStockUnits.SelectedItems.Count == 0)
                {
                    this.m_oSearchOptions.TotalPages = 1;
                    // Preselecting the first row lets Enter, through AcceptButton, choose it
                    // straight away.
                    lvStockUnits.Items[0].Selected = true;
                }

                // If only one record is returned then go ahead and return it
                if (records.Count == 1)
                    this.m_oLIM = this.BuildLineItemMasterFromProductBuilderData(records[0]);
            }
            catch (OleDbException ex)
            {
                // Watch for too many full-text search words
                if (m_oSearchOptions.FullTextSearch && ex.ErrorCode == -2147467259)
                    ErrorMessage = Strings.TooManySearchWordsForFullTextSearch;
                else
                    ErrorMessage = String.Format(Strings.AnErrorOccurredWhileSearching, ex.Message);

                // Abort signals failure to the caller, which can read ErrorMessage for the text.
                DialogResult = DialogResult.Abort;
            }
            catch (Exception ex)
            {
                ErrorMessage = String.Format(Strings.AnErrorOccurredWhileSearching, ex.Message);
                DialogResult = DialogResult.Abort;
            }
            finally
            {
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Gets the error message.
        /// </summary>
        public string ErrorMessage { get; private set; }

        /// <summary>
        /// Gets the selected stock unit description
        /// </summary>
        public clsLineItemMaster SelectedStockUnitDescription
        {
            // Null until a single match is found or a row is accepted. It can also be null after
            // OK when the full line could not be loaded.
            get { return m_oLIM; }
        }

        /// <summary>
        /// Handles the btnCancel.Click event.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        /// <summary>
        /// Handles the btnAccept.Click event.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void btnAccept_Click(object sender, EventArgs e)
        {
            if (lvStockUnits.SelectedItems.Count > 0)
            {
                // Return selected stock unit
                ProductBuilderRecord record = lvStockUnits.SelectedItems[0].Tag as ProductBuilderRecord;
                // Built only on accept, so the full line is loaded just for the row actually
                // chosen.
                this.m_oLIM = this.BuildLineItemMasterFromProductBuilderData(record);
                DialogResult = DialogResult.OK;
                Close();
            }
        }

        /// <summary>
        /// Handles the lvStockUnits_DoubleClick event.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void lvStockUnits_DoubleClick(object sender, EventArgs e)
        {
            if (lvStockUnits.SelectedItems.Count > 0)
            {
                // Return selected stock unit
                ProductBuilderRecord record = lvStockUnits.SelectedItems[0].Tag as ProductBuilderRecord;
                this.m_oLIM = this.BuildLineItemMasterFromProductBuilderData(record);
                DialogResult = DialogResult.OK;
                Close();
            }
        }

        /// <summary>
        /// Handles the Load event of the frmSelectMatchingStockUnit control.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void frmSelectMatchingStockUnit_Load(object sender, EventArgs e)
        {
            lvStockUnits.Focus();

            // Be sure to select an item
            if (lvStockUnits.Items.Count != 0 && lvStockUnits.SelectedItems.Count == 0)
                lvStockUnits.Items[0].Selected = true;
        }

        /// <summary>
        /// Handles the Resize event of the lvStockUnits control.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void lvStockUnits_Resize(object sender, EventArgs e)
        {
            if (!m_bResizing)
            {
                // Set before the column width changes, so any nested Resize raised by that change
                // returns at once.
                m_bResizing = true;
                // Example: a client width of 500 with a number column of 120 leaves 380 for the
                // description.
                int width = lvStockUnits.ClientRectangle.Width - clmStockUnitNumber.Width;

                // Widths below the original are ignored, so the description column never shrinks
                // below its designer width.
                if (width >= m_iDescriptionOriginalWidth)
                    clmDescription.Width = width;

                m_bResizing = false;
            }
        }

        #region Helper Functions
        /// <summary>
        /// This function creates the new line item master that the Product Builder has
        /// returned.  We need to load all of the products and options contained in the 
        /// LineItemMaster.
        /// </summary>
        /// <param name="record">Product Builder record.</param>
        /// <returns>Line Item Master</returns>
        private clsLineItemMaster BuildLineItemMasterFromProductBuilderData(ProductBuilderRecord record)
        {
            // Stays null unless the full line item master is found, and the caller then receives
            // null.
            clsLineItemMaster lim = null;
            clsLineItemMaster troveLineItemMaster = null;

            // SQL Remote
            LineLoadingOptions options = new LineLoadingOptions();
            // Only the manufacturer branch uses these options.
            options.LoadUnitConfigurations = true;
            if (m_oAppObject.User.Manufacturer)
                troveLineItemMaster = m_oAppObject.RemoteDataAccessSQL.LoadLineItemMaster(record.LineItemMasterID, options);
            else
            {
                // Placeholders required by the server call. Only sVersionNumber is passed by ref.
                string sVersionNumber = String.Empty;
                string sMessage = String.Empty;
                string sNewVersionNumber = String.Empty;

                clsQuotation troveQuote = new clsQuotation();
                AttachmentHashCodeList ahclOriginalHashCodes = new AttachmentHashCodeList();
                // Asks for just the one line item master named by the record.
                m_oAppObject.RemoteDataAccess.GetQuoteFromServerUpdatesOnly(
                    record.QuoteID, ref troveQuote, ref sVersionNumber, false, new Guid[] { record.LineItemMasterID },
                    sMessage, sNewVersionNumber, ahclOriginalHashCodes);

                // Exactly one master must come back. Zero or several leave troveLineItemMaster
                // null.
                if (troveQuote != null && troveQuote.LineItemMasters.Count == 1)
                    troveLineItemMaster = troveQuote.LineItemMasters[0];
            }

            // If a full line item master was found
            if (troveLineItemMaster != null)
            {
                // Make a clone
                lim = troveLineItemMaster.SmartClone(0, true, true, false);
                // The reset runs before the SKU identifier is copied back, so the copy keeps the
                // source identifier whatever the reset clears.
                lim.ResetFieldsForCopy(true, false, false, true, true, false);

                // Be sure the sku identifier is set
                lim.SKUIdentifier = troveLineItemMaster.SKUIdentifier;

                // If there is one line item and its a line item
                if (lim.LineItems.Count == 1 && lim.LineItems[0] is clsLineItem && record.CustomerPrice != null)
                {
                    // The record's price is applied only to a master with exactly one entry that
                    // is a clsLineItem. Other masters keep their cloned prices.
                    clsLineItem li = (clsLineItem)lim.LineItems[0];
                    li.CustomerPrice = record.CustomerPrice.Value;
                    // Flagged alongside the price, so the value taken from the record is marked as
                    // overridden.
                    li.OverrideCustomerPrice = true;
                }
            }

            return lim;
        }
        #endregion
    }
}
