#region Using Directives

using ZALDETIA.ApplicationObject;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.IO;
using System.Text;
using System.Threading;
using System.Windows.Forms;

#endregion

namespace ZALDETIA.CenterpointUI {
    public partial class FormPriceProtectionCalculation : Form {
        #region Member Variables

        // Constant strings representing the help file and topic.
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        // constants for evaluating UpdatePKToLatest result string
        const string PK_ERROR      = "ErrorLevel=\"0\"";
        /// <summary>
        /// These are matched as substrings of the error text returned by UpdatePKToLatest.
        /// </summary>
        const string PK_FATALERROR = "ErrorLevel=\"2\"";

        // display constants
        const string PROTECTED_ERROR = "ERROR";
        /// <summary>
        /// These sentinels are compared by value elsewhere, so they must stay distinct from any
        /// currency text. CREDIT_NONE also marks a missing invoice date and percentage.
        /// </summary>
        const string PROTECTED_MANUAL = "MANUAL";
        const string CREDIT_NONE = "NONE";

        // the number of months after an invoice that can be credited
        private const int PROTECTION_PERIOD = 6; 

        // private quote that will be used for credit calculations
        private clsQuotation m_oClonedQuote = new clsQuotation();

        // the quote object we were passed
        private clsQuotation    m_oQuote;

        private clsApplicationObject       m_oAppObject;
        /// <summary>
        /// Today is fixed when the form is built and is shown and exported as is.
        /// </summary>
        private DateTime                   m_dtToday = DateTime.Today;
        private DateTime                   m_dtLastProtectedDay;
        private bool                       m_bSkipDateValidation;
        private ConfiguratorStruct         m_oWinDoorConfigStruct; 
        private AProgrammingPoints m_oProgrammingPoints;

        /// <summary>
        /// This is filled on the worker thread in ProcessLineItems and read in CalcAndUpdate. A
        /// master listed here shows ERROR and NONE on every row.
        /// </summary>
        private List<Guid>      m_glInvalidLIMs = new List<Guid>();

        #endregion

        #region Constructors

        /// <summary>
        /// Constructor for the Price Protection Calculation Form
        /// </summary>
        /// <param name="oQuote">Quote syested in the program</param>
        /// <param name="oAppObject">ZALDETIA.ApplicationObject.clsApplicationObject</param>
        /// <param name="programmingPoints">Programming points</param>
        /// <param name="dtLastProtectedDay">Date ri use as last ptotedted day</param>
        /// <param name="skipDateValidation">This is true if we want ot use invocices that are outside the 6 month price protection window</param>
        public FormPriceProtectionCalculation(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, ZALDETIA.ApplicationObject.clsApplicationObject oAppObject, WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints, DateTime dtLastProtectedDay, ConfiguratorStruct configStruct, bool skipDateValidation) {
            // Required for Windows Form Designer support
            InitializeComponent();

            // Instantiate a new HelpProvider.
            hpHelpProvider = new HelpProvider();

            // Now a help button will appear on the title bar.
            this.HelpButton = true;

            // Set the name of the file as the HelpNamespace.
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

            // Set the initial topic for the form.
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);

            // Specify the method of navigation to the first topic.
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);

            // To avoid if in the future ShowHelp set to false by default
            hpHelpProvider.SetShowHelp(this, true);

            // Save the quote
            m_oQuote = oQuote;

            // save the app object and the update
            m_oAppObject = oAppObject;

            // save the Programming Points
            m_oProgrammingPoints = programmingPoints;

            // save the last day of protection
            m_dtLastProtectedDay = dtLastProtectedDay;

            // save the window or door config stuct if we got it
            if (configStruct != null)
                m_oWinDoorConfigStruct = configStruct;

            // save if we are going to ignore the protection date
            m_bSkipDateValidation = skipDateValidation;

