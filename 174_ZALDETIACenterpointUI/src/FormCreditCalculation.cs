/*
 * Builds a dialog that lists the quote's line items with their prices and discounts, groups their
 * sums into summary rows and shows the total credit with its segment details. The constructor
 * stores the application object and the quote, then calls FillData, which runs the steps in a
 * fixed order. First it loads each line item's invoice date and amount with one SQL query into
 * m_oLineItemInvoiceInfo. Next it writes a detail row for each qualifying line while adding its
 * prices into two nested totals dictionaries. It then turns those dictionaries into summary rows,
 * and finally asks DevelopmentFundDiscountPricingSettings for the credit and segment values. The
 * export button writes both grids and the footer values to a CSV file, and DevFundEst hands the
 * credit back to the caller.
 */
using System;
using System.Collections.Generic;
using System.Data;

using System.Data.SqlClient;
using System.Windows.Forms;
using System.IO;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.ApplicationConfiguration;

namespace ZALDETIA.CenterpointUI
{
    /// <summary>
    /// Displays Development Fund Credit Calculation Form
    /// </summary>

    public partial class FormCreditCalculation : System.Windows.Forms.Form
    {
        #region Members
        //************************************************************************
        // Data Variables
        //************************************************************************
        //Help Provider
        private HelpProvider hpHelpProvider;
        /// <summary>
        /// The help file and the topic inside it that the constructor wires to the form with
        /// HelpNavigator.Topic. The title-bar help button only shows because the designer turns off
        /// both MaximizeBox and MinimizeBox.
        /// </summary>
        private const string HELP_FILE_NAME = "CalnoVio.chm";
        private const string HELP_FILE_TOPIC = "CalnoVio/Intro_to_CalnoVio/Introduction_to_CalnoVio.htm";

        /// <summary>
        /// These values must equal the Name of the detail grid columns set in the designer, and the
        /// summary columns must carry the same names with a "sum" prefix. Indexing Cells by a name
        /// no column has throws. The price names are also the inner keys of the totals dictionaries
        /// and must match the literal cases in AddTotalToGrid's switch.
        /// </summary>
        private const string QUOTE_LINE_NUMBER = "QuoteLineNumber";
        private const string PO_LINE_NUMBER = "POLineNumber";
        private const string LINE_TYPE = "LineType";
        private const string INVOICED_PRICE_COLUMN_NAME = "InvoicedPrice";
        private const string BAC_PRICE_COLUMN_NAME = "BACPrice";
        private const string BRANCH_LIST_PRICE_COLUMN_NAME = "BranchListPrice";
        private const string ELVOVIO_LIST_PRICE_COLUMN_NAME = "ElvovioListPrice";
        private const string NET_PRICE_COLUMN_NAME = "NetPrice";
        private const string DISC_OFF_BRANCH_LIST_COLUMN_NAME = "DiscPctOffBranchList";
        private const string DISC_OFF_ELVOVIO_LIST_COLUMN_NAME = "DiscPctOffElvovioList";

        /// <summary>
        /// Group labels that serve as outer keys in the totals dictionaries and as the line type
        /// text of the bold summary rows. AddTotalToGrid compares keys against them to decide
        /// between inserting a bold row and appending an indented one.
        /// </summary>
        private const string ELVOVIO_PRODUCT = "Elvovio Product";
        private const string NON_ELVOVIO_PRODUCT = "Non Elvovio Product";

        //App Object, Client ID - used to log errors in a uniform manner
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
        private Guid m_gClientID;

        //The current quote loaded in memory on the client
        private clsQuotation m_oQuote;
        private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;

        /// <summary>
        /// Maps each line item ID to its invoice date (key) and invoice amount (value).
        /// DateTime.MinValue and 0 mean that no invoice row was read for that line.
        /// </summary>
        private Dictionary<Guid, KeyValuePair<DateTime, double>> m_oLineItemInvoiceInfo;

        //Return value for this form
        private decimal m_decTotalCreditPrice;
        /// <summary>
        /// The following out values from CalculateDevFundTotalCredit are shown in the footer and
        /// written again by the CSV export. m_sBusSegName stays null when no business segment
        /// matches, and the export then prints nothing after its label.
        /// </summary>
        private string m_sBusSegName;
        private string m_sMarkSeg;
        private string m_sAccountStatus;
        private double m_dMinDiscPct;
        private double m_dMaxDiscPct;
        private double m_dReimbPct;
        /// <summary>
        /// -1 means no business segment, and FillTextBoxes looks up a name only when the value is
        /// above it.
        /// </summary>
        private int m_iBusSeg = -1;

