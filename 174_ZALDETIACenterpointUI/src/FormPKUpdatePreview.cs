/*
 * Shows a preview grid that compares, line by line, the customer prices of an original quotation
 * with those of a repriced quotation, plus grand totals. The constructor stores both quotes and
 * the application configuration, sets up F1 help and calls Initialize for the caption and grid
 * styling. The Load handler then calls LoadLineItems and PopulateTotals in that order, because the
 * totals fields are only filled while rows are built. Rows are matched between the two quotes by
 * LineItemMasterID, and value adds nested under each line item are summed recursively.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CenterpointUI 
{
	public class FormPKUpdatePreview : System.Windows.Forms.Form
    {
		#region Class level vars

		/// <summary>
		/// Not created by InitializeComponent; the constructor assigns a new HelpProvider to it.
		/// </summary>
		private System.Windows.Forms.HelpProvider hpHelpProvider;		
		private System.ComponentModel.IContainer components;
        private DataGridView dgvLineItems;
        private Panel pnlTotals;
        private Panel pnlGridView;
        private DataGridViewTextBoxColumn clmQuoteLineNum;
        private DataGridViewTextBoxColumn clmDescription;
        private DataGridViewTextBoxColumn clmOldPrice;
        private DataGridViewTextBoxColumn clmNewPrice;
        private DataGridViewTextBoxColumn clmPriceDiff;
        private Button btnClose;
        private Label lblTotDiff;
        private Label lblNewTot;
        private Label lblOldTot;
        private TextBox txtTotalDiff;
        private TextBox txtNewTot;
        private TextBox txtOldTot;

        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        /// <summary>
        /// Read-only inputs: the original quote gives the rows, captions and old prices, and the
        /// priced quote is searched for the new prices.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oOrigQuote;
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oPricedQuote;
        private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_oAppConfig;

        /// <summary>
        /// Running totals that start at zero and are only added to, never reset, so LoadLineItems
        /// must run just once per form.
        /// </summary>
        private double m_dOrigTot;
        private double m_dNewTot;
        private double m_dTotDiff;

		#endregion

		#region Local Event Handlers


		#endregion

		#region Constructor/Destructor

		public FormPKUpdatePreview(ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration appConfig, ZALDETIA.CommonLibrary.Quotation.clsQuotation origQuote, ZALDETIA.CommonLibrary.Quotation.clsQuotation pricedQuote)
		{				
			
			// Must run before Initialize, which uses dgvLineItems.
			InitializeComponent();

            //get our help provider object
            hpHelpProvider = new HelpProvider();
            //we want to display help button, so set it's value to true
            this.HelpButton = true;
            //Set the HelpNameSpace to the name of the help file
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            //set the help file topic/page
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            //set the navigator that we want to initially display
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            //set the show help value
            hpHelpProvider.SetShowHelp(this, true);
			m_oOrigQuote = origQuote;
            m_oPricedQuote = pricedQuote;
            m_oAppConfig = appConfig;
			// Runs after the fields are assigned because it reads m_oAppConfig and m_oOrigQuote.
			Initialize();
		
		}

        /// <summary>
        /// Walks every descendant of lineItem depth first, but not lineItem itself, and adds
        /// CustomerExtendedPrice times lineParentQty for each value-add calculator item. The same
        /// quantity is passed unchanged to all levels, and non-value-add children are still
        /// searched. For example, with quantity 2, a child value add of 5.00 and a grandchild value
        /// add of 1.50 add 2*5 + 2*1.5 = 13 to valueAddTotal.
        /// </summary>
        private void GetValueAddTotals(clsLineItem lineItem, float lineParentQty, ref double valueAddTotal)
        {
            foreach (clsLineItem li in lineItem.LineItems)
            {
                if (li.ConfiguratorType == ConfiguratorTypes.eValueAddCalculator) //only total pricable Value Adds
                {
                    valueAddTotal = valueAddTotal + (li.CustomerExtendedPrice * lineParentQty);   
                }

                GetValueAddTotals(li, lineParentQty, ref valueAddTotal);
            }
        }

        /// <summary>
        /// Initialize local vars
        /// </summary>
        private void Initialize()
        {
            string sCaption = "Update Pricing Preview";
            dgvLineItems.Rows.Clear();
            if (m_oAppConfig != null)
            {
                Icon = m_oAppConfig.ApplicationIconActual;
                dgvLineItems.AlternatingRowsDefaultCellStyle.BackColor = m_oAppConfig.AlternateRowColor;
            }

            if (m_oOrigQuote != null)
            {
                // The quote's PONumber is shown under the label Order#.
                this.Text = sCaption + " for Quote# " + m_oOrigQuote.QuoteNumber + ", Order# " + m_oOrigQuote.PONumber;
            }
        }

        /// <summary>
        /// Load line items into the grid
        /// </summary>
        private void LoadLineItems()
        {
            // If either quote is null or has no masters, no rows are added and all three totals
            // stay zero.
            if (m_oOrigQuote != null && m_oOrigQuote.LineItemMasterCount() > 0 &&
                m_oPricedQuote != null && m_oPricedQuote.LineItemMasterCount() > 0)
            {
                int rowIdx;

                foreach (clsLineItemMaster lineItemMaster in m_oOrigQuote)
                {
                    // Masters with a quantity of zero or less, or with no line items, add no row
                    // and nothing to the totals.
                    if (lineItemMaster.Quantity > 0 && lineItemMaster.LineItems.Count >= 1)
                    {
                        rowIdx = dgvLineItems.Rows.Add();
                        DataGridViewRow dgvr = dgvLineItems.Rows[rowIdx];
                        // Only the first line item of each master is priced and described; any
                        // siblings are ignored.
                        clsLineItem oLi = (clsLineItem)lineItemMaster.LineItems[0];
                        clsLineItem oPricedLi = null;
                        double dOrigTotal = 0; //sum total of original item and value adds
                        double dNewTotal = 0;
                        // Shown when no priced master matches; dNewTotal then stays 0, so the
                        // difference equals minus the original total.
                        string sNewCost = "Removed";

                        // Linear search in which the first master with the same ID and at least
                        // one line item wins.
                        foreach (clsLineItemMaster lim in m_oPricedQuote)
                        {
                            if (lineItemMaster.LineItemMasterID == lim.LineItemMasterID &&
                                lim.LineItems.Count >= 1)
                            {
                                oPricedLi = (clsLineItem)lim.LineItems[0];
                                break;
                            }
                        }
                        // Value adds are scaled by the line item's own Quantity, not by the
                        // master's Quantity.
                        GetValueAddTotals(oLi, oLi.Quantity, ref dOrigTotal); //add in VA's individually
                        if (oPricedLi != null)
                        {
                            GetValueAddTotals(oPricedLi, oPricedLi.Quantity, ref dNewTotal);
                            dNewTotal = dNewTotal + oPricedLi.CustomerExtendedPrice;
                            sNewCost = dNewTotal.ToString("C");
                        }
                        // The parent's extended price is added unscaled, after its value adds. For
                        // example, a price of 100.00 at quantity 2 with one 5.00 value add gives
                        // 10 + 100 = 110.
                        dOrigTotal = dOrigTotal + oLi.CustomerExtendedPrice; //parent total
                        m_dOrigTot = m_dOrigTot + dOrigTotal;
                        m_dNewTot = m_dNewTot + dNewTotal;

                        dgvr.Cells[clmQuoteLineNum.Index].Value = lineItemMaster.Number.ToString();
                        dgvr.Cells[clmDescription.Index].Value = oLi.Description;
                        dgvr.Cells[clmOldPrice.Index].Value = dOrigTotal.ToString("C");
                        dgvr.Cells[clmNewPrice.Index].Value = sNewCost;
                        // New minus old, so a positive amount is a price increase: new 120 and old
                        // 110 show $10.00.
                        dgvr.Cells[clmPriceDiff.Index].Value = (dNewTotal - dOrigTotal).ToString("C");
                        m_dTotDiff = m_dTotDiff + (dNewTotal - dOrigTotal);
                    }
                }
            }
        }

        /// <summary>
        /// Populate the totals section
        /// </summary>
        private void PopulateTotals()
        {
            // The "C" format uses the current culture's currency symbol and rounding; only the
            // displayed text is rounded.
            txtOldTot.Text = m_dOrigTot.ToString("C");
            txtNewTot.Text = m_dNewTot.ToString("C");
            txtTotalDiff.Text = m_dTotDiff.ToString("C");
        }

		#endregion

		#region Local Functions
		private void btnClose_Click(object sender, System.EventArgs e)
        {
            // Closing via the button reports OK to the caller; closing the window any other way
            // leaves the default result.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void FormPKUpdatePreview_Load(object sender, System.EventArgs e)
        {
            // Rows must be loaded first, because PopulateTotals only displays the totals that
            // LoadLineItems accumulates.
            LoadLineItems();
            PopulateTotals();
        }
		#endregion

		#region Protected Methods

		#endregion

		#region Tentatively Scheduled Methods

		#endregion

		#region Public Methods

		#endregion

		#region Public Properties

		#endregion

		#region Protected Properties

		#endregion

		#region Private Methods

		#endregion

		#region Private Properties

		#endregion

		#region Component Designer generated code
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Managed components are disposed only on an explicit Dispose, not during
			// finalization.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated methods
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
        {
            DataGridViewCellStyle dataGridViewCellStyle2 = new DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormPKUpdatePreview));
            DataGridViewCellStyle dataGridViewCellStyle3 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle4 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle5 = new DataGridViewCellStyle();
            this.dgvLineItems = new System.Windows.Forms.DataGridView();
            this.clmQuoteLineNum = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmDescription = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmOldPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmNewPrice = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmPriceDiff = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.pnlTotals = new System.Windows.Forms.Panel();
            this.lblTotDiff = new System.Windows.Forms.Label();
            this.lblNewTot = new System.Windows.Forms.Label();
            this.lblOldTot = new System.Windows.Forms.Label();
            this.txtTotalDiff = new System.Windows.Forms.TextBox();
            this.txtNewTot = new System.Windows.Forms.TextBox();
            this.txtOldTot = new System.Windows.Forms.TextBox();
            this.btnClose = new System.Windows.Forms.Button();
            this.pnlGridView = new System.Windows.Forms.Panel();
            ((System.ComponentModel.ISupportInitialize)(this.dgvLineItems)).BeginInit();
            this.pnlTotals.SuspendLayout();
            this.pnlGridView.SuspendLayout();
            this.SuspendLayout();
            // 
            // dgvLineItems
            // 
            this.dgvLineItems.AllowUserToAddRows = false;
            this.dgvLineItems.AllowUserToDeleteRows = false;
            this.dgvLineItems.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvLineItems.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.clmQuoteLineNum,
            this.clmDescription,
            this.clmOldPrice,
            this.clmNewPrice,
            this.clmPriceDiff});
            resources.ApplyResources(this.dgvLineItems, "dgvLineItems");
            this.dgvLineItems.Name = "dgvLineItems";
            this.dgvLineItems.TabStop = false;
            // 
            // clmQuoteLineNum
            // 
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
            this.clmQuoteLineNum.DefaultCellStyle = dataGridViewCellStyle2;
            resources.ApplyResources(this.clmQuoteLineNum, "clmQuoteLineNum");
            this.clmQuoteLineNum.Name = "clmQuoteLineNum";
            this.clmQuoteLineNum.ReadOnly = true;
            this.clmQuoteLineNum.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // clmDescription
            // 
            this.clmDescription.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.clmDescription, "clmDescription");
            this.clmDescription.Name = "clmDescription";
            this.clmDescription.ReadOnly = true;
            this.clmDescription.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // clmOldPrice
            // 
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
            this.clmOldPrice.DefaultCellStyle = dataGridViewCellStyle3;
            resources.ApplyResources(this.clmOldPrice, "clmOldPrice");
            this.clmOldPrice.Name = "clmOldPrice";
            this.clmOldPrice.ReadOnly = true;
            this.clmOldPrice.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // clmNewPrice
            // 
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
            this.clmNewPrice.DefaultCellStyle = dataGridViewCellStyle4;
            resources.ApplyResources(this.clmNewPrice, "clmNewPrice");
            this.clmNewPrice.Name = "clmNewPrice";
            this.clmNewPrice.ReadOnly = true;
            this.clmNewPrice.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // clmPriceDiff
            // 
            dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;
            this.clmPriceDiff.DefaultCellStyle = dataGridViewCellStyle5;
            resources.ApplyResources(this.clmPriceDiff, "clmPriceDiff");
            this.clmPriceDiff.Name = "clmPriceDiff";
            this.clmPriceDiff.ReadOnly = true;
            this.clmPriceDiff.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // pnlTotals
            // 
            this.pnlTotals.Controls.Add(this.lblTotDiff);
            this.pnlTotals.Controls.Add(this.lblNewTot);
            this.pnlTotals.Controls.Add(this.lblOldTot);
            this.pnlTotals.Controls.Add(this.txtTotalDiff);
            this.pnlTotals.Controls.Add(this.txtNewTot);
            this.pnlTotals.Controls.Add(this.txtOldTot);
            this.pnlTotals.Controls.Add(this.btnClose);
            resources.ApplyResources(this.pnlTotals, "pnlTotals");
            this.pnlTotals.Name = "pnlTotals";
            // 
            // lblTotDiff
            // 
            resources.ApplyResources(this.lblTotDiff, "lblTotDiff");
            this.lblTotDiff.Name = "lblTotDiff";
            // 
            // lblNewTot
            // 
            resources.ApplyResources(this.lblNewTot, "lblNewTot");
            this.lblNewTot.Name = "lblNewTot";
            // 
            // lblOldTot
            // 
            resources.ApplyResources(this.lblOldTot, "lblOldTot");
            this.lblOldTot.Name = "lblOldTot";
            // 
            // txtTotalDiff
            // 
            this.txtTotalDiff.AcceptsTab = true;
            resources.ApplyResources(this.txtTotalDiff, "txtTotalDiff");
            this.txtTotalDiff.BackColor = System.Drawing.SystemColors.Control;
            this.txtTotalDiff.Name = "txtTotalDiff";
            this.txtTotalDiff.ReadOnly = true;
            // 
            // txtNewTot
            // 
            this.txtNewTot.AcceptsTab = true;
            resources.ApplyResources(this.txtNewTot, "txtNewTot");
            this.txtNewTot.BackColor = System.Drawing.SystemColors.Control;
            this.txtNewTot.Name = "txtNewTot";
            this.txtNewTot.ReadOnly = true;
            // 
            // txtOldTot
            // 
            this.txtOldTot.AcceptsTab = true;
            resources.ApplyResources(this.txtOldTot, "txtOldTot");
            this.txtOldTot.BackColor = System.Drawing.SystemColors.Control;
            this.txtOldTot.Name = "txtOldTot";
            this.txtOldTot.ReadOnly = true;
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // pnlGridView
            // 
            this.pnlGridView.Controls.Add(this.dgvLineItems);
            resources.ApplyResources(this.pnlGridView, "pnlGridView");
            this.pnlGridView.Name = "pnlGridView";
            // 
            // FormPKUpdatePreview
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlGridView);
            this.Controls.Add(this.pnlTotals);
            this.Name = "FormPKUpdatePreview";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.FormPKUpdatePreview_Load);
            ((System.ComponentModel.ISupportInitialize)(this.dgvLineItems)).EndInit();
            this.pnlTotals.ResumeLayout(false);
            this.pnlTotals.PerformLayout();
            this.pnlGridView.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

		#endregion

	}
}