            // Set up the Form
            Initialize();
        }

        #endregion

        #region Methods

        /// <summary>
        /// Set up the form for this quote
        /// </summary>
        private void Initialize() {
            // Set the form icon
            this.Icon = m_oAppObject.AppConfig.ApplicationIconActual;

            if (m_oQuote != null) {
                // Build the title of the form
                this.Text = "Price Protection Calculation for Quote# " + m_oQuote.QuoteNumber + ", Order# " + m_oQuote.PONumber;
            }

            dgvProtectedItems.AlternatingRowsDefaultCellStyle.BackColor = m_oAppObject.AppConfig.AlternateRowColor;

            txtToday.Text = m_dtToday.ToShortDateString();
            txtLastDay.Text = m_dtLastProtectedDay.ToShortDateString();

            if (m_oWinDoorConfigStruct != null) {
                txtPKVersion.Text = m_oWinDoorConfigStruct.ToString();
            }

            // The red notice is shown only when the date limit is ignored. It is also written to
            // the export.
            lblDateLimitationIgnored.Visible = m_bSkipDateValidation;
        }

        private void CalcTotalCreditPct() {

            double totalCredit = 0; // accumulate the total credit in dollars
            double totalCost = 0;   // accumulate the total cost used for credit in this quote

            // loop through the dgv and add the total credits and protected amounts
            foreach (DataGridViewRow dgvRow in dgvProtectedItems.Rows) {
            
                // Every row is filled by CalcAndUpdate with strings, so these casts hold.
                string sCredit = (string) dgvRow.Cells[clmCredit.Index].Value;
                string sProtected = (string) dgvRow.Cells[clmProtectedAmount.Index].Value;

                // only use it if there is actually a value in the cell
                if (sCredit != CREDIT_NONE) {

                    // Rows reaching this parse always have a currency-formatted protected amount,
                    // because ERROR and MANUAL force the credit to NONE. Both strings were written
                    // with ToString("C") under the current culture, so the culture must not change
                    // between building the grid and totalling it.
                    double dCredit = double.Parse(sCredit, NumberStyles.Currency);
                    double dProtected = double.Parse(sProtected, NumberStyles.Currency);

                    totalCredit += dCredit;
                    totalCost += dProtected;
                }

            }

            // Reutrn the value to the cntron
            this.txtTotalCreditDol.Text = totalCredit.ToString("C");

            // make sure we don't divide by 0
            if (totalCost != 0) {
                // For example, 200 credit over 1,000 protected cost shows 20.00%. With no
                // creditable rows both totals are 0 and 0.00% is shown.
                this.txtTotalCreditPct.Text = (totalCredit / totalCost).ToString("P");
            }
            else {
                this.txtTotalCreditPct.Text = totalCredit.ToString("P");
            }
        }

        /// <summary>
        /// This runs on a worker thread. Everything is priced on the clone so the quote passed in
        /// is never re-priced. ProcessLineItems must finish before the walk below, because
        /// CalcAndUpdate reads m_glInvalidLIMs.
        /// </summary>
        private void GetInfoAndUpdateThread() {

            // clone the quote to use for the calculations
            m_oClonedQuote.LoadSerialization(m_oQuote.GetSerialization(true));

            // set the effective date to the last protected day so that any updaters
            // use this value instead of the quote date
            m_oClonedQuote.SetSpecialHeaderDataDate("EffectiveDate", m_dtLastProtectedDay);

            // get and update all of the LIMs and LIs
            ProcessLineItems();

            // Get the invoice info and put it in the grid
            foreach (clsLineItemMaster oLIM in m_oClonedQuote.LineItemMasters) {
                foreach (clsLineItem oLI in oLIM.LineItems) {
                    GetInfoAndUpdateLineItemsRecursively(oLIM, oLI);
                }
            }
        }

        /// <summary>
        /// Only Hardware or PreConfigured items with a positive Number and a shippable PO line get
        /// a grid row. Sub-items are always visited, whatever their type.
        /// </summary>
        private void GetInfoAndUpdateLineItemsRecursively(clsLineItemMaster oLIM, clsLineItem oLI) {
            
            // These defaults are reset on every call, so an item with no invoice row reports 0 and
            // MinValue instead of its parent's values.
            double dInvoicedAmt = 0;
            DateTime dtInvoicedDate = DateTime.MinValue;

            // if this is a parent line item that we need to process the purchased LIs
            // that are olf type Hardware or Inventory
            if (oLI.ConfiguratorType == ConfiguratorTypes.Hardware || oLI.ConfiguratorType == ConfiguratorTypes.PreConfigured) {
                
                // just in case we have a LI which canot be shipped
                if (oLI.Number > 0 && oLI.POLineItem.Shippable) {
                    GetInvoicedInfo(oLI.LineItemID, ref dInvoicedAmt, ref dtInvoicedDate);

                    // update the member technology info and the cost
                    CalcAndUpdate(oLI, oLIM.Number, oLIM.LineItemMasterID, dInvoicedAmt, dtInvoicedDate);
                }
            }

            // handle on sub-level below the parent
            foreach (clsLineItem oSubLI in oLI.LineItems) {
                GetInfoAndUpdateLineItemsRecursively(oLIM, oSubLI);
            }
        }

        /// <summary>
        /// Get the invoiced values for a quote line in the order invoice
        /// </summary>
        /// <param name="iLineItemID">Guid - the line item ID we are looking for</param>
        /// <param name="dInvoicedAmt">The invoiced amount,this gets updated for this line item</param>
        /// <param name="dtInvoicedDate">The invoiced date, this gets updated for this line item</param>
        private void GetInvoicedInfo(Guid iLineItemID, ref double dInvoicedAmt, ref DateTime dtInvoicedDate) {
            const int MAX_TIMEOUT = 90; // seconds

            SqlConnection cnLocalConnection;
            SqlCommand cdSQLCommand;
            SqlDataReader dtrRecords;
            String strSQLString;

            cnLocalConnection = new SqlConnection();
            cnLocalConnection.ConnectionString = m_oAppObject.AppConfig.SQLServerConnectionString;
            cnLocalConnection.Open();

            strSQLString = "SELECT DateInvoiced, InvoiceAmt from S753 where LineItemID = @LineItemID";
            cdSQLCommand = new SqlCommand(strSQLString, cnLocalConnection);
            cdSQLCommand.Parameters.AddWithValue("@LineItemID", iLineItemID.ToString());
            cdSQLCommand.CommandTimeout = MAX_TIMEOUT;
            cdSQLCommand.CommandType = CommandType.Text;
            dtrRecords = cdSQLCommand.ExecuteReader();

            // Only the first matching row is read. With no row the amount stays 0 and the date
            // stays MinValue, which later shows NONE.
            if (dtrRecords.Read()) {
                // The unboxing casts need DateInvoiced as datetime and InvoiceAmt as float. Any
                // other SQL type throws InvalidCastException. DBNull leaves the caller's defaults
                // in place.
                if (dtrRecords["DateInvoiced"] != DBNull.Value)
                    dtInvoicedDate = (DateTime)dtrRecords["DateInvoiced"];
                if (dtrRecords["InvoiceAmt"] != DBNull.Value)
                    dInvoicedAmt = (double)dtrRecords["InvoiceAmt"];
            }

            dtrRecords.Close();
            cnLocalConnection.Close();
        }

        /// <summary>
        /// This signature must match CalcAndUpdate for Invoke to marshal the arguments.
        /// </summary>
        private delegate void CalcAndUpdateDelegate(ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI, int iLIMNumber, Guid gLIMID, double dInvoicedAmt, DateTime dtInvoicedDate);
        private void CalcAndUpdate(ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI, int iLIMNumber, Guid gLIMID, double dInvoicedAmt, DateTime dtInvoicedDate) {

            // This stays 0 for MANUAL and ERROR, but those cases always give NONE, so it is never
            // divided by.
            double dPurchasedAmt = 0;
            string sProtectedAmt = "";
            string sCredit = "";
            string sCreditPerc = "";

            // Make sure we are on the appropriate thread if need to invoke from a different thread
            if (this.InvokeRequired) {
                // Invoke runs the call on the UI thread and waits for it, so every row is in the
                // grid before the worker finishes. Rows are added in the order the calls were made.
                this.Invoke(new CalcAndUpdateDelegate(this.CalcAndUpdate), oLI, iLIMNumber, gLIMID, dInvoicedAmt, dtInvoicedDate);
            }
            else {

                // get the cost we are protecting
                if (oLI.OverrideDealerPrice) {
                    sProtectedAmt = PROTECTED_MANUAL;
                }
                else if (!m_glInvalidLIMs.Contains(gLIMID)) {

                    // The protected cost is the dealer price after re-pricing as of the last
                    // protected day, times the ordered quantity. For example, 250 × 4 = 1,000.
                    dPurchasedAmt = oLI.DealerPrice * oLI.POLineItem.OrderQty;
                    sProtectedAmt = dPurchasedAmt.ToString("C");
                }
                else {
                    sProtectedAmt = PROTECTED_ERROR;
                }

                // if we weren't invoiced, or we are either in an error state or a manual price state
                // then we don't get anythign for price protection.  Also if the invoice date
                // is out of the protection period
                if (dInvoicedAmt == 0 || sProtectedAmt == PROTECTED_ERROR || sProtectedAmt == PROTECTED_MANUAL || (dtInvoicedDate < m_dtLastProtectedDay.AddMonths(-PROTECTION_PERIOD) && !m_bSkipDateValidation)) {
                    sCredit = CREDIT_NONE;
                }
                else {
                    // calc the credit
                    sCredit = ((dInvoicedAmt - dPurchasedAmt)).ToString("C");
                }

                // get the percentage credit
                if (sCredit == CREDIT_NONE || sProtectedAmt == PROTECTED_ERROR || sProtectedAmt == PROTECTED_MANUAL) {
                    sCreditPerc = CREDIT_NONE;
                }
                else {  // we will div by a negative if we have a negative dPUrchasedAmt
                    // When the protected amount is zero, double division gives infinity or NaN
                    // rather than throwing.
                    sCreditPerc = ((dInvoicedAmt - dPurchasedAmt) / dPurchasedAmt).ToString("P");
                }
                string sInvoicedDate = CREDIT_NONE;
                if (dtInvoicedDate != DateTime.MinValue)
                    sInvoicedDate = dtInvoicedDate.ToShortDateString();

                // now add this data to the grid
                int iRowNum = dgvProtectedItems.Rows.Add();
                // Cells are addressed by column Index, so reordering the columns in the designer
                // does not misplace the values.
                DataGridViewRow oDVGRow = dgvProtectedItems.Rows[iRowNum];
                oDVGRow.Cells[clmQuoteLineNum.Index].Value = iLIMNumber.ToString();
                oDVGRow.Cells[clmPOLineNum.Index].Value = oLI.Number.ToString();
                oDVGRow.Cells[clmDescription.Index].Value = oLI.Description;
                oDVGRow.Cells[clmInvoiceDate.Index].Value = sInvoicedDate;
                oDVGRow.Cells[clmInvoiceAmount.Index].Value = dInvoicedAmt.ToString("C");
                oDVGRow.Cells[clmProtectedAmount.Index].Value = sProtectedAmt;
                oDVGRow.Cells[clmCredit.Index].Value = sCredit;
                oDVGRow.Cells[clmCreditPercent.Index].Value = sCreditPerc;
            }
        }
        
        /// <summary>
        /// Invoice lookup is keyed by LineItemID, so each re-priced line item takes the ID of the
        /// original item with the same Number, recursively. The first match by Number wins. Items
        /// with no match keep their own IDs.
        /// </summary>
        private void SyncLineItemIDs(clsLineItem oNewLI, clsLineItem oOrigLI) {

            if (oNewLI != null && oOrigLI != null) {
                // copy over the LI ID
                oNewLI.LineItemID = oOrigLI.LineItemID; ;

                // loop through them and sync the sub line items
                foreach (clsLineItem oNewSubLI in oNewLI.LineItems) {
                    foreach (clsLineItem oOrigSubLI in oOrigLI.LineItems) {

                        // continue until we find one to copy from
                        if (oNewSubLI.Number == oOrigSubLI.Number) {
                            SyncLineItemIDs(oNewSubLI, oOrigSubLI);
                            break;
                        }
                    }
                }
            }
        }

        private void SyncLineItemMasterIDs(clsLineItemMaster oNewLIM, clsLineItemMaster oOrigLIM) {

            foreach ( clsLineItem oNewLI in oNewLIM.LineItems) {
                foreach (clsLineItem oOrigLI in oOrigLIM.LineItems) {
                // loop through them and sync the sub line items
                    if (oOrigLI.Number == oNewLI.Number) { 
                        SyncLineItemIDs(oNewLI, oOrigLI);
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Create the csv file
        /// </summary>
        /// <param name="tw">A text writer to actually create the file</param>
        private void BuildAndWriteCSVFile(ref TextWriter tw) {

            StringBuilder sbRow = new StringBuilder();

            // A null writer produces no output.
            if (tw != null) {
                // write out the header to the file
                tw.WriteLine("\"" + this.Text + " - " + m_oQuote.ProjectName + "\"");
                tw.WriteLine("Last day of protection:," + txtLastDay.Text);
                tw.WriteLine("Date of calculation:," + txtToday.Text);
                if (m_bSkipDateValidation) {
                    tw.WriteLine(lblDateLimitationIgnored.Text);
                }
                tw.WriteLine();

                // build teh top header from the columns
                sbRow = new StringBuilder();
                foreach (DataGridViewColumn dgvCol in dgvProtectedItems.Columns) {
                    // Header texts are written unquoted.
                    sbRow.Append(dgvCol.HeaderText + ",");
                }
                // remove the trailing comma and write it out
                if (sbRow.Length > 0) {
                    sbRow.Remove(sbRow.Length - 1, 1);
                    tw.WriteLine(sbRow.ToString());
                }

                // now write out the all of the data
                foreach (DataGridViewRow dgvRow in dgvProtectedItems.Rows) {
                    sbRow = new StringBuilder();
                    foreach (DataGridViewCell dgvCell in dgvRow.Cells) {

                        // put it in quotes just in case it has comas in it to mess up the next function
                        if (dgvCell.Value != null) {
                            // Each value is quoted and embedded quotes are doubled, so commas and
                            // quotes inside a value stay in one field.
                            sbRow.Append("\"" + dgvCell.Value.ToString().Replace("\"", "\"\"") + "\",");
                        }
                        else {
                            // A null cell becomes an empty field, which keeps the column
                            // positions.
                            sbRow.Append(",");
                        }
                    }
                    // remove the trailing comma and write it out
                    if (sbRow.Length > 0) {
                        sbRow.Remove(sbRow.Length - 1, 1);
                        tw.WriteLine(sbRow.ToString());
                    }
                }
                tw.WriteLine();
                // Five leading commas put the label under Protected Amount and the value under
                // Credit.
                tw.WriteLine(",,,,,\"Total Credit $:\",\"" + txtTotalCreditDol.Text.ToString() + "\"");
                tw.WriteLine(",,,,,\"Total Credit %:\",\"" + txtTotalCreditPct.Text.ToString() + "\"");
            }
        }

        private void ProcessLineItems() {
            // local vars
            ConfiguratorStructList loConfigList = m_oAppObject.LocalDataAccess.GetAllConfigurators(false, false);
            Hashtable   loConfiguratorHashTable = new Hashtable();
            ConfiguratorStruct oConfig;
            clsLineItemMaster oLIM;
            bool        bSuccess;
            bool        bUseCustomerListPrice;

            foreach (ConfiguratorStruct config in loConfigList) {
                // Hashtable.Add throws on a duplicate ConfiguratorID.
                loConfiguratorHashTable.Add(config.ConfiguratorID, config);
            }

            // setup the member vars
            bSuccess = false;
            // The customer list price setting is read once for the whole quote.
            bUseCustomerListPrice = m_oAppObject.UseCustomerListPriceCodes(m_oClonedQuote.ClientID);

            // set everything up, get the permissions
            for (int i = 0; i < m_oClonedQuote.LineItemMasters.Count; i++) {
                oLIM = m_oClonedQuote.LineItemMasters[i];
                // An unknown ConfiguratorID yields null. Such masters are neither re-priced nor
                // added to m_glInvalidLIMs.
                oConfig = (ConfiguratorStruct) loConfiguratorHashTable[oLIM.ConfiguratorID];

                // see if we were passed a window/door configstruct copy and use it for the PK update
                if (m_oWinDoorConfigStruct != null && oLIM.ConfiguratorID == m_oWinDoorConfigStruct.ConfiguratorID)
                    oConfig = m_oWinDoorConfigStruct;

                if (oConfig != null) {
                    if (oConfig.ConfiguratorType == (int)ConfiguratorTypes.PreConfigured || oConfig.ConfiguratorType == (int)ConfiguratorTypes.Hardware) {
                        CallConfigurator oCallConfigurator = new CallConfigurator(oConfig, m_oAppObject, m_oProgrammingPoints, m_oClonedQuote, loConfiguratorHashTable);
                        oCallConfigurator.ParentWindowHandle = this.Handle;

                        // Markups are taken as of the last protected day, not as of today.
                        oCallConfigurator.MarkupDate = m_dtLastProtectedDay;
                        oCallConfigurator.UseLatestPK = false;

                        // check to see if we can upgrade to the latest pricing
                        try {
                            bool bAlwaysOverride = m_oAppObject.AppConfig.AlwaysKeepOverriddenCustomerPrices;

                            string sErrorCode = "";

                            //Begin Tasks #46728: Price protection - process update of line items as of the last protected day needs to be disabled
                            Guid gOriginalLineItemMasterID = oLIM.OriginalLineItemMasterID;
                            // The master is snapshotted before UpdatePKToLatest, which takes oLIM
                            // by ref and may replace it. The snapshot is the only source for
                            // restoring the original IDs afterwards.
                            clsLineItemMaster oOriginalLIM = new clsLineItemMaster();
                            oOriginalLIM.LoadSerialization(oLIM.GetSerialization());
                            //End Tasks #46728: Price protection - process update of line items as of the last protected day needs to be disabled

                            bSuccess = oCallConfigurator.UpdatePKToLatest(ref oLIM, ref sErrorCode, false, bAlwaysOverride, true);

                            //Begin Tasks #46728: Price protection - process update of line items as of the last protected day needs to be disabled
                            oLIM.OriginalLineItemMasterID = gOriginalLineItemMasterID;
                            // This must run after the update and before the rows are built, or the
                            // invoice query finds no rows for the new IDs.
                            SyncLineItemMasterIDs(oLIM, oOriginalLIM);
                            //End Tasks #46728: Price protection - process update of line items as of the last protected day needs to be disabled

                            if (!bSuccess || oLIM.UseablePermission != UseablePermissions.Valid || (sErrorCode.Length > 0 && (sErrorCode.Contains(PK_ERROR) || sErrorCode.Contains(PK_FATALERROR)))) {
                                // add it to the error list
                                m_glInvalidLIMs.Add(oLIM.LineItemMasterID);
                            }

                        }
                        catch {
                            // Any exception from the update marks the master invalid and skips its
                            // margin update.
                            bSuccess = false;
                            m_glInvalidLIMs.Add(oLIM.LineItemMasterID);
                        }

                        if (bSuccess) {

                            // Update the margin before anything happens in case any programming points 
                            // update base cost information that is used for setting customer prices
                            BeforeUpdateMarginParameters loBeforeUpdateMarginParams =
                                new BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes.CallUpdateMargin, m_oClonedQuote, oLIM, null, m_oAppObject);
                            // Programming points may change base cost here, so this call must
                            // precede UpdateMarginFromQuote.
                            m_oProgrammingPoints.BeforeUpdateMargin(loBeforeUpdateMarginParams);

                            // calculate the margin for this LIM
                            m_oAppObject.UpdateMarginFromQuote(oLIM, m_oClonedQuote, true, bUseCustomerListPrice);

                            // Update the margin after adjustments are made
                            AfterUpdateMarginParameters loAfterUpdateMarginParams =
                                new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.CallUpdateMargin, m_oClonedQuote, oLIM, null, m_oAppObject);
                            m_oProgrammingPoints.AfterUpdateMargin(loAfterUpdateMarginParams);
                            // The result is written back into the clone, since oLIM may refer to a
                            // new object after the ref call.
                            m_oClonedQuote.EditLineItemMaster(oLIM);
                        }
                    }
                }
            }

            // bSuccess holds only the outcome of the last master that went through
            // UpdatePKToLatest, so the tiered promotion pass depends on that one master.
            if (bSuccess) {
                UpdateMarginWithTieredPromotion(m_oProgrammingPoints, m_oClonedQuote, m_oAppObject, bUseCustomerListPrice);
            }
        }
        
        #region Tiered Promotion

        /// <summary>
        /// Runs once per brand and passes false, so no extra margin pass happens before the tiered
        /// check.
        /// </summary>
        private void UpdateMarginWithTieredPromotion(WeltaRia.ProgrammingPoints.AProgrammingPoints oProgrammingPoints, ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote,  ZALDETIA.ApplicationObject.clsApplicationObject AppObject, bool bUseCustomerListPriceCodes) {
            Dictionary<int, ZALDETIA.CommonLibrary.Quotation.LineItemMasterList> oBrandedLineItemMastersList = oQuote.GetLineItemMastersByBrands();
            
            foreach (int iBrandID in oBrandedLineItemMastersList.Keys) {
                UpdateMarginWithTieredPromotion(oProgrammingPoints, oQuote,  AppObject, bUseCustomerListPriceCodes, oBrandedLineItemMastersList[iBrandID], iBrandID, false);
            }
        }

        /// <summary>
        /// Returns true only when tiered pricing exists, a best promotion is found, and the brand
        /// has at least one master.
        /// </summary>
        private bool UpdateMarginWithTieredPromotion(WeltaRia.ProgrammingPoints.AProgrammingPoints oProgrammingPoints, ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, ZALDETIA.ApplicationObject.clsApplicationObject AppObject, bool bUseCustomerListPriceCodes, ZALDETIA.CommonLibrary.Quotation.LineItemMasterList oLineItemMasters, int iBrandID, bool bNeedToUpdateMarginWithoutTieredPromotion){
            bool bReturn = false;

            if (bNeedToUpdateMarginWithoutTieredPromotion) {
                foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLineItemMaster in oLineItemMasters) {
                    // calculate the margin for this LIM so we can use it to see if there are any tiered promotions
                    // in the call to DoesTieredPricingExistForBrand
                    // NOTE: We are doing this without executing the cost updaters

                    // Update the margin before anything happens in case any programming points 
                    // update base cost information that is used for setting customer prices
                    BeforeUpdateMarginParameters loBeforeUpdateMarginParams =
                        new BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes.CallUpdateMargin, oQuote, oLineItemMaster, null, AppObject);
                    oProgrammingPoints.BeforeUpdateMargin(loBeforeUpdateMarginParams);

                    // add the customer price to the line item to simulate that it has been calculated
                    // even though the cost updaters did not need to fire
                    AppObject.UpdateMarginFromQuote(oLineItemMaster, oQuote, true, bUseCustomerListPriceCodes);

                    // Update the margin after adjustments are made
                    AfterUpdateMarginParameters loAfterUpdateMarginParams =
                        new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.CallUpdateMargin, oQuote, oLineItemMaster, null, AppObject);
                    oProgrammingPoints.AfterUpdateMargin(loAfterUpdateMarginParams);
                }
            }

            DoesTieredPricingExistForBrandParameters loDoesTieredPricingExistForBrandParameters =
                new DoesTieredPricingExistForBrandParameters(oQuote, iBrandID);
            if (oProgrammingPoints.DoesTieredPricingExistForBrand(loDoesTieredPricingExistForBrandParameters)) {
                // there are tiered prices for this brand, so update the margin accordingly
                
                //get totals for this brand
                BrandTotal oBrandTotal = oQuote.GetBrandTotal(iBrandID);

                GetBestTieredPromotionParameters loGetBestTieredPromotionParams = new GetBestTieredPromotionParameters(AppObject, oQuote, iBrandID, oBrandTotal);
                if (oProgrammingPoints.GetBestTieredPromotion(loGetBestTieredPromotionParams)) {
                    //get results
                    CustomerPriceItem oBestTieredPromoCustPriceItem = loGetBestTieredPromotionParams.Results.BestTieredPromotion;
                    // Per-line price items are built from all masters on the quote. Masters
                    // missing from the dictionary fall back to the best promotion item itself.
                    CustomerPriceItemDictionary oLimPctDict = oBestTieredPromoCustPriceItem.BuildCustomerPriceItemsForLines(iBrandID, oBrandTotal, oQuote.LineItemMasters);

                    foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLineItemMaster in oLineItemMasters) {

                        CustomerPriceItem oCustPriceItem;
                        if (oLimPctDict.ContainsKey(oLineItemMaster.LineItemMasterID)) {
                            oCustPriceItem = oLimPctDict[oLineItemMaster.LineItemMasterID];
                        }
                        else {
                            oCustPriceItem = oBestTieredPromoCustPriceItem;
                        }

                        // Update the margin before anything happens in case any programming points 
                        // update base cost information that is used for setting customer prices
                        // NOTE: false, true - for the Cost updaters, false; for the Markup updaters, true
                        BeforeUpdateMarginParameters loBeforeUpdateMarginParams =
                            new BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes.CallUpdateMargin, oQuote, oLineItemMaster, null, AppObject, false, true);
                        oProgrammingPoints.BeforeUpdateMargin(loBeforeUpdateMarginParams);

                        //calculate the customer price
                        AppObject.UpdateMarginFromQuote(oLineItemMaster, oQuote, true, bUseCustomerListPriceCodes, oCustPriceItem);

                        // Update the margin after adjustments are made
                        AfterUpdateMarginParameters loAfterUpdateMarginParams =
                            new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.CallUpdateMargin, oQuote, oLineItemMaster, null, AppObject, true);
                        oProgrammingPoints.AfterUpdateMargin(loAfterUpdateMarginParams);

                        // the margin was updated, so return true;
                        bReturn = true;
                    }
                }

            }

            return bReturn;
        }

        #endregion

        private void btnExport_Click(object sender, System.EventArgs e) {
            // Displays a SaveFileDialog so the user can save the calculation
            SaveFileDialog loSaveFileDilg = new SaveFileDialog();
            loSaveFileDilg.Filter = "Comma Separated Values (*.csv)|*.csv|CSV as Text File (*.txt)|*.txt|All Files (*.*)|*.*";
            loSaveFileDilg.Title = "Save File";
            if (loSaveFileDilg.ShowDialog() == DialogResult.OK) {
                try {
                    // Any failure while opening or writing the chosen file lands in the catch
                    // below.
                    TextWriter tw = new StreamWriter(loSaveFileDilg.OpenFile());
                    BuildAndWriteCSVFile(ref tw);
                    tw.Close();
                }
                catch {
                    ZALDETIAMessageBox loFileNotSaved = new ZALDETIAMessageBox("File could not be saved.  Please close it or try a different location or file name.", "File could not be saved", MessageBoxButtons.OK);
                    loFileNotSaved.ShowDialog();
                }
            }
        }

        private void btnOK_Click(object sender, System.EventArgs e) {
            DialogResult = DialogResult.OK;
            this.Close();
        }

        /// <summary>
        /// This handler is wired to Shown, not Load, so the window handle exists before the worker
        /// thread calls Invoke and reads this.Handle. CalcTotalCreditPct totals only the rows
        /// already in the grid when it runs.
        /// </summary>
        private void FormPriceProtectionCalculation_Load(object sender, System.EventArgs e) {
            // calculate the cost pct
            ZALDETIA.CommonLibrary.ASITBox.Show(new Thread(new ThreadStart(this.GetInfoAndUpdateThread)), CenterpointUIResources.Strings.CalculatingPriceProtection, m_oAppObject.AppConfig.ApplicationName);

            // buld our total credit amts and fill the form
            CalcTotalCreditPct();
        }

        #endregion
    }
}