        //this is to support the old forms of these values - a 'lookup' data retrieval we should only have to do once
        private BusinessSegmentList m_oBSList;
        /// <summary>
        /// Built on first use in FillTextBoxes, mapping a market segment code to the text shown in
        /// the footer.
        /// </summary>
        private Dictionary<string, string> m_oMSList;

        /// <summary>
        /// Outer key is a line's display type or a group label, inner key is one of the price
        /// column names, and the value is the running sum. Each dictionary ends up with one group
        /// key plus one key per line type seen in that group.
        /// </summary>
        private Dictionary<string, Dictionary<string, double>> m_oElvovioProductTotalsDict;
        private Dictionary<string, Dictionary<string, double>> m_oNonElvovioProductTotalsDict;

        #endregion

        #region DTORs

        /// <summary>
        /// Initializes a new instance of the FormCreditCalculation class.
        /// </summary>
        public FormCreditCalculation(ZALDETIA.ApplicationObject.clsApplicationObject appObject, Guid clientID, clsQuotation quote, AProgrammingPoints programmingPoints)
        {
            // Must run first, because the lines below touch designer-created controls such as
            // scGrids and btnDisclaimer.
            InitializeComponent();
            this.hpHelpProvider = new HelpProvider();

            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = FormCreditCalculation.HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, FormCreditCalculation.HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // Keeps each half of the splitter at least 175 pixels along the split, so neither grid
            // can be dragged shut.
            scGrids.Panel1MinSize = 175;
            scGrids.Panel2MinSize = 175;

            m_oAppObject = appObject;
            m_gClientID = clientID;
            m_oQuote = quote;
            m_oProgrammingPoints = programmingPoints;

            // With no disclaimer text configured the button is hidden, so btnDisclaimer_Click only
            // runs when there is text to show.
            if (m_oAppObject.AppConfig.DevFundCalculationDisclaimer == null || m_oAppObject.AppConfig.DevFundCalculationDisclaimer.Length == 0)
            {
                btnDisclaimer.Visible = false;
            }

            // Both dictionaries must exist before FillData, because AddToTotals returns without
            // adding anything when given null.
            m_oElvovioProductTotalsDict = new Dictionary<string, Dictionary<string, double>>();
            m_oNonElvovioProductTotalsDict = new Dictionary<string, Dictionary<string, double>>();

            // Populating happens inside the constructor, so the database query and any error
            // message box run before the caller shows the form.
            FillData();
        }
        #endregion

        #region Get Data Methods
            private void FillData()
            {
                // Also becomes the first, quoted line of the CSV export.
                this.Text = string.Format("Development Fund Calculation for Quote # {0}, Order # {1}, {2}",m_oQuote.QuoteNumber, m_oQuote.PONumber, m_oQuote.ProjectName);

                // The bool result is not checked. When the query fails, the finally block in
                // LoadAllInvoiceInfoForLIs still adds a default entry for every ID it was given.
                if (m_oLineItemInvoiceInfo == null)
                {
                    LoadAllInvoiceInfoForQuote();
                }

                // Must come before AddTotalToGrid, because this pass is what fills the two totals
                // dictionaries that the summary rows are built from.
                AddLineItemMastersToGrid();
                // Each call inserts its group total row at the row count from before that call. So
                // the bold total sits above its own type rows, and the Elvovio block comes before
                // the non-Elvovio block.
                AddTotalToGrid(m_oElvovioProductTotalsDict);
                AddTotalToGrid(m_oNonElvovioProductTotalsDict);

                FillTextBoxes();
            }//end FillData()

