/*
 * Collects warranty details for a quote in a modal Windows Forms dialog: the original order
 * number, the vintage month and year, a reorder flag and the original order's line items. The
 * constructor loads any warranty data already on the quote into the text boxes and into a
 * DataTable bound to the grid. A search by order number asks remote data access for the matching
 * quote and its lines, and SetVintageData then fills the vintage fields from a line's ship dates
 * or from the order date. The Validating handlers and UpdateVintageDates write month and year into
 * m_oWarrantyInfo as they run. The FormClosing handler acts only after Accept was clicked: it
 * checks required fields, the vintage date and the warranty time frame, then copies the selected
 * grid rows into m_oWarrantyInfo.LineItems, which callers read through WarrantyInfoData.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Globalization;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.User;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.GeneralUI;


namespace ZALDETIA.QuoteManagement
{
    /// <summary>
    /// Dialog whose result is read from WarrantyInfoData after it closes; the Accept and Cancel
    /// buttons close it with OK and Cancel, and the FormClosing handler can cancel that close.
    /// </summary>
    public class WarrantyInfo : Form
    {
        /// <summary>
        /// Created in the constructor rather than by the designer, so F1 and the title-bar help
        /// button open HELP_FILE_TOPIC inside HELP_FILE_NAME.
        /// </summary>
        private HelpProvider hpHelpProvider;

        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Warranty_Information_Form.htm";
        
        #region Private Variable Declarations ***********************************
        /// <summary>
        /// The quote being edited; its WarrantyInfo supplies the initial values, and its PONumber
        /// and ClientID are used when validating and searching the original order.
        /// </summary>
        ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;
        ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_oAppConfig;
        /// <summary>
        /// Working warranty object that the form fills in and WarrantyInfoData returns.
        /// </summary>
        QuoteWarrantyInfo m_oWarrantyInfo;
        /// <summary>
        /// Order date of the original order from the network lookup, or DateTime.MinValue when
        /// unknown; SetVintageData uses it only after both ship dates of a row fail.
        /// </summary>
        DateTime m_dtPOOrderDate = DateTime.MinValue;
        /// <summary>
        /// Rows shown in the grid, from the saved quote or from a search; the hidden columns hold
        /// series, category and ship dates that only search results fill in.
        /// </summary>
        DataTable m_oDataSource;
        clsApplicationObject m_oAppObject;
        /// <summary>
        /// When true the original order number, search, grid and clear button stay locked, and the
        /// order number and line items are no longer required.
        /// </summary>
        bool m_DisableOriginalOrderFields;
        /// <summary>
        /// These names are the DataTable column names; the designer grid columns bind to the line
        /// number, item number and description ones through DataPropertyName.
        /// </summary>
        const string COL_LINE_ID = "ID";
        const string COL_LINE_NUM = "LineNumberMajor";
        const string COL_ITEM_NUM = "LineNumberMinor";
        const string COL_ITEM_DESCRIPTION = "Description";
        const string COL_ITEM_SERIES = "Series";
        const string COL_ITEM_CATEGORY1 = "Category1";
        const string COL_ITEM_ACTUAL_SHIP_DATE = "ActualShipDate";
        const string COL_ITEM_EST_SHIP_DATE = "EstimatedShipDate";
        /// <summary>
        /// Set only by the Accept click so that FormClosing validates and saves for Accept alone;
        /// it is reset on every failed validation so a later Cancel or X close is not checked
        /// again.
        /// </summary>
        bool m_bAccepting;
        #endregion

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="AppIcon"></param>
        /// <param name="Quote"></param>
        /// <param name="AppObject"></param>
        /// <param name="DisableOriginalOrderFields"></param>
        public WarrantyInfo(Icon AppIcon, clsQuotation Quote, clsApplicationObject AppObject, bool DisableOriginalOrderFields)
        {
            //Icon
            this.Icon = AppIcon;

            //Store a pointer to the quote object
            this.m_oQuote = Quote;
            // Kept for its configuration, user type, network state and the two remote data access
            // paths used by the search.
            this.m_oAppObject = AppObject;

            //Store a pointer to the application configuration object
            this.m_oAppConfig = AppObject.AppConfig;

            //Get the Warranty Information
            this.m_oWarrantyInfo = new ZALDETIA.CommonLibrary.Quotation.QuoteWarrantyInfo();
            // From here on, m_oWarrantyInfo is the quote's own WarrantyInfo object when the quote
            // has one. The Validating handlers and UpdateVintageDates then change the quote's data
            // as soon as they run, before Accept.
            if (this.m_oQuote.WarrantyInfo != null)
            {
                // Without saved warranty data the fresh empty object from the line above is used
                // instead.
                this.m_oWarrantyInfo = this.m_oQuote.WarrantyInfo;
            }

            // Set the datasource for the grid to be a datatable
            m_oDataSource = new DataTable();

            // Add columns
            m_oDataSource.Columns.Add(new DataColumn(COL_LINE_NUM));
            // The order in which columns are added matters: LoadWarrantyInfo adds rows as object
            // arrays whose first four values fill these columns by position.
            m_oDataSource.Columns.Add(new DataColumn(COL_ITEM_NUM));
            m_oDataSource.Columns.Add(new DataColumn(COL_ITEM_DESCRIPTION));
            m_oDataSource.Columns.Add(new DataColumn(COL_LINE_ID));
            m_oDataSource.Columns.Add(new DataColumn(COL_ITEM_SERIES));
            m_oDataSource.Columns.Add(new DataColumn(COL_ITEM_CATEGORY1));
            m_oDataSource.Columns.Add(new DataColumn(COL_ITEM_ACTUAL_SHIP_DATE));
            m_oDataSource.Columns.Add(new DataColumn(COL_ITEM_EST_SHIP_DATE));

            //Required for WinForms Designer support
            InitializeComponent();

            // The help provider is set up after InitializeComponent because it is tied to the form
            // itself.
            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
            
            // Set the data source for the grid
            dgvLineItems.DataSource = m_oDataSource;
            // Don't show columns with content only needed for PO Lookup
            dgvLineItems.Columns[COL_LINE_ID].Visible = false;
            // Binding the DataTable makes the grid create extra columns, named after the
            // DataColumns, for fields no designer column binds; that is why they can be looked up
            // here by those names.
            dgvLineItems.Columns[COL_ITEM_SERIES].Visible = false;
            dgvLineItems.Columns[COL_ITEM_CATEGORY1].Visible = false;
            dgvLineItems.Columns[COL_ITEM_ACTUAL_SHIP_DATE].Visible = false;
            dgvLineItems.Columns[COL_ITEM_EST_SHIP_DATE].Visible = false;

            // Load the warranty information
            LoadWarrantyInfo();

            // LoadWarrantyInfo above does not read this flag, so setting it afterwards does not
            // change what is loaded.
            m_DisableOriginalOrderFields = DisableOriginalOrderFields;
            if (m_DisableOriginalOrderFields)
            {
                // Disable the original order number
                txtPrevOrderNo.ReadOnly = true;
                // Disable the Search Orders button
                btnSearchQuotes.Enabled = false;
                // Disable the grid.  The settings were already loaded from the Orignal Order
                dgvLineItems.ReadOnly = true;
                // Disable the Clear Grid button, we don't need it for this screen
                btnClearGrid.Enabled = false;
            }

            // The extra instructions text box is shown only when configuration supplies a
            // non-empty text; a null or empty value hides it.
            if (m_oAppConfig.ExtraWarrantyReorderInstructions != null
                && m_oAppConfig.ExtraWarrantyReorderInstructions.Length > 0)
            {
                txtReorderInstructions.Text = m_oAppConfig.ExtraWarrantyReorderInstructions;
            }
            else
            {
                txtReorderInstructions.Visible = false;
            }

            // When reorder is tracked on line items instead, the checkbox is hidden and
            // LoadWarrantyInfo and FormClosing leave ReOrder untouched.
            chkReorder.Visible = !m_oAppConfig.UseLineItemMasterReorderFlag;

            // The same resource text is used as tooltip for the order number label and the order
            // items label.
            string sHelp = QuoteManagementResources.Strings.PreviousOrderToolTipText;
            //Tooltips
            ToolTip ttOriginalOrderNumber = new ToolTip();
            ttOriginalOrderNumber.SetToolTip(this.lblPrevOrderNo, sHelp);
            ttOriginalOrderNumber.SetToolTip(this.lblPrevOrderItems, sHelp);
        }
        #region Properties
        /// <summary>
        /// Returns the working object; after the user accepts an expired warranty, FormClosing has
        /// replaced it with a new empty QuoteWarrantyInfo.
        /// </summary>
        public QuoteWarrantyInfo WarrantyInfoData
        {
            get
            {
                return this.m_oWarrantyInfo;
            }
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Copies saved warranty data from the quote into the controls and grid; when the quote has
        /// none, every field stays blank and the grid empty.
        /// </summary>
        private void LoadWarrantyInfo()
        {
            //If warranty information was saved with this quote, then load it
            if (this.m_oQuote.WarrantyInfo != null)
            {
                // Load the Original Order Number
                this.txtPrevOrderNo.Text = this.m_oQuote.WarrantyInfo.OriginalOrderID;

                // Vintage Month
                int nVintageMonth = this.m_oQuote.WarrantyInfo.VintageMonth;
                // Converts the stored month number to its English name, the form
                // txtVintageMonth_Validating accepts; 0 or any value outside 1 to 12 leaves the
                // box blank.
                switch (nVintageMonth)
                {
                    case 1:
                        this.txtVintageMonth.Text = "January";
                        break;
                    case 2:
                        this.txtVintageMonth.Text = "February";
                        break;
                    case 3:
                        this.txtVintageMonth.Text = "March";
                        break;
                    case 4:
                        this.txtVintageMonth.Text = "April";
                        break;
                    case 5:
                        this.txtVintageMonth.Text = "May";
                        break;
                    case 6:
                        this.txtVintageMonth.Text = "June";
                        break;
                    case 7:
                        this.txtVintageMonth.Text = "July";
                        break;
                    case 8:
                        this.txtVintageMonth.Text = "August";
                        break;
                    case 9:
                        this.txtVintageMonth.Text = "September";
                        break;
                    case 10:
                        this.txtVintageMonth.Text = "October";
                        break;
                    case 11:
                        this.txtVintageMonth.Text = "November";
                        break;
                    case 12:
                        this.txtVintageMonth.Text = "December";
                        break;
                    default:
                        //Intentionally left blank
                        break;
                }

                //Vintage Year
                if (this.m_oQuote.WarrantyInfo.VintageYear > 1925)
                {
                    // Uses the same lower bound as txtVintageYear_Validating, so a stored year of
                    // 1925 or earlier, such as the default 0, leaves the box blank.
                    this.txtVintageYear.Text = (this.m_oQuote.WarrantyInfo.VintageYear).ToString();
                }

                if (!m_oAppConfig.UseLineItemMasterReorderFlag)
                {
                    // Reorder
                    this.chkReorder.Checked = this.m_oQuote.WarrantyInfo.ReOrder;
                }

                // Load the line items
                foreach (QuoteWarrantyLineItem item in this.m_oQuote.WarrantyInfo.LineItems)
                {
                    // Only the first four columns are filled, so series, category and ship dates
                    // stay empty for saved lines; FormClosing then reads an empty series and skips
                    // the one-series check for them.
                    m_oDataSource.Rows.Add(new object[] {
                                                            item.LineNumber
                                                            , item.ItemNumber
                                                            , item.Description
                                                            , item.ID});
                }
            }
        }

        /// <summary>
        /// Accepts a full English month name in any letter case or a number; for example "March" or
        /// "3" both store 3 straight into m_oWarrantyInfo.
        /// </summary>
        private void txtVintageMonth_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Blank is let through here because ValidateRequiredFields rejects a blank month when
            // Accept is pressed.
            if (txtVintageMonth.Text == string.Empty)
            {
                // Don't worry, the form can't close with this field blank
                return;
            }

            int nMonth = -1;
            switch (txtVintageMonth.Text.ToLower())
            {
                case "january":
                    nMonth = 1;
                    break;
                case "february":
                    nMonth = 2;
                    break;
                case "march":
                    nMonth = 3;
                    break;
                case "april":
                    nMonth = 4;
                    break;
                case "may":
                    nMonth = 5;
                    break;
                case "june":
                    nMonth = 6;
                    break;
                case "july":
                    nMonth = 7;
                    break;
                case "august":
                    nMonth = 8;
                    break;
                case "september":
                    nMonth = 9;
                    break;
                case "october":
                    nMonth = 10;
                    break;
                case "november":
                    nMonth = 11;
                    break;
                case "december":
                    nMonth = 12;
                    break;
                default:
                    try
                    {
                        // Any text that is neither a month name nor an integer makes int.Parse
                        // throw, leaving nMonth at -1 so the range check below fails.
                        nMonth = int.Parse(txtVintageMonth.Text);
                    }
                    catch
                    {
                        //Intentionally left blank
                    }
                    break;
            }

            // For example "13" parses to 13 and "0" to 0; both fall outside 1 to 12, so the error
            // is shown and focus stays in the box.
            if (nMonth > 0 && nMonth <= 12)
            {
                m_oWarrantyInfo.VintageMonth = nMonth;
                return;
            }

            MessageBox.Show(QuoteManagementResources.Strings.VintageMonthIsInvalidPleaseReEnter
                , QuoteManagementResources.Strings.WarrantyInfo
                , MessageBoxButtons.OK
                , MessageBoxIcon.Error);
            // Cancelling the Validating event keeps focus in the month box until a valid value is
            // entered.
            e.Cancel = true;
        }

        /// <summary>
        /// Stores a year only when it is after 1925 and not later than the current year; for
        /// example 1925 or next year's number are rejected with an error.
        /// </summary>
        private void txtVintageYear_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (txtVintageYear.Text == string.Empty)
            {
                // Don't worry, the form can't close with this field blank
                return;
            }

            int nYear = -1;

            try
            {
                // Non-numeric text makes int.Parse throw, so nYear stays -1 and the range check
                // fails.
                nYear = int.Parse(txtVintageYear.Text);
            }
            catch
            {
                //Intentionally left blank
            }

            if (nYear > 1925 && nYear <= DateTime.Today.Year)
            {
                 m_oWarrantyInfo.VintageYear = nYear; 
                 return;
            }

            MessageBox.Show(QuoteManagementResources.Strings.VintageYearIsInvalidPleaseReEnter
                , QuoteManagementResources.Strings.WarrantyInfo
                , MessageBoxButtons.OK
                , MessageBoxIcon.Error);
            e.Cancel = true;
        }

        /// <summary>
        /// Returns false only when both vintage text boxes hold text and the given year is the
        /// current year with a month after today's; for example year equal to this year and month 9
        /// while today is month 4 gives false. With either box empty it returns true.
        /// </summary>
        bool ValidatePast(int Year, int Month)
        {
            if (txtVintageYear.Text.Length > 0 && txtVintageMonth.Text.Length > 0)
            {
                if (Year == DateTime.Today.Year && Month > DateTime.Today.Month)
                {
                    return false;
                }
            }
            return true;
        }
        /// <summary>
        /// Only raises the flag; the button's DialogResult closes the form, and the actual checks
        /// run in WarrantyInfo_FormClosing.
        /// </summary>
        private void btnAccept_Click(object sender, System.EventArgs e)
        {
            m_bAccepting = true;
        }
       

              /// <summary>
              /// Joins the resource names of every missing field and shows them in one message;
              /// returns true when nothing is missing.
              /// </summary>
              private bool ValidateRequiredFields()
        {
            string MissingRequired = "";

            // The order number and its line items are required only when those fields are
            // editable.
            if (m_DisableOriginalOrderFields == false && this.txtPrevOrderNo.Text.Length == 0)
            {
                MissingRequired += QuoteManagementResources.Strings.OriginalOrderNumber;
            }

            if (this.txtVintageMonth.Text.Length == 0)
            {
                MissingRequired += QuoteManagementResources.Strings.VintageMonth;
            }

            if (this.txtVintageYear.Text.Length == 0)
            {
                MissingRequired += QuoteManagementResources.Strings.VintageYear;
            }

            if (m_DisableOriginalOrderFields == false && this.m_oDataSource.Rows.Count == 0)
            {
                MissingRequired += QuoteManagementResources.Strings.OriginalOrderItems;
            }

            if (MissingRequired.Length > 0)
            {
                // Substring drops the final character of the joined names before the period is
                // added.
                MessageBox.Show(QuoteManagementResources.Strings.TheFollowingFieldsAreRequiredAndMissing + MissingRequired.Substring(0, MissingRequired.Length - 1) + "."
                    , QuoteManagementResources.Strings.WarrantyInfo
                    , MessageBoxButtons.OK
                    , MessageBoxIcon.Error);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Runs when focus leaves the order number box; a blank box, or focus already on Cancel,
        /// skips validation so the user can still leave or cancel.
        /// </summary>
        private void txtOrigOrderNo_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (btnCancel.Focused || this.txtPrevOrderNo.Text == string.Empty)
            {
                // Don't do any validation
                e.Cancel = false;
                return;
            }

            // Only the length is checked here, 9 or 10 characters; the content itself is not.
            if (this.txtPrevOrderNo.Text.Length < 9 || this.txtPrevOrderNo.Text.Length > 10)
            {
                MessageBox.Show(QuoteManagementResources.Strings.OrderNumberMustBe9Or10DigitsLong
                                , QuoteManagementResources.Strings.WarrantyInfo
                                , MessageBoxButtons.OK
                                , MessageBoxIcon.Error);
                this.txtPrevOrderNo.Focus();
                this.txtPrevOrderNo.SelectAll();
                e.Cancel = true;
                return;
            }

            if (m_oAppConfig.CheckFirstCharacterOfWarrantyPONumber)
            {
                // Both flags test the first character against the configured character set: one
                // for the entered order number and one for the current quote's PO number.
                bool bFirstCharIsNotSales = m_oAppObject.AppConfig.FirstCharacterOfWarrantyPONumberToCheck.Contains(this.txtPrevOrderNo.Text.ToCharArray()[0]);
                bool bCurrentQuoteIsNotSales = m_oAppObject.AppConfig.FirstCharacterOfWarrantyPONumberToCheck.Contains(m_oQuote.PONumber.ToCharArray()[0]);

                // Don't allow the user to enter sales orders and warranty orders onto the same quote
                if (bFirstCharIsNotSales && bCurrentQuoteIsNotSales == false ||
                    !bFirstCharIsNotSales && bCurrentQuoteIsNotSales)
                {
                    MessageBox.Show(QuoteManagementResources.Strings.OrdersMayNotBeMixedMessage
                                    , QuoteManagementResources.Strings.WarrantyInfo
                                    , MessageBoxButtons.OK
                                    , MessageBoxIcon.Error);
                    this.txtPrevOrderNo.Focus();
                    this.txtPrevOrderNo.SelectAll();
                    e.Cancel = true;
                    return;
                }
            }
        }

        /// <summary>
        /// Validates that this warranty is within the allowable time frame.
        /// </summary>
        /// <returns>False if time has expired</returns>
        private bool ValidateWarrantyTimeFrame()
        {
            if (m_oAppConfig.WarrantyTimeFrame > 0)
            {
                int nTotalMonths = 0;
                int nTodaysMonth = DateTime.Today.Month;
                int nVinYearMonth = m_oWarrantyInfo.VintageMonth;
                int nTodaysYear = DateTime.Today.Year;
                int nVintageYear = m_oWarrantyInfo.VintageYear;
                // Counts whole months between vintage and today. Example: today month 3, vintage
                // month 10 two years earlier; the else branch gives 12 * (2 - 1) + (12 - (10 - 3))
                // = 12 + 5 = 17 months.
                if (nTodaysMonth == nVinYearMonth)
                {
                    nTotalMonths = 12 * (nTodaysYear - nVintageYear);
                }
                else if (nTodaysMonth > nVinYearMonth)
                {
                    nTotalMonths = 12 * (nTodaysYear - nVintageYear) + (nTodaysMonth - nVinYearMonth);
                }
                else
                {
                    nTotalMonths = 12 * (nTodaysYear - nVintageYear - 1) + (12 - (nVinYearMonth - nTodaysMonth));
                }
                // The limit itself still passes: 17 months against a time frame of 17 is within
                // warranty.
                if (nTotalMonths > m_oAppConfig.WarrantyTimeFrame)
                {
                    return false; //Time expired!
                }
            }
            return true; //Within warranty time frame
        }

        // Don't include the subcategories as per issue 79552, so that the program will work properly
        // regardless if the user has Category1Maintainable_Detail set to true or not.
        private string ParseCategory1(string sCat1String)
        {
            string sNewCat1 = sCat1String;
            try
            {
                // With no comma IndexOf returns -1 and Substring throws, so the catch keeps the
                // whole string; a null input also ends in the catch and returns null.
                sNewCat1 = sCat1String.Substring(0, sCat1String.IndexOf(','));
            }
            catch
            {
            }
            return sNewCat1;
        }

        #endregion

        #region Event Handlers
        /// <summary>
        /// Validates and saves only when the user closes after pressing Accept; Cancel and the
        /// window's close button close without checks or saving.
        /// </summary>
        private void WarrantyInfo_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            // Make sure you aren't closing the form through the Windows X
            // button
            if (e.CloseReason == CloseReason.UserClosing && m_bAccepting == true)
            {
                // Required fields come first; UpdateVintageDates then checks the month and year
                // already stored in m_oWarrantyInfo against today and stores them again.
                if (this.ValidateRequiredFields() &&
                    UpdateVintageDates(this.m_oWarrantyInfo.VintageMonth, this.m_oWarrantyInfo.VintageYear))
                {
                    if ((this.ValidateWarrantyTimeFrame() == false))
                    {
                        // Allow user to continue anyway
                        if (MessageBox.Show(QuoteManagementResources.Strings.ThisOrderIsNotCoveredUnderWarrantyDoYouWishToContinue
                                    , QuoteManagementResources.Strings.WarrantyInfo
                                    , MessageBoxButtons.YesNo
                                    , MessageBoxIcon.Question
                                    ) == DialogResult.Yes)
                        {
                            // On Yes the form closes with DialogResult.Yes and a new empty
                            // warranty object, so WarrantyInfoData no longer returns the object
                            // whose vintage values were set earlier.
                            this.m_oWarrantyInfo = new QuoteWarrantyInfo();
                            this.DialogResult = DialogResult.Yes;
                            return;
                        }
                        // On No the close is cancelled and the flag reset, leaving the user on the
                        // form.
                        m_bAccepting = false;
                        e.Cancel = true;
                        return;
                    }

                    //Save the data into the warranty information object
                    this.m_oWarrantyInfo.OriginalOrderID = txtPrevOrderNo.Text;
                    // ReOrder is written only when the checkbox is shown, matching the constructor
                    // and LoadWarrantyInfo.
                    if (!m_oAppConfig.UseLineItemMasterReorderFlag)
                    {
                        this.m_oWarrantyInfo.ReOrder = this.chkReorder.Checked;
                    }

                    // Remove all the line items currently stored in the warranty information class
                    this.m_oWarrantyInfo.LineItems.Clear();

                    // Save the line items
                    DataRow oRow;
                    // Series and category of the first selected row that has a series; every later
                    // row with a series must match both.
                    string sSeries = "";
                    string sCategory1 = "";
                    
                    // Verify that the selected rows came from the data source in the grid,  Issue 77931.
                    foreach (DataGridViewRow Row in this.dgvLineItems.SelectedRows)
                    {
                        // Skips the grid's empty new-row entry, which has no DataRow behind it and
                        // whose index equals the table's row count.
                        if (Row.Index <= m_oDataSource.Rows.Count - 1)
                        {
                            // Caste the bound row to a real datatable row
                            oRow = ((DataRowView)Row.DataBoundItem).Row;

                            // Create a warranty line
                            QuoteWarrantyLineItem oWarrantyLine = new QuoteWarrantyLineItem();
                            try
                            {
                                // Rows typed in by hand have no ID, so the parse fails and the
                                // line keeps its default ID.
                                oWarrantyLine.ID = int.Parse(oRow[COL_LINE_ID].ToString());
                            }
                            catch
                            {
                                //Intentionally left blank
                            }

                            string sItemSeries = oRow[COL_ITEM_SERIES].ToString();
                            string sItemCategory1 = ParseCategory1(oRow[COL_ITEM_CATEGORY1].ToString());

                            // Rows without a series, such as those loaded from saved warranty
                            // data, take no part in the match check.
                            if (sItemSeries != "")
                            {
                                // Make sure that the line items are only from one product category and series
                                if ((sSeries != "" && sSeries != sItemSeries) ||
                                     (sCategory1 != "" && sCategory1 != sItemCategory1))
                                {
                                    // Stop the form from closing
                                    m_bAccepting = false;
                                    // By this point OriginalOrderID is set and LineItems has been
                                    // cleared and holds the rows added before the mismatching one.
                                    e.Cancel = true;
                                    MessageBox.Show(QuoteManagementResources.Strings.ProductMismatchAllLinesMustHaveTheSameBrandProductCombination,
                                        QuoteManagementResources.Strings.WarrantyInfo, MessageBoxButtons.OK, MessageBoxIcon.Error);
                                    return;
                                }
                                // Category is compared after ParseCategory1, so "A,B" and "A,C"
                                // count as the same category.
                                sSeries = sItemSeries;
                                sCategory1 = sItemCategory1;
                            }

                            string sTemp = oRow[COL_LINE_NUM].ToString();
                            if (sTemp != string.Empty)
                            {
                                int nLineNum;
                                // Text that does not parse, for example "1a", leaves nLineNum at
                                // 0.
                                int.TryParse(sTemp, out nLineNum);
                                oWarrantyLine.LineNumber = nLineNum;
                            }
                            else
                            {
                                oWarrantyLine.LineNumber = 0;
                            }

                            sTemp = oRow[COL_ITEM_NUM].ToString();
                            if (sTemp != string.Empty)
                            {
                                int nItemNum;
                                int.TryParse(sTemp, out nItemNum);
                                oWarrantyLine.ItemNumber = nItemNum;
                            }
                            else
                            {
                                oWarrantyLine.ItemNumber = 0;
                            }


                            oWarrantyLine.Description = oRow[COL_ITEM_DESCRIPTION].ToString();
                            oWarrantyLine.Series = oRow[COL_ITEM_SERIES].ToString();
                            // The full category text is stored, not the part ParseCategory1
                            // returns.
                            oWarrantyLine.Category1 = oRow[COL_ITEM_CATEGORY1].ToString();

                            // Add the line item to the quote
                            this.m_oWarrantyInfo.LineItems.Add(oWarrantyLine);
                        }
                    }
                }
                else
                {
                    // Stop the form from closing
                    m_bAccepting = false;
                    // Reached when a required field is missing or UpdateVintageDates rejects a
                    // future month; both have already shown their message.
                    e.Cancel = true;
                }
            }
        }

        // Ensure that the vintage date is valid
        bool ValidateVintageDate(DateTime dtVintageDate)
        {
            if (dtVintageDate.Year > 1925 && dtVintageDate.Year <= DateTime.Today.Year)
            {
                if (dtVintageDate.Year == DateTime.Today.Year && dtVintageDate.Month > DateTime.Today.Month)
                {
                    return false;
                }
                return true;
            }

            return false;
        }

        /// <summary>
        /// Allows the user to search the quotes for a warranty with the entered order number
        /// </summary>
        private void btnSearchQuotes_Click(object sender, System.EventArgs e)
        {
            // A blank number gets a message here because the Validating handler lets blank text
            // through.
            if (this.txtPrevOrderNo.Text == string.Empty)
            {
                MessageBox.Show(QuoteManagementResources.Strings.EnterA9Or10DigitOrderNumber
                    , QuoteManagementResources.Strings.WarrantyInfo
                    , MessageBoxButtons.OK
                    , MessageBoxIcon.Error);
                return;
            }

            //Check web service first for the order date in case this order came in
            //from somewhere else
            m_dtPOOrderDate = DateTime.MinValue;
            
            // The order date is asked for only when the network is up; a failed or unparseable
            // answer leaves m_dtPOOrderDate at DateTime.MinValue.
            if (m_oAppObject.NetworkIsAvailable)
            {
                DateTime.TryParse(
                    m_oAppObject.RemoteDataAccess.GetPOOrderDate(txtPrevOrderNo.Text, m_oQuote.ClientID),
                    CultureInfo.InvariantCulture, DateTimeStyles.None, out m_dtPOOrderDate); //Issue 64302
            }

            // Clear the current search results
            m_oDataSource.Rows.Clear();
            // The old results and vintage fields are cleared before searching, so a failed search
            // leaves the grid and the vintage boxes empty.
            this.txtVintageMonth.Text = "";
            this.txtVintageYear.Text = "";

            //Find the quote based on the original order number
            string warrantyInfoOrderID;
            List<LineItemInfo> QuoteLines = null;

            // On success the grid already holds the found quote's lines, added by LoadLineItems.
            if (FindQuoteForWarranty(txtPrevOrderNo.Text, out warrantyInfoOrderID, out QuoteLines))
            {
                // If this is originally a warranty order, then toggle the reorder flag on.  Mfr always figures out on their own whether to re-order based
                //on the old po number line items
                if (!string.IsNullOrEmpty(warrantyInfoOrderID))
                {
                    // Mfr always uses the OriginalOrderID to identify re-order whether a flag is set or not, so even if the flag was not discovered
                    // because this is not a warranty order but the Original warranty order info exists, it is to be considered a re-order
                    if (!m_oAppConfig.UseLineItemMasterReorderFlag)
                    {
                        // A non-empty original warranty order ID on the found quote marks this as
                        // a reorder, so the checkbox is ticked when it is shown.
                        chkReorder.Checked = true;
                    }

                    MessageBox.Show(QuoteManagementResources.Strings.ThePreviousOrderNumberWasAWarrantyOrderPleaseSelectTheLineItemLevelReorderFlagIfThisReorderRequiresSpecialAttention
                        , QuoteManagementResources.Strings.WarrantyReorder);
                }

                //Disable some fields
                SetControlsEnabled(false);
            }
            else
            {
                if (MessageBox.Show(QuoteManagementResources.Strings.OriginalPONumberCouldNotBeFoundDoYouWantToSearchAgain
                                    , QuoteManagementResources.Strings.Warranty
                                    , MessageBoxButtons.YesNo) == DialogResult.No)
                {
                    // Closing here goes through FormClosing with m_bAccepting false, so the form
                    // closes without validation.
                    Close();
                }

                this.txtPrevOrderNo.Focus();
                this.txtPrevOrderNo.SelectAll();
                //Turn on different fields
                SetControlsEnabled(true);
            }
            
            // Testing showed that none of the warranty searches set the datagrids
            // selected row.  Doing this manually gets the control to update the warranty info
            // fields accordingly.
            if (dgvLineItems.SelectedRows.Count > 0)
            {
                // Fills the vintage fields from the first selected row, or with no selection from
                // the original order date alone; existing fields are not cleared when nothing
                // usable is found.
                SetVintageData(dgvLineItems.SelectedRows[0], false);
            }
            else
            {
                SetVintageData(null, false);
            }

        }
        /// <summary>
        /// Finds the quote behind an original order number and loads its lines into the grid;
        /// returns whether a quote was found. Manufacturer users go through the SQL data access,
        /// which reports the result directly; other users go through the other remote access,
        /// judged by a non-empty quote ID.
        /// </summary>
        private bool FindQuoteForWarranty(string origOrderNumber, out string originalWarrantyInfoOrderID, out List<LineItemInfo> lLineItems)
        {
            bool bFound = false;
            originalWarrantyInfoOrderID = string.Empty;
            lLineItems = null;


            //Show Cursor while working
            Cursor crsrCurrent = Cursor.Current;
            try
            {
                // The wait cursor is shown during the remote calls and restored in the finally
                // block, and also before any exception is rethrown to the caller.
                Cursor.Current = Cursors.WaitCursor;
                System.Guid quoteID = System.Guid.Empty;
                if (m_oAppObject.User.Manufacturer)
                {
                    //try using the SQL for better performance
                    bFound = this.m_oAppObject.RemoteDataAccessSQL.FindQuoteForWarrantyInfo(origOrderNumber, out quoteID, out originalWarrantyInfoOrderID);
                }
                else
                {
                    this.m_oAppObject.RemoteDataAccess.FindQuoteForWarrantyInfo(origOrderNumber, out quoteID, out originalWarrantyInfoOrderID);
                    bFound = quoteID != System.Guid.Empty;
                }

                if (bFound)
                {
                    //load line items
                    LoadLineItems(quoteID);
                }
            }
            catch
            {
                Cursor.Current = crsrCurrent;
                throw;
            }
            finally
            {
                //restore Cursor
                Cursor.Current = crsrCurrent;
            }
                     
            return bFound;
        }
        /// <summary>
        /// Adds the given quote's lines to the grid's DataTable, again through the SQL path for
        /// manufacturer users; a null list adds nothing.
        /// </summary>
        private void LoadLineItems(System.Guid quoteID)
        {
            //Get the Line Items that should be included
            ZALDETIA.CommonLibrary.Quotation.QuoteWarrantyLineItemInfoList lLineItems;
            if (m_oAppObject.User.Manufacturer)
            {
                //try using the SQL for better performance
                lLineItems = this.m_oAppObject.RemoteDataAccessSQL.GetAllLinesForWarrantyInfo(quoteID);
            }
            else
            {
                this.m_oAppObject.RemoteDataAccess.GetAllLinesForWarrantyInfo(quoteID, out lLineItems);
            }

            if (lLineItems != null)
            {
                DataRow oNewRow;
                foreach (ZALDETIA.CommonLibrary.Quotation.QuoteWarrantyLineItemInfo item in lLineItems)
                {
                    oNewRow = m_oDataSource.NewRow();
                    oNewRow[COL_LINE_ID] = item.LineItemID;
                    // LIMLineNumber fills the line number column and LineNumber the item number
                    // column.
                    oNewRow[COL_LINE_NUM] = item.LIMLineNumber;
                    oNewRow[COL_ITEM_NUM] = item.LineNumber;
                    // Line breaks are removed so each description shows on one grid line.
                    oNewRow[COL_ITEM_DESCRIPTION] = item.Description.Replace(Environment.NewLine, string.Empty);
                    oNewRow[COL_ITEM_SERIES] = item.Series;
                    oNewRow[COL_ITEM_CATEGORY1] = item.Category1;
                    // ExtraField7 and ExtraField8 hold the ship dates that SetVintageData later
                    // parses with en-US rules.
                    oNewRow[COL_ITEM_EST_SHIP_DATE] = item.ExtraField7;
                    oNewRow[COL_ITEM_ACTUAL_SHIP_DATE] = item.ExtraField8;

                    m_oDataSource.Rows.Add(oNewRow);
                }
            }
        }

        /// <summary>
        /// Empties the grid, forgets the order date and, since no date is left, clears and unlocks
        /// the vintage fields.
        /// </summary>
        private void btnClearGrid_Click(object sender, System.EventArgs e)
        {
            m_oDataSource.Rows.Clear();
            m_dtPOOrderDate = DateTime.MinValue;
            SetVintageData(null, true);
        }

        /// <summary>
        /// Sets a second tooltip for the search button once the form is shown; the text is not
        /// taken from resources like the others.
        /// </summary>
        private void WarrantyInfo_Shown(object sender, System.EventArgs e)
        {
            //Tooltips
            ToolTip ttOriginalOrderNumber = new ToolTip();
            ttOriginalOrderNumber.SetToolTip(this.btnSearchQuotes, "Search for order number");
        }

        /// <summary>
        /// Locks or unlocks the editable fields; a vintage box with no text always stays enabled so
        /// the user can type a value.
        /// </summary>
        private void SetControlsEnabled(bool bEnabled)
        {
            //Turn off different fields
            if (this.txtVintageMonth.Text.Length > 0)
            {
                txtVintageMonth.Enabled = bEnabled;
            }
            else
            {
                txtVintageMonth.Enabled = true;
            }
            if (this.txtVintageYear.Text.Length > 0)
            {
                txtVintageYear.Enabled = bEnabled;
            }
            else
            {
                txtVintageYear.Enabled = true;
            }

            // With the original order fields disabled, this branch keeps the order number, search,
            // grid and clear button locked whatever bEnabled is.
            if (m_DisableOriginalOrderFields == false)
            {
                //Turn off different fields
                btnClearGrid.Enabled = bEnabled;
                dgvLineItems.ReadOnly = !bEnabled;
                dgvLineItems.AllowUserToAddRows = bEnabled;
            }
            else
            {
                // If the original order fields have been disabled, we always want them to stay disabled
                this.txtPrevOrderNo.ReadOnly = true;
                this.btnSearchQuotes.Enabled = false;
                this.dgvLineItems.ReadOnly = true;
                this.btnClearGrid.Enabled = false;
            }
        }

        /// <summary>
        /// Only a single selected row refreshes the vintage fields; multi-row selection leaves them
        /// as they were.
        /// </summary>
        private void dgvLineItems_SelectionChanged(object sender, System.EventArgs e)
        {
            if (this.dgvLineItems.SelectedRows.Count == 1)
            {
                SetVintageData(this.dgvLineItems.SelectedRows[0], false);
            }
        }

        /// <summary>
        /// Picks the vintage date from, in order, the row's actual ship date, its estimated ship
        /// date and the original order date. Example: an empty actual date parses to
        /// DateTime.MinValue and fails, an estimated date in month 6 of last year passes, so the
        /// boxes get last year and "June".
        /// </summary>
        private void SetVintageData(DataGridViewRow oRow, bool bResetFieldsIfNoDefault)
        {
            DateTime dtOrderDateToUse = DateTime.MinValue;
            //First check selected order date (first selected row with valid ship date)
            if (oRow != null && oRow.Cells[COL_ITEM_ACTUAL_SHIP_DATE].Value != null)
            {
                // Ship dates are parsed with en-US rules; a value that does not parse leaves
                // DateTime.MinValue, which fails ValidateVintageDate.
                DateTime.TryParse(oRow.Cells[COL_ITEM_ACTUAL_SHIP_DATE].Value.ToString(), 
                    CultureInfo.GetCultureInfo("en-US"), DateTimeStyles.None, out dtOrderDateToUse);
            }

            if (!ValidateVintageDate(dtOrderDateToUse))
            {
                //Next check Estimated ship date
                if (oRow != null && oRow.Cells[COL_ITEM_EST_SHIP_DATE].Value != null)
                {
                    DateTime.TryParse(oRow.Cells[COL_ITEM_EST_SHIP_DATE].Value.ToString(),
                    CultureInfo.GetCultureInfo("en-US"), DateTimeStyles.None, out dtOrderDateToUse);
                }
                if (!ValidateVintageDate(dtOrderDateToUse))
                {
                    //Next check for original PO order date
                    dtOrderDateToUse = m_dtPOOrderDate;
                }
            }

            if (ValidateVintageDate(dtOrderDateToUse))
            {
                this.txtVintageYear.Text = dtOrderDateToUse.Year.ToString();
                // The month name comes from en-US so that txtVintageMonth_Validating can read it
                // back.
                this.txtVintageMonth.Text = CultureInfo.GetCultureInfo("en-US").DateTimeFormat.GetMonthName(dtOrderDateToUse.Month);
                // Don't lock these in unless the user has to change them due to a locked vintage date
                UpdateVintageDates(dtOrderDateToUse.Month, dtOrderDateToUse.Year);
                
                // A date found this way locks both boxes; they unlock only when a later call
                // clears them with bResetFieldsIfNoDefault true.
                txtVintageYear.Enabled = false;
                txtVintageMonth.Enabled = false;
            }
            else if (bResetFieldsIfNoDefault == true)
            {
                //Clear these fields out
                txtVintageYear.Text = string.Empty;
                txtVintageMonth.Text = string.Empty;

                txtVintageYear.Enabled = true;
                txtVintageMonth.Enabled = true;
            }
        }

        /// <summary>
        /// Stores month and year in m_oWarrantyInfo when ValidatePast accepts them; otherwise shows
        /// an error, stores nothing and returns false.
        /// </summary>
        private bool UpdateVintageDates(int month, int year)
        {
            bool bResult = true;
            if (!ValidatePast(year, month))
            {
                MessageBox.Show(QuoteManagementResources.Strings.VintageMonthAndYearMustBeInThePastPleaseReEnter
                    , QuoteManagementResources.Strings.WarrantyInfo
                    , MessageBoxButtons.OK
                    , MessageBoxIcon.Error);
                bResult = false;
            }
            else
            {
                //Valid, save values
                m_oWarrantyInfo.VintageMonth = month;
                m_oWarrantyInfo.VintageYear = year;
            }
            return bResult;
        }

        #endregion

        #region Designer Generated Code ******************************************
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // Disposes the designer's component container when disposing from code; the base class
            // releases the form's own resources.
            if( disposing )
            {
                if ( components != null )
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }
		
        #region Windows Form Designer generated code
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Label lblPrevOrderNo;
        private System.Windows.Forms.TextBox txtPrevOrderNo;
        private System.Windows.Forms.Label lblVintageMonth;
        private System.Windows.Forms.TextBox txtVintageMonth;
        private System.Windows.Forms.Label lblVintageYear;
        private System.Windows.Forms.TextBox txtVintageYear;
        private System.Windows.Forms.CheckBox chkReorder;
        private System.Windows.Forms.Label lblPrevOrderItems;
        private System.Windows.Forms.DataGridView dgvLineItems;
        /// <summary>
        /// Bound to the line number column of the DataTable through its DataPropertyName; the next
        /// two bind to the item number and description columns.
        /// </summary>
        private System.Windows.Forms.DataGridViewTextBoxColumn LineNumberColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn ItemNumberColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn DescriptionColumn;
        private System.Windows.Forms.Button btnSearchQuotes;
        private System.Windows.Forms.Button btnClearGrid;
        private System.Windows.Forms.TextBox txtReorderInstructions;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WarrantyInfo));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            this.txtReorderInstructions = new System.Windows.Forms.TextBox();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.lblPrevOrderNo = new System.Windows.Forms.Label();
            this.txtPrevOrderNo = new System.Windows.Forms.TextBox();
            this.lblVintageMonth = new System.Windows.Forms.Label();
            this.txtVintageMonth = new System.Windows.Forms.TextBox();
            this.lblVintageYear = new System.Windows.Forms.Label();
            this.txtVintageYear = new System.Windows.Forms.TextBox();
            this.chkReorder = new System.Windows.Forms.CheckBox();
            this.lblPrevOrderItems = new System.Windows.Forms.Label();
            this.dgvLineItems = new System.Windows.Forms.DataGridView();
            this.LineNumberColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ItemNumberColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DescriptionColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.btnSearchQuotes = new System.Windows.Forms.Button();
            this.btnClearGrid = new System.Windows.Forms.Button();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.dgvLineItems)).BeginInit();
            this.SuspendLayout();
            // 
            // txtReorderInstructions
            // 
            this.txtReorderInstructions.BackColor = System.Drawing.SystemColors.Menu;
            this.txtReorderInstructions.BorderStyle = System.Windows.Forms.BorderStyle.None;
            resources.ApplyResources(this.txtReorderInstructions, "txtReorderInstructions");
            this.txtReorderInstructions.Name = "txtReorderInstructions";
            this.txtReorderInstructions.ReadOnly = true;
            // 
            // btnAccept
            // 
            this.btnAccept.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // lblPrevOrderNo
            // 
            resources.ApplyResources(this.lblPrevOrderNo, "lblPrevOrderNo");
            this.lblPrevOrderNo.Name = "lblPrevOrderNo";
            // 
            // txtPrevOrderNo
            // 
            resources.ApplyResources(this.txtPrevOrderNo, "txtPrevOrderNo");
            this.txtPrevOrderNo.Name = "txtPrevOrderNo";
            this.txtPrevOrderNo.Validating += new System.ComponentModel.CancelEventHandler(this.txtOrigOrderNo_Validating);
            // 
            // lblVintageMonth
            // 
            resources.ApplyResources(this.lblVintageMonth, "lblVintageMonth");
            this.lblVintageMonth.Name = "lblVintageMonth";
            // 
            // txtVintageMonth
            // 
            this.txtVintageMonth.AutoCompleteCustomSource.AddRange(new string[] {
            resources.GetString("txtVintageMonth.AutoCompleteCustomSource"),
            resources.GetString("txtVintageMonth.AutoCompleteCustomSource1"),
            resources.GetString("txtVintageMonth.AutoCompleteCustomSource2"),
            resources.GetString("txtVintageMonth.AutoCompleteCustomSource3"),
            resources.GetString("txtVintageMonth.AutoCompleteCustomSource4"),
            resources.GetString("txtVintageMonth.AutoCompleteCustomSource5"),
            resources.GetString("txtVintageMonth.AutoCompleteCustomSource6"),
            resources.GetString("txtVintageMonth.AutoCompleteCustomSource7"),
            resources.GetString("txtVintageMonth.AutoCompleteCustomSource8"),
            resources.GetString("txtVintageMonth.AutoCompleteCustomSource9"),
            resources.GetString("txtVintageMonth.AutoCompleteCustomSource10"),
            resources.GetString("txtVintageMonth.AutoCompleteCustomSource11")});
            this.txtVintageMonth.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append;
            this.txtVintageMonth.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource;
            this.txtVintageMonth.BackColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(this.txtVintageMonth, "txtVintageMonth");
            this.txtVintageMonth.Name = "txtVintageMonth";
            this.txtVintageMonth.Validating += new System.ComponentModel.CancelEventHandler(this.txtVintageMonth_Validating);
            // 
            // lblVintageYear
            // 
            resources.ApplyResources(this.lblVintageYear, "lblVintageYear");
            this.lblVintageYear.Name = "lblVintageYear";
            // 
            // txtVintageYear
            // 
            resources.ApplyResources(this.txtVintageYear, "txtVintageYear");
            this.txtVintageYear.Name = "txtVintageYear";
            this.txtVintageYear.Validating += new System.ComponentModel.CancelEventHandler(this.txtVintageYear_Validating);
            // 
            // chkReorder
            // 
            resources.ApplyResources(this.chkReorder, "chkReorder");
            this.chkReorder.Name = "chkReorder";
            this.chkReorder.UseVisualStyleBackColor = true;
            // 
            // lblPrevOrderItems
            // 
            resources.ApplyResources(this.lblPrevOrderItems, "lblPrevOrderItems");
            this.lblPrevOrderItems.Name = "lblPrevOrderItems";
            // 
            // dgvLineItems
            // 
            this.dgvLineItems.AllowUserToResizeColumns = false;
            this.dgvLineItems.AllowUserToResizeRows = false;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.PaleGreen;
            this.dgvLineItems.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            this.dgvLineItems.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvLineItems.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.LineNumberColumn,
            this.ItemNumberColumn,
            this.DescriptionColumn});
            resources.ApplyResources(this.dgvLineItems, "dgvLineItems");
            this.dgvLineItems.Name = "dgvLineItems";
            this.dgvLineItems.RowHeadersVisible = false;
            this.dgvLineItems.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvLineItems.SelectionChanged += new System.EventHandler(this.dgvLineItems_SelectionChanged);
            // 
            // LineNumberColumn
            // 
            this.LineNumberColumn.DataPropertyName = "LineNumberMajor";
            resources.ApplyResources(this.LineNumberColumn, "LineNumberColumn");
            this.LineNumberColumn.MaxInputLength = 5;
            this.LineNumberColumn.Name = "LineNumberColumn";
            // 
            // ItemNumberColumn
            // 
            this.ItemNumberColumn.DataPropertyName = "LineNumberMinor";
            resources.ApplyResources(this.ItemNumberColumn, "ItemNumberColumn");
            this.ItemNumberColumn.MaxInputLength = 5;
            this.ItemNumberColumn.Name = "ItemNumberColumn";
            // 
            // DescriptionColumn
            // 
            this.DescriptionColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.DescriptionColumn.DataPropertyName = "Description";
            resources.ApplyResources(this.DescriptionColumn, "DescriptionColumn");
            this.DescriptionColumn.MaxInputLength = 50;
            this.DescriptionColumn.Name = "DescriptionColumn";
            // 
            // btnSearchQuotes
            // 
            resources.ApplyResources(this.btnSearchQuotes, "btnSearchQuotes");
            this.btnSearchQuotes.Name = "btnSearchQuotes";
            this.btnSearchQuotes.UseVisualStyleBackColor = true;
            this.btnSearchQuotes.Click += new System.EventHandler(this.btnSearchQuotes_Click);
            // 
            // btnClearGrid
            // 
            resources.ApplyResources(this.btnClearGrid, "btnClearGrid");
            this.btnClearGrid.Name = "btnClearGrid";
            this.btnClearGrid.UseVisualStyleBackColor = true;
            this.btnClearGrid.Click += new System.EventHandler(this.btnClearGrid_Click);
            // 
            // dataGridViewTextBoxColumn1
            // 
            this.dataGridViewTextBoxColumn1.DataPropertyName = "LineNumberMajor";
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.MaxInputLength = 5;
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            // 
            // dataGridViewTextBoxColumn2
            // 
            this.dataGridViewTextBoxColumn2.DataPropertyName = "LineNumberMinor";
            resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
            this.dataGridViewTextBoxColumn2.MaxInputLength = 5;
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            // 
            // dataGridViewTextBoxColumn3
            // 
            this.dataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.dataGridViewTextBoxColumn3.DataPropertyName = "Description";
            resources.ApplyResources(this.dataGridViewTextBoxColumn3, "dataGridViewTextBoxColumn3");
            this.dataGridViewTextBoxColumn3.MaxInputLength = 50;
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            // 
            // WarrantyInfo
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.dgvLineItems);
            this.Controls.Add(this.txtReorderInstructions);
            this.Controls.Add(this.btnClearGrid);
            this.Controls.Add(this.btnSearchQuotes);
            this.Controls.Add(this.lblPrevOrderItems);
            this.Controls.Add(this.chkReorder);
            this.Controls.Add(this.txtVintageYear);
            this.Controls.Add(this.lblVintageYear);
            this.Controls.Add(this.txtVintageMonth);
            this.Controls.Add(this.lblVintageMonth);
            this.Controls.Add(this.txtPrevOrderNo);
            this.Controls.Add(this.lblPrevOrderNo);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnAccept);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "WarrantyInfo";
            this.ShowInTaskbar = false;
            this.Shown += new System.EventHandler(this.WarrantyInfo_Shown);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.WarrantyInfo_FormClosing);
            ((System.ComponentModel.ISupportInitialize)(this.dgvLineItems)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
		#endregion   
    }
}
