using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.HelperClasses;
using ZALDETIA.StockUnitConfigurator.Resources;
using ZALDETIA.StockUnitDataAccess;
using System;
using System.Collections.Generic;
using System.Data.OleDb;
using System.Threading;
using System.Windows.Forms;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.StockUnitConfigurator {
    public partial class frmSelectMatchingStockUnit : Form {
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
        /// The stock unit data access layer
        /// </summary>
        private IStockUnitDataAccess m_oSKUDA;
        /// <summary>
        /// The stock unit search options
        /// </summary>
        private StockUnitDescriptionSearchOptions m_oSearchOptions;
        /// <summary>
        /// The selected StockUnit
        /// </summary>
        private StockUnitDescription m_oSUD;
        private AProgrammingPoints m_oProgrammingPoints;
        private clsApplicationObject m_oAppObject;
        private clsQuotation m_oQuote;

        // Used when resizing the description column to keep
        // from having infinite resize loops
        private bool m_bResizing;
        private int m_iDescriptionOriginalWidth;

        /// <summary>
        /// Initializes a new instance of the frmSelectMatchingStockunit class.
        /// 
        /// This form allows the user to select a matching stock unit from search results.
        /// </summary>
        /// <param name="appObject">The application object.</param>
        /// <param name="quote">A quote.</param>
        /// <param name="dataAccess">The stock unit data access layer.</param>
        /// <param name="searchOptions">The search options for the stock unit search.</param>
        /// <param name="programmingPoints">The programming points.</param>
        public frmSelectMatchingStockUnit(clsApplicationObject appObject, clsQuotation quote, IStockUnitDataAccess dataAccess, StockUnitDescriptionSearchOptions searchOptions,
            AProgrammingPoints programmingPoints) {
            InitializeComponent();

            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            this.m_oSKUDA = dataAccess;
            this.m_oSearchOptions = searchOptions;
            this.m_oProgrammingPoints = programmingPoints;
            this.m_oAppObject = appObject;
            this.m_oQuote = quote;
            
            this.Text = String.Format(this.Text, appObject.AppConfig.SystemNameStockUnit.ToTitleCase());
            this.clmStockUnitNumber.Text = String.Format(this.clmStockUnitNumber.Text, appObject.AppConfig.SystemNameStockUnit.ToTitleCase());

            // Designer width of the description column, kept as the narrowest width the resize
            // handler will set.
            m_iDescriptionOriginalWidth = clmDescription.Width;

            // Search for matching SKUs
            ASITBox.Show(new Thread(new ThreadStart(SearchForStockUnits)), Strings.Searching, this.Text);
        }

        /// <summary>
        /// Searches for stock units.
        /// </summary>
        private void SearchForStockUnits() {
            try {
                this.Cursor = Cursors.WaitCursor;
                
                //Raise programming point before performing SKU search
                m_oProgrammingPoints.BeforeStockUnitSearch(m_oSearchOptions, m_oQuote, m_oAppObject);
                
                // The search options may have been changed by the programming point. PageNumber
                // and TotalPages are read from them after this call.
                List<StockUnitDescription> oStockUnitDescriptions = m_oSKUDA.GetStockUnitDescriptions(m_oSearchOptions);

                lvStockUnits.Items.Clear();

                foreach (StockUnitDescription sud in oStockUnitDescriptions) {
                    // Add the stock unit to the list
                    ListViewItem item = new ListViewItem(new string[] { 
                        sud.SKUNumber,
                        sud.BrandName,
                        sud.OverrideDescription
                    });
                    // The description is kept on the row so that Accept and double-click return it
                    // directly.
                    item.Tag = sud;
                    lvStockUnits.Items.Add(item);
                }

                // Example: page 2 of 5 shows "2 of 5".
                lblCurrentPage.Text = String.Format("{0} of {1}", this.m_oSearchOptions.PageNumber, this.m_oSearchOptions.TotalPages);

                // Cleared on every search, including page changes, so an earlier automatic pick
                // does not carry over. A single row is picked automatically only when there is one
                // page in total.
                m_oSUD = null;
                lvStockUnits.Focus();

                // Be sure to select an item
                if (lvStockUnits.Items.Count != 0 && lvStockUnits.SelectedItems.Count == 0)
                    lvStockUnits.Items[0].Selected = true;

                // If only one record is returned then go ahead and return it
                if (oStockUnitDescriptions.Count == 1 && this.m_oSearchOptions.TotalPages == 1)
                    m_oSUD = oStockUnitDescriptions[0];

                // Set the page buttons visibility
                this.btnFirstPage.Enabled = this.btnPreviousPage.Enabled = (this.m_oSearchOptions.TotalPages > 1 && this.m_oSearchOptions.PageNumber > 1);
                // Example: on page 1 of 1 all four buttons are disabled. On page 3 of 5 all are
                // enabled. On page 5 of 5 only First and Previous are enabled.
                this.btnLastPage.Enabled = this.btnNextPage.Enabled = (this.m_oSearchOptions.TotalPages > 1 && this.m_oSearchOptions.PageNumber < this.m_oSearchOptions.TotalPages);
            }
            catch (OleDbException ex) {
                // Watch for too many full-text search words
                if (m_oSearchOptions.FullTextSearch && ex.ErrorCode == -2147467259) {
                    ErrorMessage = Strings.TooManySearchWordsForFullTextSearch;
                }
                else {
                    ErrorMessage = String.Format(Strings.AnErrorOccurredWhileSearching, ex.Message);
                }

                // Abort signals failure to the caller, which can read ErrorMessage for the text.
                DialogResult = DialogResult.Abort;
            }
            catch (Exception ex) {
                ErrorMessage = String.Format(Strings.AnErrorOccurredWhileSearching, ex.Message);
                DialogResult = DialogResult.Abort;
            }
            finally {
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
        public StockUnitDescription SelectedStockUnitDescription {
            get { return m_oSUD; }
        }

        /// <summary>
        /// Handles the btnCancel.Click event.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void btnCancel_Click(object sender, EventArgs e) {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        /// <summary>
        /// Handles the btnAccept.Click event.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void btnAccept_Click(object sender, EventArgs e) {
            if (lvStockUnits.SelectedItems.Count > 0) {
                // Return selected stock unit
                m_oSUD = lvStockUnits.SelectedItems[0].Tag as StockUnitDescription;
                DialogResult = DialogResult.OK;
                Close();
            }
        }

        /// <summary>
        /// Handles the lvStockUnits_DoubleClick event.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void lvStockUnits_DoubleClick(object sender, EventArgs e) {
            if (lvStockUnits.SelectedItems.Count > 0) {
                // Return selected stock unit
                m_oSUD = lvStockUnits.SelectedItems[0].Tag as StockUnitDescription;
                DialogResult = DialogResult.OK;
                Close();
            }
        }

        /// <summary>
        /// Handles the btnFirstPage.Click event.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void btnFirstPage_Click(object sender, EventArgs e) {
            // Paging re-runs the search directly on the calling thread, unlike the first search,
            // which goes through ASITBox. The check skips a search when already on page 1.
            if (this.m_oSearchOptions.PageNumber != 1) {
                this.m_oSearchOptions.PageNumber = 1;
                SearchForStockUnits();
            }
        }

        /// <summary>
        /// Handles the btnPreviousPage.Click event.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void btnPreviousPage_Click(object sender, EventArgs e) {
            // Page numbers start at 1, so Previous never goes below the first page.
            if (m_oSearchOptions.PageNumber > 1) {
                this.m_oSearchOptions.PageNumber--;
                SearchForStockUnits();
            }
        }

        /// <summary>
        /// Handles the btnNextPage.Click event.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void btnNextPage_Click(object sender, EventArgs e) {
            // Next stops at TotalPages.
            if (m_oSearchOptions.PageNumber < m_oSearchOptions.TotalPages) {
                this.m_oSearchOptions.PageNumber++;
                SearchForStockUnits();
            }
        }

        /// <summary>
        /// Handles the btnLastPage.Click event.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void btnLastPage_Click(object sender, EventArgs e) {
            if (this.m_oSearchOptions.PageNumber != this.m_oSearchOptions.TotalPages) {
                // Jumps straight to the last page reported by the previous search.
                this.m_oSearchOptions.PageNumber = this.m_oSearchOptions.TotalPages;
                SearchForStockUnits();
            }
        }

        /// <summary>
        /// Handles the Load event of the frmSelectMatchingStockUnit control.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void frmSelectMatchingStockUnit_Load(object sender, EventArgs e) {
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
        private void lvStockUnits_Resize(object sender, EventArgs e) {
            if (!m_bResizing) {
                m_bResizing = true;
                // Example: a client width of 600 less a number column of 120 and a brand column of
                // 100 leaves 380 for the description.
                int width = lvStockUnits.ClientRectangle.Width - clmStockUnitNumber.Width - clmBrand.Width;

                // Widths below the original are ignored, so the description column never shrinks
                // below its designer width.
                if (width >= m_iDescriptionOriginalWidth)
                    clmDescription.Width = width;

                m_bResizing = false;
            }
        }
    }
}