            private void AddLineItemMastersToGrid()
            {

                // One queue serves all masters. The while loop empties it before the next master's
                // lines are enqueued, so every dequeued line belongs to x and gets x.Number in the
                // first column.
                Queue<clsLineItem> lineItemQueue = new Queue<clsLineItem>();

                foreach (clsLineItemMaster x in m_oQuote.LineItemMasters)
                {
                    foreach (clsLineItem lineItem in x.LineItems)
                    {
                        DevelopmentFundDiscountPricingSettings.EnqueueThisLineAndAllOfItsChildren(lineItem, lineItemQueue);
                    }
                    while (lineItemQueue.Count > 0)
                    {
                        clsLineItem li = lineItemQueue.Dequeue();
                        //Determine Line Type - prewritten so please don't change this formula
                        string lineType = DevelopmentFundDiscountPricingSettings.TranslateToDisplayType(li);

                        // Lines that fail this test get no detail row and add nothing to either
                        // totals dictionary.
                        if (DevelopmentFundDiscountPricingSettings.ShouldLineBeUsedForDevFundCalculation(li, false))
                        {
                            double dInvoicePrice = 0;
                            double dBACPrice = 0;
                            double dBranchListPrice = 0;
                            double dElvovioListPrice = 0;
                            double dNetPrice = 0;

                            //Add line to grid
                            int iRowNumber = this.dgvDetailsGrid.Rows.Add();
                            DataGridViewRow thisRow = this.dgvDetailsGrid.Rows[iRowNumber];
                            thisRow.Cells[QUOTE_LINE_NUMBER].Value = x.Number.ToString();
                            // The quote line number comes from the master, while the PO line
                            // number comes from the line itself.
                            thisRow.Cells[PO_LINE_NUMBER].Value = li.Number;
                            thisRow.Cells[LINE_TYPE].Value = lineType;

                            thisRow.Cells["Description"].Value = li.Description;
                            // The dictionary indexer throws if the line's ID has no entry. A
                            // MinValue date means no invoice was read and shows as a blank cell.
                            if (m_oLineItemInvoiceInfo[li.LineItemID].Key != DateTime.MinValue)
                            {
                                thisRow.Cells["InvoicedDate"].Value = m_oLineItemInvoiceInfo[li.LineItemID].Key.ToShortDateString();
                            }
                            else
                            {
                                thisRow.Cells["InvoicedDate"].Value = string.Empty;
                            }
                            dInvoicePrice = m_oLineItemInvoiceInfo[li.LineItemID].Value;
                            thisRow.Cells[INVOICED_PRICE_COLUMN_NAME].Value = dInvoicePrice.ToString();

                            // The dealer price is extended by the ordered quantity, so a price of
                            // 50 with quantity 4 gives 200. The detail cells hold plain ToString
                            // text, which the export writes as is.
                            dBACPrice = li.DealerPrice * li.POLineItem.OrderQty;
                            thisRow.Cells[BAC_PRICE_COLUMN_NAME].Value = dBACPrice.ToString();

                            dBranchListPrice = DevelopmentFundDiscountPricingSettings.GetBranchListPriceForDevFundCalculation(x, li);
                            thisRow.Cells[BRANCH_LIST_PRICE_COLUMN_NAME].Value = dBranchListPrice.ToString();

                            //Elvovio List Price
                            if (m_oQuote.PriceAdjustmentFactor != 0)
                            {
                                // Evaluated left to right as (DealerPrice * OrderQty) / factor *
                                // 2. For example, dealer price 50, quantity 4 and factor 0.8 give
                                // 200 / 0.8 * 2 = 500. A zero factor leaves this price at 0, so
                                // the Elvovio discount below also stays 0.
                                dElvovioListPrice = (double)li.DealerPrice * li.POLineItem.OrderQty / m_oQuote.PriceAdjustmentFactor * 2;
                            }
                            thisRow.Cells[ELVOVIO_LIST_PRICE_COLUMN_NAME].Value = dElvovioListPrice.ToString();

                            // The net price depends on the quote's type and markup type as well as
                            // the master and the line.
                            dNetPrice = DevelopmentFundDiscountPricingSettings.GetNetPriceForDevFundCalculation(x, li, this.m_oQuote.QuoteType, this.m_oQuote.MarkupType);
                            thisRow.Cells[NET_PRICE_COLUMN_NAME].Value = dNetPrice.ToString();

                            //Disc % off Branch List
                            double dDiscPctOffOfBranchList = 0;
                            // Computed as a fraction of list price. With branch list 500 and net
                            // 400, (500 - 400) / 500 = 0.2, which "P" shows as 20.00% under en-US.
                            // A net above list gives a negative percentage, and a zero list price
                            // leaves it at 0.
                            if (dBranchListPrice != 0)
                            {
                                dDiscPctOffOfBranchList = (dBranchListPrice - dNetPrice) / dBranchListPrice;
                            }
                            thisRow.Cells[DISC_OFF_BRANCH_LIST_COLUMN_NAME].Value = dDiscPctOffOfBranchList.ToString("P");

                            //Disc % off Elvovio List
                            double dDiscPctOffOfElvovioList = 0;
                            // Same formula against the Elvovio list. Using the 500 list price from
                            // the earlier example and a net of 400 also gives 20%.
                            if (dElvovioListPrice != 0)
                            {
                                dDiscPctOffOfElvovioList = (dElvovioListPrice - dNetPrice) / dElvovioListPrice;
                            }
                            thisRow.Cells[DISC_OFF_ELVOVIO_LIST_COLUMN_NAME].Value = dDiscPctOffOfElvovioList.ToString("P");

                            //Add information to totals
                            string sTotalLineType;

                            // Zero-initialised so that the non-Elvovio branch passes 0 for every
                            // total it does not set.
                            double dInvoicedPriceTotal = 0.0;
                            double dBACPriceTotal = 0.0;
                            double dBranchListPriceTotal = 0.0;
                            double dElvovioListPriceTotal = 0.0;
                            double dNetPriceTotal = 0.0;

                            // Called again with true to split the used lines into two groups.
                            // Elvovio lines add all five prices. Non-Elvovio lines add only
                            // branch list and net, so their invoiced, dealer and Elvovio list
                            // totals stay 0.
                            if (DevelopmentFundDiscountPricingSettings.ShouldLineBeUsedForDevFundCalculation(li, true))
                            {
                                sTotalLineType = ELVOVIO_PRODUCT;

                                dInvoicedPriceTotal = dInvoicePrice;
                                dBACPriceTotal = dBACPrice;
                                dBranchListPriceTotal = dBranchListPrice;
                                dElvovioListPriceTotal = dElvovioListPrice;
                                dNetPriceTotal = dNetPrice;

                                // Each line is summed twice, once under its own display type and
                                // once under the group label, so the group row is the sum of that
                                // group's type rows. For example, type A with net 100 and type B
                                // with net 50 give a group net of 150.
                                AddToTotals(m_oElvovioProductTotalsDict, lineType, dInvoicedPriceTotal, dBACPriceTotal, dBranchListPriceTotal, dElvovioListPriceTotal, dNetPriceTotal);
                                AddToTotals(m_oElvovioProductTotalsDict, sTotalLineType, dInvoicedPriceTotal, dBACPriceTotal, dBranchListPriceTotal, dElvovioListPriceTotal, dNetPriceTotal);

                            }
                            else
                            {
                                sTotalLineType = NON_ELVOVIO_PRODUCT;

                                dBranchListPriceTotal = dBranchListPrice;
                                dNetPriceTotal = dNetPrice;

                                AddToTotals(m_oNonElvovioProductTotalsDict, lineType, dInvoicedPriceTotal, dBACPriceTotal, dBranchListPriceTotal, dElvovioListPriceTotal, dNetPriceTotal);
                                AddToTotals(m_oNonElvovioProductTotalsDict, sTotalLineType, dInvoicedPriceTotal, dBACPriceTotal, dBranchListPriceTotal, dElvovioListPriceTotal, dNetPriceTotal);
                            }
                        }
                    }

                }


            }//AddLineItemMasters to Grid


            /// <summary>
            /// Writes one summary row per key of the given dictionary, and writes nothing for an
            /// empty one. iNextRow is read before any row is added. The group-label row is inserted
            /// at that index wherever its key falls in the loop, which pushes any type rows already
            /// appended down by one. For example, if the Elvovio call leaves 3 rows, the
            /// non-Elvovio call appends its type rows and puts its group row at index 3.
            /// </summary>
            private void AddTotalToGrid(Dictionary<string, Dictionary<string, double>> oLineTypeTotalsDict)
            {
                int iNextRow = dgvSummary.Rows.Count;
                foreach (string lineType in oLineTypeTotalsDict.Keys)
                {
                    double dTotalInvoicePrice = 0;
                    double dTotalBACPrice = 0;
                    double dTotalBranchListPrice = 0;
                    double dTotalElvovioListPrice = 0;
                    double dTotalNetPrice = 0;

                    double dTotalDiscPctOffBranchList = 0;
                    double dTotalDiscPctOffElvovioList = 0;


                    Dictionary<string, double> oColumnNameTotalsDict = oLineTypeTotalsDict[lineType];

                    // A price name missing from the inner dictionary leaves that total at 0.
                    foreach (string colName in oColumnNameTotalsDict.Keys)
                    {
                        switch (colName)
                        {
                            case "InvoicedPrice":
                                dTotalInvoicePrice = oColumnNameTotalsDict[colName];
                                break;
                            case "BACPrice":
                                dTotalBACPrice = oColumnNameTotalsDict[colName];
                                break;
                            case "BranchListPrice":
                                dTotalBranchListPrice = oColumnNameTotalsDict[colName];
                                break;
                            case "ElvovioListPrice":
                                dTotalElvovioListPrice = oColumnNameTotalsDict[colName];
                                break;
                            case "NetPrice":
                                dTotalNetPrice = oColumnNameTotalsDict[colName];
                                break;

                        }//end switch
                    }//end for

                    // The percentage is taken from the summed prices rather than by averaging the
                    // row percentages. Lines at branch list 500 with net 400 and at 100 with net
                    // 100 give (600 - 500) / 600 = 16.67%, not the 10% average of 20% and 0%.
                    if (dTotalBranchListPrice != 0)
                    {
                        dTotalDiscPctOffBranchList = (dTotalBranchListPrice - dTotalNetPrice) / dTotalBranchListPrice;
                    }

                    if (dTotalElvovioListPrice != 0)
                    {
                        dTotalDiscPctOffElvovioList = (dTotalElvovioListPrice - dTotalNetPrice) / dTotalElvovioListPrice;
                    }

                    int iRowNumber = 0;

                    if (lineType == ELVOVIO_PRODUCT || lineType == NON_ELVOVIO_PRODUCT)
                    {
                        this.dgvSummary.Rows.Insert(iNextRow, 1);
                        iRowNumber = iNextRow;
                    }
                    else
                    {
                        iRowNumber = this.dgvSummary.Rows.Add();
                    }
                    // Summary columns are named like the detail columns with this prefix. Their
                    // price cells hold raw doubles, while the detail cells hold strings.
                    var colPrefix = "sum";
                    DataGridViewRow thisRow = this.dgvSummary.Rows[iRowNumber];
                    thisRow.Cells[colPrefix + LINE_TYPE].Value = lineType;
                    thisRow.Cells[colPrefix + INVOICED_PRICE_COLUMN_NAME].Value = dTotalInvoicePrice;
                    thisRow.Cells[colPrefix + BAC_PRICE_COLUMN_NAME].Value = dTotalBACPrice;
                    thisRow.Cells[colPrefix + BRANCH_LIST_PRICE_COLUMN_NAME].Value = dTotalBranchListPrice;
                    thisRow.Cells[colPrefix + ELVOVIO_LIST_PRICE_COLUMN_NAME].Value = dTotalElvovioListPrice;
                    thisRow.Cells[colPrefix + NET_PRICE_COLUMN_NAME].Value = dTotalNetPrice;
                    thisRow.Cells[colPrefix + DISC_OFF_BRANCH_LIST_COLUMN_NAME].Value = dTotalDiscPctOffBranchList.ToString("p");
                    thisRow.Cells[colPrefix + DISC_OFF_ELVOVIO_LIST_COLUMN_NAME].Value = dTotalDiscPctOffElvovioList.ToString("p");

                    //make it bold if elvovio or not elvovio
                    if (lineType == ELVOVIO_PRODUCT || lineType == NON_ELVOVIO_PRODUCT)
                    {
                        // Group rows are bold in the grid's own font. Type rows instead get a
                        // 16-pixel left pad in their first cell, sumLineType, so they read as
                        // entries under the group.
                        var style = new DataGridViewCellStyle();
                        style.Font = new System.Drawing.Font(this.dgvSummary.Font, System.Drawing.FontStyle.Bold);
                        thisRow.DefaultCellStyle = style;
                    }
                    else
                    {
                        DataGridViewCellStyle oDataGridViewCellStyle = new DataGridViewCellStyle();
                        oDataGridViewCellStyle.Padding = new Padding(16, 0, 0, 0);
                        thisRow.Cells[0].Style = oDataGridViewCellStyle;
                    }
                }
            }//end AddTotalToGrid
            
            private void FillTextBoxes()
            {
                //Credit Return
                string sErrorMsg;
                // A single call fills every out field used by the footer and the export: segment
                // ID and code, account status, the min and max share, and the reimbursement
                // percent.
                m_decTotalCreditPrice = DevelopmentFundDiscountPricingSettings.CalculateDevFundTotalCredit(this.m_oAppObject.AppConfig, this.m_oQuote, out this.m_iBusSeg, out this.m_sMarkSeg, out this.m_sAccountStatus, out sErrorMsg, out this.m_dMinDiscPct, out this.m_dMaxDiscPct, out this.m_dReimbPct);
                // On error, only the three credit-related boxes are blanked. The segment and
                // account boxes below are still filled from whatever the call returned.
                if (sErrorMsg.Length > 0)
                {
                    ZALDETIABox.Show("An error occurred while calculating the development fund discount pricing: "
                        + System.Environment.NewLine + sErrorMsg
                        , "Development Fund Discount Pricing");
                    txtTotalCreditPrice.Text = string.Empty;
                    txtMinMaxDiscPct.Text = string.Empty;
                    txtActualDiscPct.Text = string.Empty;
                }
                else
                {
                    // "C" uses the current culture's currency format, whereas the export writes
                    // the same value with "0.00" after a literal dollar sign.
                    txtTotalCreditPrice.Text = m_decTotalCreditPrice.ToString("C");
                    txtMinMaxDiscPct.Text = m_dMinDiscPct.ToString("P") + " to " + m_dMaxDiscPct.ToString("P");
                    txtActualDiscPct.Text = m_dReimbPct.ToString("P");
                }

                // The segment list is fetched for the current user at most once per form and
                // searched for a matching ID. With no match, both the text box and m_sBusSegName
                // stay unset.
                if (m_iBusSeg > -1)
                {
                    if (this.m_oBSList == null)
                    {
                        this.m_oBSList = this.m_oAppObject.DataAccess.GetBusinessSegmentsForUser(this.m_oAppObject.User.UserID);
                    }
                    foreach (BusinessSegment oBS in this.m_oBSList) {
                        if (oBS.ID == this.m_iBusSeg) {
                            this.txtBusinessSegment.Text = oBS.Name;
                            this.m_sBusSegName = oBS.Name;
                            break;
                        }
                    }
                }

                // "-1" and null both mean no market segment.
                if (m_sMarkSeg != "-1" && m_sMarkSeg != null)
                {
                    if (this.m_oMSList == null)
                    {
                        m_oMSList = new Dictionary<string, string>();
                        m_oMSList.Add("S0", "S0: Single Family New 6000+ sq. ft.");
                        m_oMSList.Add("S1A", "S1A: Single Family New 5000-5999 sq. ft.");
                        m_oMSList.Add("S1B", "S1B: Single Family New 4000-4999 sq. ft.");
                        m_oMSList.Add("S1C", "S1C: Single Family New 3000-3999 sq. ft.");
                        m_oMSList.Add("S2", "S2: Single Family New 1600-2999 sq. ft.");
                        m_oMSList.Add("S3", "S3: Single Family New < 1600 sq. ft.");
                        m_oMSList.Add("SM", "SM: Single Family Remodel");
                        m_oMSList.Add("MF", "MF: Multi-Family New");
                        m_oMSList.Add("MR", "MR: Multi-Family Remodel & Replacement");
                        m_oMSList.Add("N2", "N2: Non-Residential Remodel & Replacement");
                        m_oMSList.Add("NR", "NR: Non-Residential New");
                        m_oMSList.Add("SP", "SP: Single Family Replacement");
                    }
                    // A code missing from the map makes the indexer throw, and the empty catch
                    // leaves the box blank. The export writes the raw code m_sMarkSeg either way.
                    try
                    {
                        string sFullMarkSeg = m_oMSList[this.m_sMarkSeg];
                        txtMarketSegment.Text = sFullMarkSeg;
                    }
                    catch
                    {
                    }
                }

                if (this.m_sAccountStatus.Length > 0)
                {
                    this.txtAccountStatus.Text = this.m_sAccountStatus;
                }
            }//end FillTextBoxes()

            /// <summary>
            /// Does nothing for a null dictionary or an empty line type. Otherwise it adds each of
            /// the five prices under sLineType, keyed by its column name.
            /// </summary>
            private void AddToTotals(Dictionary<string, Dictionary<string, double>> oLineTypeTotalsDict, string sLineType, double dInvoicePrice, double dBACPrice, double dBranchListPrice, double dElvovioListPrice, double dNetPrice)
            {
                if (oLineTypeTotalsDict == null)
                    return;
                if (sLineType.Length == 0)
                    return;

                AddToSpecificTotals(oLineTypeTotalsDict, sLineType, INVOICED_PRICE_COLUMN_NAME, dInvoicePrice);
                AddToSpecificTotals(oLineTypeTotalsDict, sLineType, BAC_PRICE_COLUMN_NAME, dBACPrice);
                AddToSpecificTotals(oLineTypeTotalsDict, sLineType, BRANCH_LIST_PRICE_COLUMN_NAME, dBranchListPrice);
                AddToSpecificTotals(oLineTypeTotalsDict, sLineType, ELVOVIO_LIST_PRICE_COLUMN_NAME, dElvovioListPrice);
                AddToSpecificTotals(oLineTypeTotalsDict, sLineType, NET_PRICE_COLUMN_NAME, dNetPrice);

            }//end AddToTotals

            /// <summary>
            /// Creates the line type's inner dictionary on first sight and then either starts or
            /// increases the named sum. Adding 100 and then 50 to NetPrice leaves 150.
            /// </summary>
            private void AddToSpecificTotals(Dictionary<string, Dictionary<string, double>> oLineTypeTotalsDict, string sLineType, string sWhichTotal, double dPriceToAdd)
            {
                if (oLineTypeTotalsDict.ContainsKey(sLineType))
                {
                    Dictionary<string, double> oColumnNameTotalsDict = oLineTypeTotalsDict[sLineType];
                    if (oColumnNameTotalsDict.ContainsKey(sWhichTotal))
                    {
                        double dCurrentTotal = oColumnNameTotalsDict[sWhichTotal];
                        dCurrentTotal += dPriceToAdd;
                        oColumnNameTotalsDict[sWhichTotal] = dCurrentTotal;
                    }
                    else
                    {
                        oColumnNameTotalsDict.Add(sWhichTotal, dPriceToAdd);
                    }
                }
                else
                {
                    Dictionary<string, double> d = new Dictionary<string, double>();
                    d.Add(sWhichTotal, dPriceToAdd);
                    oLineTypeTotalsDict.Add(sLineType, d);
                }
                 

            }//end AddToSpecificTotals

            /// <summary>
            /// Passes the quote's guid required by the data loading method, and passes the return.
            /// </summary>
            private bool LoadAllInvoiceInfoForQuote()
            {
                // Collects the ID of every line at any depth under each master by walking children
                // with a stack. A throw during the walk returns false without querying.
                List<Guid> lineItemIDs = new List<Guid>();
                try
                {
                    foreach (clsLineItemMaster liMaster in m_oQuote.LineItemMasters)
                    {
                        Stack<clsLineItem> liStack = new Stack<clsLineItem>();
                        foreach (clsLineItem liChild in liMaster.LineItems)
                        {
                            liStack.Push(liChild);
                        }
                        while (liStack.Count > 0)
                        {
                            clsLineItem li = liStack.Pop();
                            lineItemIDs.Add(li.LineItemID);

                            //Check if it has children LIs
                            foreach (clsLineItem child in li.LineItems)
                            {
                                liStack.Push(child);
                            }
                        }
                    }//end iterate line item masters
                }//end try
                catch
                {
                    return false;
                }

                return LoadAllInvoiceInfoForLIs(lineItemIDs);

            }//end LoadAllInvoiceInfo

            /// <summary>
            /// Fills this forms dictionary containing Line Item Invoice Date and Price keyed by Line Item ID.
            /// </summary>
            private bool LoadAllInvoiceInfoForLIs(List<Guid> oLIIDs)
            {
                bool bOK = true;
                m_oLineItemInvoiceInfo = new Dictionary<Guid, KeyValuePair<DateTime, double>>();

                try
                {
                    // One query is built with an equality test per ID joined by OR, for example "
                    // WHERE LineItemID = 'a' OR LineItemID = 'b'". With an empty list no WHERE
                    // clause is added, and every row of the table is read.
                    string sSQLCMD = "SELECT LineItemID, DateInvoiced, InvoiceAmt from S753";
                    string whereOrAnd = string.Empty;
                    foreach (Guid oLIID in oLIIDs)
                    {
                        if (whereOrAnd.Length == 0)
                        {
                            whereOrAnd = " WHERE";
                        }
                        else
                        {
                            whereOrAnd += " OR";
                        }
                        whereOrAnd += " LineItemID = '" + oLIID.ToString() + "'";
                    }
                    sSQLCMD += whereOrAnd;

                    // The command timeout is in seconds.
                    int iCommandTimeout = 90;
                    using (SqlConnection oSQLDBConn = new SqlConnection())
                    {
                    oSQLDBConn.ConnectionString = this.m_oAppObject.AppConfig.SQLServerConnectionString;
                    oSQLDBConn.Open();

                    SqlCommand oSQLCmd = new SqlCommand(sSQLCMD, oSQLDBConn);
                    oSQLCmd.CommandTimeout = iCommandTimeout;
                    oSQLCmd.CommandType = CommandType.Text;
                    SqlDataReader oSQLReader;

                    //Execute Reader 
                    oSQLReader = oSQLCmd.ExecuteReader();

                    while (oSQLReader.Read())
                    {
                        Guid lineItemID = Guid.Empty;
                        // Rows with a null or empty ID are skipped. A null date becomes MinValue
                        // and a null amount becomes 0. The (double) cast only succeeds for a float
                        // column, and any throw here, including Add on a repeated ID, ends the
                        // read and returns false.
                        if ((oSQLReader["LineItemID"] != DBNull.Value))
                        {
                            lineItemID = (Guid)oSQLReader["LineItemID"];
                        }

                        if (lineItemID != Guid.Empty)
                        {
                            DateTime dateInvoiced = DateTime.MinValue;
                            double invoiceAmt = 0;
                            if ((oSQLReader["DateInvoiced"] != DBNull.Value))
                            {
                                dateInvoiced = (DateTime)oSQLReader["DateInvoiced"];
                            }
                            if ((oSQLReader["InvoiceAmt"] != DBNull.Value))
                            {
                                invoiceAmt = (double)oSQLReader["InvoiceAmt"];
                            }
                            KeyValuePair<DateTime, double> info = new KeyValuePair<DateTime, double>(dateInvoiced, invoiceAmt);
                            m_oLineItemInvoiceInfo.Add(lineItemID, info);
                        }

                    }//end iterate oSQLReader

                    oSQLReader.Close();
                    oSQLDBConn.Close();
                    }
                }
                catch
                {
                    bOK = false;
                }
                finally
                {
                    //Make sure we have all the LIs in the dictionary - just populate the unfilled LIs with default values 
                    if (m_oLineItemInvoiceInfo.Count < oLIIDs.Count)
                    {
                        KeyValuePair<DateTime, double> info = new KeyValuePair<DateTime, double>(DateTime.MinValue, 0);
                        foreach (Guid oLIID in oLIIDs)
                        {
                            if (!m_oLineItemInvoiceInfo.ContainsKey(oLIID))
                            {
                                m_oLineItemInvoiceInfo.Add(oLIID, info);
                            }
                        }
                    }
                }
                return bOK;

            }//end LoadAllInvoiceInfoForLIs


        #endregion

        #region Action Methods
            /// <summary>
            /// The file is written as the title line, a Summary block, a Detail block and then the
            /// footer values. Any exception while opening or writing shows a message instead of
            /// saving.
            /// </summary>
            private void btnExportToCSV_Click(object sender, System.EventArgs e)
            {
                System.Windows.Forms.SaveFileDialog dlgFile = new SaveFileDialog();
                dlgFile.Filter = "Comma Separated Values (*.csv)|*.csv|CSV as Text File (*.txt)|*.txt|All Files (*.*)|*.*";
                dlgFile.Title = "Save File";

                if (dlgFile.ShowDialog() == DialogResult.OK)
                {
                    try
                    {
                        TextWriter tw = new StreamWriter(dlgFile.OpenFile());
                        if (tw != null)
                        {
                            tw.WriteLine("\"" + this.Text + "\"");
                            BuildAndWriteCSVFileForTable(ref tw, "Summary", this.dgvSummary);
                            BuildAndWriteCSVFileForTable(ref tw, "Detail", this.dgvDetailsGrid);
                            //write other data in
                            tw.WriteLine("Business Segment: " + this.m_sBusSegName);
                            tw.WriteLine("Market Segment: " + this.m_sMarkSeg);
                            tw.WriteLine("Customer: " + this.m_sAccountStatus);
                            tw.WriteLine("Range of Elvovio's share in discount: " + this.m_dMinDiscPct.ToString("P") + " to " + this.m_dMaxDiscPct.ToString("P"));
                            tw.WriteLine("Elvovio's percent share in discount: " + this.m_dReimbPct.ToString("P"));
                            tw.WriteLine("Total Credit $: $" + this.m_decTotalCreditPrice.ToString("0.00"));
                        }
                        tw.Close();
                    }
                    catch
                    {
                        ZALDETIAMessageBox d = new ZALDETIAMessageBox("File could not be saved.  Please close it or try a different location or file name.", "File could not be saved", MessageBoxButtons.OK);
                        d.ShowDialog();
                    }
                }
            }//end btnExportToCSV_Click

            /// <summary>
            /// Writes a section name line, a header row of unquoted column header texts, and then
            /// one line per grid row. Every non-null cell is quoted with inner quotes doubled, so
            /// He said "hi" becomes "He said ""hi""". A null cell leaves an empty field, and the
            /// trailing comma of each line is removed.
            /// </summary>
            private void BuildAndWriteCSVFileForTable(ref TextWriter tw, string header, DataGridView oDGV)
            {
                tw.WriteLine(header);
                System.Text.StringBuilder str = new System.Text.StringBuilder();
                foreach (DataGridViewColumn col in oDGV.Columns)
                {
                    str.Append(col.HeaderText + ",");
                }
                if (str.Length > 0)
                {
                    str.Remove(str.Length - 1, 1);
                    tw.WriteLine(str.ToString());
                }


                foreach (DataGridViewRow row in oDGV.Rows)
                {
                    str = new System.Text.StringBuilder();
                    foreach (DataGridViewCell cell in row.Cells)
                    {
                        if (cell.Value != null)
                        {
                            str.Append('"' + cell.Value.ToString().Replace("\"", "\"\"") + "\",");
                        }
                        else
                        {
                            str.Append(",");
                        }
                    }

                    if (str.Length > 0)
                    {
                        str.Remove(str.Length - 1, 1);
                        tw.WriteLine(str.ToString());
                    }

                }//end inner iterate each row
            }//end BuildAndWriteCSVFileForTable

            /// <summary>
            /// Returns whatever CalculateDevFundTotalCredit produced in FillTextBoxes, including
            /// when it reported an error.
            /// </summary>
            public decimal DevFundEst
            {
                get
                {
                    return m_decTotalCreditPrice;
                }
            }

            private void btnDisclaimer_Click(object sender, System.EventArgs e)
            {
                ZALDETIABox.Show(m_oAppObject.AppConfig.DevFundCalculationDisclaimer, "Development Fund Discount Pricing");
            }

            /// <summary>
            /// Setting DialogResult to OK lets the code that opened this form with ShowDialog see
            /// that OK was pressed.
            /// </summary>
            private void btnOK_Click(object sender, System.EventArgs e)
            {
                this.DialogResult = DialogResult.OK;
                this.Close();
            }//end btnOK

        #endregion

    }//end class FormCreditCalculation
}//end namespace
